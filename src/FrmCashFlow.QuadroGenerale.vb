' Drives the general cash-flow panel of the form: Grd1 carries the main figures, and Grd2 carries
' eight extra forecast rows whose values live in the shared PrevExtra array and are mirrored to
' the PrevisionaliExtra table. AggiornaQuadroGenerale fills both grids, writes the opening balance
' and then calls CalcolaTotali. Editing a Grd2 cell updates PrevExtra first, then recalculates and
' rewrites the whole table in one transaction. Sql and the RSElenco recordset are shared scratch
' objects, so every query closes RSElenco before the next one opens it. The two grids scroll
' together, and printing sets TipoStampa before showing PrintForm.
Imports ADODB
Imports BaiqiSoft.GridControl

Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared query text, rebuilt from scratch by each method before it is used.
    ''' </summary>
    Dim Sql As String
    ''' <summary>
    ''' Held as text and turned into a number with CDbl, so it must contain a numeric year.
    ''' </summary>
    Dim AnnoCorrente As String

    ''' <summary>
    ''' Row offset added to 31 to find the Grd1 row that shows the opening available balance.
    ''' </summary>
    Dim RigheGrd1 As Integer
    ''' <summary>
    ''' Pasted verbatim inside "not in ( )", so it must already be a valid SQL list of company
    ''' codes.
    ''' </summary>
    Dim EscludiAziende As String

#Region "Control True"

    Private Sub ComboBox1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ComboBox1.DrawItem

        ' Draws the background of the ComboBox item.
        e.DrawBackground()
        ' Index is -1 when there is no item to draw; the background is still painted first so the
        ' area is cleared.
        If e.Index < 0 Then Exit Sub

        ' Items are expected to be DataRowView rows with Codice and Nome columns, so the combo
        ' must be bound to such a table.
        Dim drW As DataRowView = DirectCast(ComboBox1.Items(e.Index), DataRowView)

        Dim code As String = drW("Codice").ToString()
        Dim nome As String = drW("Nome").ToString()

        Dim rect As Rectangle = e.Bounds
        ' The code gets a quarter of the item width; with a width of 200 the code box is 50 wide.
        rect.Width = rect.Width / 2 / 2

        'code
        Using b As New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(code, e.Font, b, rect)
        End Using

        'name
        Dim rectNome As Rectangle = e.Bounds
        ' The name starts where the code box ends and gets half the width plus that quarter, so
        ' for width 200 it spans X 50 with width 150.
        rectNome.X = e.Bounds.Width / 2 / 2
        rectNome.Width = rectNome.Width / 2 + rect.Width
        Using b As New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(nome, e.Font, b, rectNome)
        End Using

    End Sub
#End Region

#Region "MenuWindow"

    ''' <summary>
    ''' Both clicking and focusing route to GotF, so either way of entering the box triggers the
    ''' same handling.
    ''' </summary>
    Private Sub MixedControls_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxImporto.Click, TextBoxDescrizione.Click
        GotF(sender, Nothing)
    End Sub

    Private Sub MixedControls_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxImporto.GotFocus, TextBoxDescrizione.GotFocus
        GotF(sender, Nothing)
    End Sub

#End Region

#Region "KeyBoard"

    Private Sub MixedControls_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxImporto.KeyPress, TextBoxDescrizione.KeyPress
        KeyP(sender, e)
    End Sub

    Private Sub MixedControls_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxImporto.KeyUp, TextBoxDescrizione.KeyUp
        KeyU(sender, e, Nothing)
    End Sub
#End Region

#Region "CercaCodice"

    Private Sub Grd1_AfterEdit(ByVal sender As Object, ByVal e As CellEventArgs) Handles Grd1.AfterEdit
        ' Every edit in Grd1 recalculates the totals at once.
        CalcolaTotali()
    End Sub

    Private Sub Grd1_Scroll(ByVal sender As Object, ByVal e As BaiqiSoft.GridControl.ScrollEventArgs) Handles Grd1.Scroll
        ' Keeps Grd2 horizontally aligned with Grd1; Grd2_Scroll does the reverse.
        Grd2.LeftCol = Grd1.LeftCol
    End Sub

#End Region

#Region "CreaPrevisionali"

    ''' <summary>
    ''' Grd2 column 0 holds the row description, kept in PrevExtra column 25, while columns 1 to 24
    ''' hold amounts. Edits are stored only when CheckBox2 is unchecked, the only mode in which
    ''' AggiornaQuadroGenerale makes Grd2 editable.
    ''' </summary>
    Private Sub Grd2_AfterEdit(ByVal sender As Object, ByVal e As CellEventArgs) Handles Grd2.AfterEdit

        Dim I As Integer
        Dim Y As Integer
        I = e.Col
        If I = 0 Then I = 25
        If Not CheckBox2.Checked Then '...se sto editando importi attuali...quindi non extra

            ' PrevExtra must be updated before the save below, because all 8 rows are rewritten
            ' from it, not from the grid. A cleared amount is taken as 0, as CalcolaTotali does,
            ' because CDbl of an empty string raises an error.
            If I < 25 And Grd2.Cell(e.Row, e.Col).Text = "" Then Grd2.Cell(e.Row, e.Col).Text = 0
            PrevExtra(e.Row, I) = CStr(Grd2.Cell(e.Row, e.Col).Text)

            CalcolaTotali()

            Dim TotExtra As Double = 0
            Dim Attuale As Double
            ' Row 37 (Milano layout) is cumulative: actual row 35 plus the running sum of the extra
            ' totals in row 9 up to that column. With extras 100 and 50 and actual 1000 in column 2,
            ' row 37 shows 1150. An empty actual counts as 0.
            If Sede.ToUpper = "MILANO" Then
                For I = 1 To ColonneCF - 1
                    TotExtra += CDbl(Grd2.Cell(9, I).Text)
                    If Grd1.Cell(35, I).Text <> "" Then
                        Attuale = CDbl(Grd1.Cell(35, I).Text)
                    Else
                        Attuale = 0
                    End If
                    Grd1.Cell(37, I).Text = Formatta(Grd1, Attuale + TotExtra, 37, I)
                Next
            End If

            'aggiorno quadro generale
            Cursor.Current = Cursors.WaitCursor
            Try
                ' The delete and the eight inserts share one transaction, so a failed insert rolls
                ' back to the previous rows instead of leaving the table empty.
                Db.BeginTrans()

                Db.Execute("Delete FROM " + PFile + "PrevisionaliExtra")

                '...aggiorno base dati... 'nb inserisco solo la colonna 25 perchè le altre non sono memorizzabili (Es. 1aGennaio
                ' su base dati potrei esserci solo una data ma non nome colonne
                For I = 1 To 8
                    ' Each row is written as its index, 24 amounts, the description and the date
                    ' from Label4; with no column list, this order must match the table.
                    Sql = "Insert INTO " + PFile + "PrevisionaliExtra Values (" + CStr(I) + ", "
                    For Y = 1 To 24
                        Dim Dato As Double = CDbl(PrevExtra(I, Y))
                        ' The decimal comma is swapped for a dot so the SQL literal parses
                        ' whatever the locale, e.g. 1234,5 becomes 1234.5.
                        Sql += Replace(CStr(Dato), ",", ".") + ", "
                        ' The cell is reformatted from PrevExtra, so the grid shows exactly the
                        ' value that was stored.
                        Grd2.Cell(I, Y).Text = FormattaX(Grd2, CDbl(PrevExtra(I, Y)), I, Y)
                    Next
                    If Sede.ToUpper = "MILANO" Then
                        Sql += "'" + Replace(PrevExtra(I, 25), "'", "''") + "', '" + Label4.Text + "')"
                    Else
                        ' Outside Milano the date text is reordered: a Label4 laid out as
                        ' dd/mm/yyyy is written as mm/dd/yyyy.
                        Sql += "'" + Replace(PrevExtra(I, 25), "'", "''") + "', '" + Mid(Label4.Text, 4, 3) + Mid(Label4.Text, 1, 2) + Mid(Label4.Text, 6) + "')"
                    End If
                    Db.Execute(Sql)
                Next
                ' The rewrite above also covers the Totali column, so the totals are taken again.
                CalcolaTotali()

                Db.CommitTrans()
            Catch ex As Exception
                Cursor.Current = Cursors.Default
                ' On any failure the table keeps its earlier rows, and the method stops after
                ' showing the error.
                Db.RollbackTrans()
                MsgBox(ErrorToString())
                Exit Sub
            End Try

        End If

    End Sub

    Private Sub Grd2_Scroll(ByVal sender As Object, ByVal e As BaiqiSoft.GridControl.ScrollEventArgs) Handles Grd2.Scroll
        Grd1.LeftCol = Grd2.LeftCol
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        AggiornaQuadroGenerale()
    End Sub

    Private Sub AggiornaQuadroGenerale()

        Dim X As Integer
        Dim Y As Integer

        ' Label4 holds the date of the actual data, and every save writes it, so nothing runs
        ' without it.
        If Label4.Text = "" Then
            MsgBox("Attenzione, mancano dati actual. Eseguire importazione o elaborare una storicizzazione")
            Exit Sub
        End If

        If RadioButton2.Checked Then
            ' Only a single row is fetched, to check that XX_Actual is not empty before any work
            ' is done.
            RSElenco.Open("Select Top 1 * FROM XX_Actual", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If RSElenco.EOF Then
                RSElenco.Close()
                MsgBox("Attenzione! Non sono presenti dati elaborabili. Lanciare un'importazione o sceglerne una archiviata per poter poi accedere a questa funzione......", vbInformation, "A T T E N Z I O N E !!!")
                Exit Sub
            Else
                RSElenco.Close()
            End If
        End If

        Cursor.Current = Cursors.WaitCursor

        '...importi default, che siano inseriti in grd1 o provenienti da database
        If CheckBox2.Checked Then
            If Abil_InputExtraCF Then
                Try
                    Db.BeginTrans()

                    Dim Dato As Double
                    Db.Execute("Delete FROM " + PFile + "PrevisionaliExtra")

                    '...aggiorno base dati... 'nb inserisco solo la colonna 25 perchè le altre non sono memorizzabili (Es. 1aGennaio
                    ' su base dati potrei esserci solo una data ma non nome colonne
                    For X = 1 To 8
                        Sql = "Insert INTO " + PFile + "PrevisionaliExtra Values (" + CStr(X) + ", "
                        For Y = 1 To 24
                            Dato = CDbl(PrevExtra(X, Y))
                            Sql += Replace(CStr(Dato), ",", ".") + ", "
                            Grd2.Cell(X, Y).Text = FormattaX(Grd2, CDbl(PrevExtra(X, Y)), X, Y)
                        Next
                        If Sede.ToUpper = "MILANO" Then
                            Sql += "'" + Replace(PrevExtra(X, 25), "'", "''") + "', '" + Label4.Text + "')"
                        Else
                            Sql += "'" + Replace(PrevExtra(X, 25), "'", "''") + "', '" + Mid(Label4.Text, 4, 3) + Mid(Label4.Text, 1, 2) + Mid(Label4.Text, 6) + "')"
                        End If
                        Db.Execute(Sql)
                    Next

                    Db.CommitTrans()
                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    Db.RollbackTrans()
                    MsgBox(ErrorToString())
                    Exit Sub
                End Try
            Else
                For X = 1 To 8
                    For Y = 1 To 24
                        Grd2.Cell(X, Y).Text = FormattaX(Grd2, CDbl(PrevExtra(X, Y)), X, Y)
                    Next
                Next
            End If
            Grd2.Editable = False
        Else
            For X = 1 To 8
                For Y = 1 To 24
                    Grd2.Cell(X, Y).Text = Formatta(Grd2, CDbl(PrevExtra(X, Y)), X, Y)
                Next
            Next
            If Abil_InputExtraCF Then
                Grd2.Editable = True
            End If
        End If

        '...copo i dati dalla griglie 1-3 da lasciare visibili
        VisualizzaDettaglioInGriglia(Mid(ComboBox1.Text, 1, 2), ComboBox2.Text, ComboBox4.Text, ComboBox5.Text)

        ' The opening availability is the previous year's bank balances plus December credit
        ' lines, joined with Union All and summed; for current year N both parts use year N-1.
        ' With no company chosen, the companies in EscludiAziende are left out.
        Sql = "Select Sum(Disponibilita) as Disponibilita from ("
        Sql += "Select Sum(Saldo) as Disponibilita from XX_SaldiBanca_3112 "
        Sql += "where BalanceYear = " & CDbl(AnnoCorrente) - 1
        If Not ComboBox1.Text = "" Then
            Sql += " and Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "' "
        Else
            Sql += " and Azienda not in (" & EscludiAziende & ") "
        End If
        Sql += "Union All "
        Sql += "Select Sum(Dicembre) as Disponibilita from AA_Fidi "
        Sql += "where anno = " & CDbl(AnnoCorrente) - 1
        If Not ComboBox1.Text = "" Then
            Sql += " and Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "' "
        Else
            Sql += " and Azienda not in (" & EscludiAziende & ") "
        End If
        Sql += ") as Tbl"

        RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' A Null sum, when no rows match, leaves the row text unchanged, though the alignment and
        ' bold below are still applied.
        If Not IsDBNull(RSElenco.Fields("Disponibilita").Value) Then
            Grd1.Cell(31 + RigheGrd1, 0).Text = "Sdo disponibile 1/1:  " & Format(RSElenco.Fields("Disponibilita").Value, "#,##0")
            ' Negative availability is shown in red; zero or above is shown in green.
            If RSElenco.Fields("Disponibilita").Value < 0 Then
                Grd1.Cell(31 + RigheGrd1, 0).ForeColor = Color.Red
            Else
                Grd1.Cell(31 + RigheGrd1, 0).ForeColor = Color.Green
            End If
        End If
        Grd1.Cell(31 + RigheGrd1, 0).Alignment = TextAlignment.MiddleLeft
        Grd1.Cell(31 + RigheGrd1, 0).FontBold = True
        RSElenco.Close()

        ' Same filters as above but banks only, so Saldo_Banche_1_1 holds the bank balance without
        ' credit lines.
        Sql = "Select Sum(Saldo) as Disponibilita from XX_SaldiBanca_3112 "
        Sql += "where BalanceYear = " & CDbl(AnnoCorrente) - 1
        If Not ComboBox1.Text = "" Then
            Sql += " and Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "' "
        Else
            Sql += " and Azienda not in (" & EscludiAziende & ") "
        End If
        RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not IsDBNull(RSElenco.Fields("Disponibilita").Value) Then
            Saldo_Banche_1_1 = "Sdo c/c all'1/1:  " & Format(RSElenco.Fields("Disponibilita").Value, "#,##0")
        End If
        RSElenco.Close()

        ' Totals are recalculated last, after both grids and the balances are filled.
        CalcolaTotali()

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub CmdGrafico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdGrafico.Click

    End Sub


#End Region

#Region "Stampa griglia"

    Private Sub CmdStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdStampa.Click
        ' Set before ShowDialog, which blocks until the print dialog is closed.
        TipoStampa = 1
        PrintForm.ShowDialog()
        PrintForm.Close()
    End Sub

#End Region

End Class
