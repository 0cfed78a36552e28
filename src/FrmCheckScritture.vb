Imports ADODB
Public Class FrmCheckScritture
    Private Sql As String
    Private RS As New ADODB.Recordset
    Private Sub FrmCheckScritture_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clears the shared flag when the form closes, so the rest of the program can see that
        ' this window is no longer open.
        frm_CheckScritture_attivo = False
    End Sub

    Private Sub FrmCheckScritture_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim Sql As String = "SELECT Codice from AA_Aziende Order By Codice "
        ' RSElenco is opened before the fill call and closed after it, so the next fill can reopen
        ' the same recordset without error.
        RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
    End Sub

    Private Sub ListView1_Click(sender As Object, e As EventArgs) Handles ListView1.Click
        ' Each click on a company reloads the second list for whichever company is selected.
        Call RiempiLista()
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub
    ' *********************************************************************************************************************
    ' GESTIONE ORDINAMENTO COLONNE LVIEW
    ' *********************************************************************************************************************
    Private Sub ListView2_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView2.ColumnClick
        Dim k As Integer
        ' The list stays hidden while the sorter, header icons and colours change, and is shown
        ' again once they are done.
        ListView2.Visible = False
        With ListView2
            ' The column's ADO data type picks number, text or date comparison; any type not
            ' listed leaves the previous sorter in place.
            Select Case tipoColonnaListView(e.Column)
                Case DataTypeEnum.adSmallInt, DataTypeEnum.adInteger, DataTypeEnum.adSingle, DataTypeEnum.adDouble, DataTypeEnum.adCurrency, DataTypeEnum.adTinyInt, DataTypeEnum.adUnsignedTinyInt, DataTypeEnum.adNumeric
                    .ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Number, .Sorting)
                Case DataTypeEnum.adBoolean, DataTypeEnum.adVarChar, DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar
                    .ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Text, .Sorting)
                Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp
                    .ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, .Sorting)
            End Select
            If .Sorting = SortOrder.Descending Then
                ' Header icon 14 marks a descending sort and 15 any other order; every other
                ' column's icon is cleared to -1.
                .Columns(e.Column).ImageIndex = 14
            Else
                .Columns(e.Column).ImageIndex = 15
            End If
            For k = 0 To .Columns.Count - 1
                If k <> e.Column Then .Columns(k).ImageIndex = -1
            Next
        End With
        Call Colora_ListView(ListView2)
        ListView2.Visible = True
        SendKeys.Send("{DOWN}")
        SendKeys.Send("{UP}")
    End Sub
    Private Sub RiempiLista()
        ' Assumes an item is selected and reads the company code from its second column.
        Dim k As Integer = ListView1.SelectedItems(0).Index
        Dim LAzi As String = ListView1.Items(k).SubItems(1).Text
        ' Apostrophes are doubled so the code stays inside the quoted SQL literal, for example O'K
        ' becomes O''K.
        LAzi = Replace(LAzi, "'", "''")
        Dim Condizione As String = " or Commessa = ''"
        ' With the box unchecked, rows with an empty Commessa are listed as well; checking it
        ' limits the list to Riga = 0 or empty Gruppo.
        If CheckBox1.Checked Then Condizione = ""
        Cursor.Current = Cursors.WaitCursor
        Sql = "Select Count(*) as NRec" & _
        " from XX_Actual Left Join AA_PdC on XX_Actual.Pdc = AA_PdC.PdC" & _
        " where Azienda = '" & LAzi & "' and (Riga = 0" & Condizione & " or Gruppo = '')"
        RS.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' The row count becomes the progress bar's maximum; it uses the same filter as the non-BC
        ' list query.
        ProgressBar1.Maximum = RS.Fields("NRec").Value
        RS.Close()

        'Verifica presenza di BC
        Dim Bc As Boolean = False
        RS.Open("Select * from AA_Aziende where Codice = '" & LAzi & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' The company's BC field equal to 1 switches to the narrower list below.
        If RS.Fields("BC").Value = 1 Then Bc = True
        RS.Close()
        If Not Bc Then
            QryElenco = "Select Azienda, XX_Actual.PdC, DescrizioneConto as Conto, Descri, Commessa, Gruppo, Riga, Importo, CliFor, RagSoCliFor, IdRec, IdMov, RigaMov, DataReg" & _
            " from XX_Actual Left Join AA_PdC on XX_Actual.Pdc = AA_PdC.PdC" & _
            " where Azienda = '" & LAzi & "' and (Riga = 0" & Condizione & " or Gruppo = '')"
        Else
            QryElenco = "Select Azienda, XX_Actual.PdC, DescrizioneConto as Conto, Descri, Commessa, Gruppo, Riga, Importo, CliFor, RagSoCliFor, IdRec, IdMov, RigaMov, DataReg" & _
             " from XX_Actual Left Join AA_PdC on XX_Actual.Pdc = AA_PdC.PdC" & _
             " where Azienda = '" & LAzi & "' and Riga = 0"
        End If
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Me, "", ListView2, "", 0, 0, False, ProgressBar1, 0, False)
        RSElenco.Close()

    End Sub

    Private Sub CmdRegistra_Click(sender As Object, e As EventArgs) Handles CmdRegistra.Click
        ' TipoCorrMAGO is set to 1 before the Mago dialog opens; after the dialog closes, the list
        ' is reloaded for the company that is still selected.
        TipoCorrMAGO = 1
        Mago.ShowDialog()
        Mago.Close()
        Call RiempiLista()
    End Sub
End Class
