' Loads the companies from AA_Aziende into an owner-drawn combo and fills the grid with the
' balance-sheet reclassification rows for the selected company. Each row is joined to that
' company's chart of accounts in the database named by NDataBase. Choosing a company refreshes
' NDataBase, so the selection change must run before RiempiLista builds its join. The filter
' button reruns the query with the account-prefix and description filters. Editing a Riga Dare or
' Riga Avere cell writes the value straight back to the table.
Option Explicit On
Imports System.Data.OleDb
Imports System.Drawing

Public Class Frm_RiclassificaConti_Patrimoniale
    ReadOnly RS As New ADODB.Recordset

    Private Sub Frm_RiclassificaConti_Patrimoniale_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Shows the form before the slow loading so the wait cursor and DoEvents act on a visible,
        ' painted window.
        Me.Show()

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        '************************ Carica combo con le aziende 
        Dim rsTemp As New ADODB.Recordset
        Dim dt As New DataTable

        ' Nome is never bound to the combo, but DrawItem reads both columns by name to paint each
        ' entry.
        dt.Columns.Add("Codice", GetType(String))
        dt.Columns.Add("Nome", GetType(String))

        rsTemp.Open("Select Codice, Descrizione from AA_Aziende", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        While Not rsTemp.EOF
            dt.Rows.Add(rsTemp.Fields("Codice").Value, rsTemp.Fields("Descrizione").Value)
            rsTemp.MoveNext()
        End While
        rsTemp.Close()

        ComboBox1.DataSource = dt
        ComboBox1.DisplayMember = "Codice"
        ComboBox1.ValueMember = "Codice"

        ' With owner drawing, DrawItem paints every entry as code plus name, while the closed
        ' combo's text stays the bare code that later queries cut to two characters.
        ComboBox1.DrawMode = DrawMode.OwnerDrawFixed
        ' Throws if AA_Aziende has no rows. The index is 0 already, so SelectedIndexChanged may not
        ' fire: it is called here to set NDataBase before RiempiLista joins on it.
        ComboBox1.SelectedIndex = 0
        ComboBox1_SelectedIndexChanged(ComboBox1, EventArgs.Empty)

        '*******************
        Application.DoEvents()

        With Grd2

            ' Row 0 holds the headers, so data rows start at 1; RiempiLista clears the grid by
            ' setting RowCount back to 1.
            .ColCount = 5
            .Cell(0, 0).Text = "Azienda"
            .Cell(0, 1).Text = "Conto"
            .Cell(0, 2).Text = "Descrizione"
            .Cell(0, 3).Text = "Riga Dare"
            .Cell(0, 4).Text = "Riga Avere"

            .Column(1).Width = 100
            .Column(2).Width = 400

            '*** Rende la colonna non modificabile
            .Column(0).Locked = True
            ' Columns 0 to 2 are locked so only 3 and 4 are editable, which is what AfterEdit's
            ' two-way column choice relies on.
            .Column(1).Locked = True
            .Column(2).Locked = True

            '**** Rende la colonna numerica
            .Column(3).EditMask = BaiqiSoft.GridControl.EditMask.SignedDecimal
            .Column(4).EditMask = BaiqiSoft.GridControl.EditMask.SignedDecimal
        End With

        RiempiLista()
    End Sub
    Private Sub RiempiLista()
        Dim rsTemp As New ADODB.Recordset
        Dim Sql As String
        Dim K As Long

        ' Only the first two characters of the combo text are taken as the company code. The Left
        ' Join keeps accounts missing from the chart of accounts. The account filter matches a
        ' prefix and the description filter matches anywhere, so TextBoxConto "12" adds "Conto
        ' like '12%'".
        Sql = "Select A.Id_Az as Azienda, A.Conto as PdC, B.Description as Descri, A.RigaDare, A.RigaAvere " & vbCrLf &
                    "from BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale as A " & vbCrLf &
                    "Left Join " & NDataBase & ".dbo.MA_ChartOfAccounts as B on A.Conto = B.Account " & vbCrLf &
                    "Where A.Id_Az = '" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' "

        If TextBoxConto.Text <> "" Then
            Sql = Sql & "and Conto like '" & TextBoxConto.Text.Replace("'", "''") & "%' "
        End If

        If TextBoxDescri.Text <> "" Then
            Sql = Sql & "and B.Description Like '%" & TextBoxDescri.Text.Replace("'", "''") & "%' "
        End If

        Sql = Sql & "Order By A.Id_Az, Conto"

        '******* toglie i caratteri non necessari dallo string
        Sql = Sql.Replace(vbCrLf, " ")
        Sql = Sql.Replace(vbTab, " ")

        With Grd2

            ' Drops the previous data rows and keeps the header row.
            .RowCount = 1

            '*** toglie i ritorni a menu dalla Query per salvarla in variabile esterna 
            QryElenco = Replace(Sql, vbCrLf, " ")

            rsTemp.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

            '***** Legge i dati dalla variabili esterna e li 
            '***** passa alla griglia
            Do While Not rsTemp.EOF
                .RowCount += 1                          'Incrementa di 1 la lunghezza del vettore
                ' K is the index of the row just added, so the first record lands in row 1.
                K = .RowCount - 1
                ' The test holds only when K is a multiple of 10 (10, 20, …), so the grid scrolls
                ' and repaints every tenth row during a long load.
                If Int(K / 10) * 10 = K Then
                    .TopRow = K 'Permette lo scroll verso l'alto in automatico
                    Application.DoEvents()
                End If

                .Cell(K, 0).Text = rsTemp.Fields("Azienda").Value
                .Cell(K, 1).Text = rsTemp.Fields("Pdc").Value
                .Cell(K, 2).Text = rsTemp.Fields("Descri").Value
                .Cell(K, 3).Text = rsTemp.Fields("RigaDare").Value
                .Cell(K, 4).Text = rsTemp.Fields("RigaAvere").Value

                rsTemp.MoveNext()
            Loop

            ' Returns to the first data row after the periodic scrolling.
            .TopRow = 1

        End With

        rsTemp.Close()

        Cursor.Current = Cursors.Default
    End Sub


    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub Grd2_Click(sender As Object, e As EventArgs) Handles Grd2.Click

    End Sub

    Private Sub Grd2_AfterEdit(sender As Object, e As BaiqiSoft.GridControl.CellEventArgs) Handles Grd2.AfterEdit
        ' Only Riga Dare (3) and Riga Avere (4) can be edited: the row is saved at once.
        EseguiConParametri("Update BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale Set " & If(e.Col = 3, "RigaDare", "RigaAvere") & " = ? where Id_Az = ? and Conto = ?",
                           CInt(Val(Grd2.Cell(e.Row, e.Col).Text)), Grd2.Cell(e.Row, 0).Text, Grd2.Cell(e.Row, 1).Text)
    End Sub

    Private Sub Grd2_CellLeave(sender As Object, e As BaiqiSoft.GridControl.CellEventArgs) Handles Grd2.CellLeave

    End Sub

    Private Sub Grd2_DoubleClick(sender As Object, e As EventArgs) Handles Grd2.DoubleClick

    End Sub

    Private Sub CmdFiltra_Click(sender As Object, e As EventArgs) Handles CmdFiltra.Click
        RiempiLista()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim rsTemp As New ADODB.Recordset

        '**** valorizza la variabile esterna ndatabase con quello del database della società corrispondente
        rsTemp.Open("Select * from AA_Aziende where Codice = '" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' When no company row matches, NDataBase keeps its previous value.
        If Not rsTemp.EOF Then NDataBase = CStr(rsTemp.Fields("DatabaseName").Value)
        rsTemp.Close()
    End Sub

    Private Sub ComboBox1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ComboBox1.DrawItem
        e.DrawBackground()

        Dim row As DataRowView = CType(ComboBox1.Items(e.Index), DataRowView)
        Dim textCodice As String = row("Codice").ToString()
        Dim textNome As String = row("Nome").ToString()

        ' Codice takes the first quarter of the width and Nome starts there. With a width of 200,
        ' Codice is 50 wide, and Nome starts at X 50 and is 150 wide (100 + 50).
        Dim rectCodice As Rectangle = e.Bounds
        rectCodice.Width = CInt(rectCodice.Width / 2 / 2)
        Dim rectNome As Rectangle

        Using sb = New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(textCodice, e.Font, sb, rectCodice)
        End Using

        rectNome = e.Bounds
        rectNome.X = CInt(e.Bounds.Width / 2 / 2)
        rectNome.Width = CInt(rectNome.Width / 2 + rectCodice.Width)

        Using sb = New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(textNome, e.Font, sb, rectNome)
        End Using

    End Sub
End Class
