Imports ADODB

''' <summary>
''' "Associazione conto/Gruppo" (Cashflow menu, FrmMDI.Elenchi.vb ToolStripMenuItem7_Click, MDI child).
''' Lists the accounts of the program's chart of accounts (AA_PdC, refreshed from the ERP charts by
''' FrmImporta) with the group and cash-flow row each one maps to (AA_AssociaConti), and lets the
''' user change them. FrmImporta reads the mapping: an account's Gruppo/Riga go to the XX_Actual
''' and XX_Partite rows posted on it, and the accounts marked "Banca" are the bank accounts whose
''' balances fill XX_SaldiBancaMese and whose entries make the actual cash movements.
''' A change counts from the next import.
''' </summary>
Public Class AssociaConti

    ''' <summary>
    ''' Reset whenever the form closes, whether through CmdFine or the window's own close box.
    ''' </summary>
    Private Sub AssociaConti_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        frm_AssociaConti_attivo = False
    End Sub

    Private Sub AssociaConti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The list is loaded once when the form opens, using the filter values as they stand;
        ' later reloads come from CmdFiltra and from the unassociated check box.
        Carica()
    End Sub

    ''' <summary>Fills ListView1 with the accounts that match the filters.</summary>
    Private Sub Carica()
        Dim Rs As New ADODB.Recordset
        Dim Sql As String
        Dim Voce As ListViewItem

        ' The left join keeps accounts that have no AA_AssociaConti row. Their Gruppo, Riga and
        ' Banca come back NULL and are shown through Testo and Numero as empty, 0 and not bank.
        Sql = "Select P.PdC, P.DescrizioneConto, A.Gruppo, A.Riga, A.Banca from AA_PdC as P " &
              "Left Join AA_AssociaConti as A on A.PdC = P.PdC " &
              "where P.PdC like ? and P.DescrizioneConto like ? "
        If CheckBoxNonAssociati.Checked Then
            ' An account counts as unassociated when it has no mapping row, or a row with Riga 0
            ' and no bank mark, even if a Gruppo is filled in.
            Sql = Sql & "and (A.PdC Is Null or (A.Riga = 0 and A.Banca = 0)) "
        End If
        Sql = Sql & "Order By P.PdC"

        Cursor.Current = Cursors.WaitCursor
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        Try
            ' The account text is a prefix match and the description a contains match: account 12
            ' finds 1201 but not 0120. Empty boxes give % and %%, which match every non-NULL
            ' value.
            Rs.Open(NuovoComando(Sql, Trim(TextBoxConto.Text) & "%", "%" & Trim(TextBoxDescrizione.Text) & "%"), Type.Missing, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While Not Rs.EOF
                ' The column order (account, description, group, row, bank) is read back by index
                ' in ListView1_SelectedIndexChanged and CmdSalva_Click, so it must not change.
                Voce = ListView1.Items.Add(Testo(Rs.Fields("PdC").Value))
                Voce.SubItems.Add(Testo(Rs.Fields("DescrizioneConto").Value))
                Voce.SubItems.Add(Testo(Rs.Fields("Gruppo").Value))
                Voce.SubItems.Add(CStr(Numero(Rs.Fields("Riga").Value)))
                Voce.SubItems.Add(IIf(Numero(Rs.Fields("Banca").Value) <> 0, "Sì", ""))
                Rs.MoveNext()
            Loop
            Rs.Close()
        Catch ex As Exception
            ' After a read error the list keeps the rows added so far, and the update is still
            ' ended and the cursor reset below.
            MsgBox("Impossibile leggere i conti: " & ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
        ListView1.EndUpdate()
        Cursor.Current = Cursors.Default

        LblTotale.Text = ListView1.Items.Count & " conti"
        ' Items.Clear drops the selection, so the edit fields are emptied and Save is disabled to
        ' match.
        PulisciCampi()
    End Sub

    Private Sub PulisciCampi()
        LblConto.Text = ""
        TextBoxGruppo.Text = ""
        TextBoxRiga.Text = ""
        CheckBoxBanca.Checked = False
        CmdSalva.Enabled = False
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' The event also fires when the selection becomes empty, for example on a reload, so the
        ' fields are cleared instead of keeping the previous account.
        If ListView1.SelectedItems.Count = 0 Then
            PulisciCampi()
            Exit Sub
        End If
        Dim Voce As ListViewItem = ListView1.SelectedItems(0)
        LblConto.Text = Voce.Text & " - " & Voce.SubItems(1).Text
        TextBoxGruppo.Text = Voce.SubItems(2).Text
        TextBoxRiga.Text = Voce.SubItems(3).Text
        ' The bank box follows the list text (Sì or empty), not a fresh read of the database.
        CheckBoxBanca.Checked = (Voce.SubItems(4).Text <> "")
        CmdSalva.Enabled = True
    End Sub

    Private Sub CmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSalva.Click
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Selezionare un conto.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        Dim Voce As ListViewItem = ListView1.SelectedItems(0)
        Dim Conto As String = Voce.Text
        Dim Gruppo As String = Trim(TextBoxGruppo.Text)
        Dim Riga As Integer

        ' An empty row box is saved as 0, and the box shows that 0.
        If Trim(TextBoxRiga.Text) = "" Then TextBoxRiga.Text = "0"
        ' Non-integers and values outside 0-99, such as -1, 100 or 5a, are rejected before any
        ' database access.
        If Not Integer.TryParse(Trim(TextBoxRiga.Text), Riga) OrElse Riga < 0 OrElse Riga > 99 Then
            MsgBox("La riga deve essere un numero intero da 0 a 99.", MsgBoxStyle.Exclamation, Me.Text)
            TextBoxRiga.Focus()
            Exit Sub
        End If
        Dim Banca As Integer = IIf(CheckBoxBanca.Checked, 1, 0)

        Try
            Dim Rs As ADODB.Recordset
            Dim Esiste As Boolean
            ' Only one row per PdC is kept: an existing row is updated, otherwise a new one is
            ' inserted.
            Rs = ApriConParametri("Select Count(*) as N from AA_AssociaConti where PdC = ?", Conto)
            Esiste = (Numero(Rs.Fields("N").Value) > 0)
            Rs.Close()

            If Esiste Then
                EseguiConParametri("Update AA_AssociaConti Set Gruppo = ?, Riga = ?, Banca = ? where PdC = ?", Gruppo, Riga, Banca, Conto)
            Else
                EseguiConParametri("Insert into AA_AssociaConti (PdC, Gruppo, Riga, Banca) Values (?, ?, ?, ?)", Conto, Gruppo, Riga, Banca)
            End If
        Catch ex As Exception
            MsgBox("Impossibile salvare l'associazione: " & ex.Message, MsgBoxStyle.Critical, Me.Text)
            ' On failure the list row keeps its old values, which still match the database.
            Exit Sub
        End Try

        ' The row is updated in place instead of reloading through Carica, so the filters are not
        ' applied again. With the unassociated filter on, a newly mapped account stays listed
        ' until the next reload.
        Voce.SubItems(2).Text = Gruppo
        Voce.SubItems(3).Text = CStr(Riga)
        Voce.SubItems(4).Text = IIf(Banca <> 0, "Sì", "")
        ' Shows the parsed value, so 07 becomes 7.
        TextBoxRiga.Text = CStr(Riga)
        ListView1.Focus()
    End Sub

    Private Sub CmdFiltra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFiltra.Click
        Carica()
    End Sub

    Private Sub CheckBoxNonAssociati_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxNonAssociati.CheckedChanged
        Carica()
    End Sub

    Private Sub CmdFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Shared Function Testo(ByVal Valore As Object) As String
        ' NULL or Nothing becomes empty text; any other value is trimmed.
        If Valore Is Nothing OrElse IsDBNull(Valore) Then Return ""
        Return Trim(CStr(Valore))
    End Function

    ''' <summary>A NULL, bit or number field as Integer (True counts as 1).</summary>
    Private Shared Function Numero(ByVal Valore As Object) As Integer
        If Valore Is Nothing OrElse IsDBNull(Valore) Then Return 0
        ' Booleans are mapped explicitly because CInt(True) is -1 in Visual Basic; this way a bit
        ' field read as True gives 1.
        If TypeOf Valore Is Boolean Then Return IIf(CBool(Valore), 1, 0)
        Return CInt(Valore)
    End Function

End Class
