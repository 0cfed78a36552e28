''' <summary>
''' Lists the codes from AA_Aziende and, for the code picked, shows its AA_RegFineMese rows, which
''' the user can add, edit, delete, print and sort. Each list is filled the same way: a query is
''' opened into the shared RSElenco, riempio_elenco copies it into the target ListView, and the
''' recordset is closed again so the next fill can reopen it. The shared dialogs Mago and PrintForm
''' are driven by globals (TipoCorrMAGO, TipoStampa) that must be set before each ShowDialog. On
''' closing, the whole AA_RegFineMese table is copied into XX_RegFineMese in one transaction.
''' </summary>
Public Class FrmRegFineMese
    Private Sql As String
    Private RS As New ADODB.Recordset

    Private Sub FrmRegFineMese_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        frm_RegFineMese_attivo = False
    End Sub

    Private Sub FrmRegFineMese_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Sql As String
        Sql = "SELECT Codice from AA_Aziende Order By Codice "
        ' RSElenco must be open before riempio_elenco runs, because that call reads its rows from
        ' it; closing it afterwards lets RiempiLista reopen the same recordset.
        RSElenco.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
    End Sub

    Private Sub ListView1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListView1.Click
        Call RiempiLista()
    End Sub

    Private Sub CmdFine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub ListView2_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView2.ColumnClick
        Dim i As Integer = 0
        ListView2.Visible = False
        ' The sort kind comes from the column's ADO type; a type outside these cases keeps
        ' whatever sorter was set before. The arrow icon is chosen from the current Sorting value:
        ' 14 for descending, 15 otherwise.
        Select Case tipoColonnaListView(e.Column)
            Case ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adSingle, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adTinyInt, ADODB.DataTypeEnum.adUnsignedTinyInt, ADODB.DataTypeEnum.adNumeric
                Me.ListView2.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Number, ListView2.Sorting)
            Case ADODB.DataTypeEnum.adBoolean, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adLongVarWChar
                Me.ListView2.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Text, ListView2.Sorting)
            Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTimeStamp
                Me.ListView2.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, ListView2.Sorting)
        End Select
        If ListView2.Sorting = Windows.Forms.SortOrder.Descending Then
            ListView2.Columns.Item(e.Column).ImageIndex = 14
        Else
            ListView2.Columns.Item(e.Column).ImageIndex = 15
        End If
        ' Only the clicked column keeps an arrow; -1 removes the icon from every other column.
        For i = 0 To ListView2.Columns.Count - 1
            If i <> e.Column Then
                ListView2.Columns.Item(i).ImageIndex = -1
            End If
        Next
        Colora_ListView(ListView2)
        ListView2.Visible = True
        ' Down then Up go to the focused control, moving its selection away and back.
        SendKeys.Send("{DOWN}")
        SendKeys.Send("{UP}")
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        ' Mode 13 is used for a double-clicked row and mode 14 for the New button. After the
        ' dialog returns, the list is reloaded so that changes made in Mago show up.
        TipoCorrMAGO = 13
        Mago.ShowDialog()
        Mago.Close()
        Call RiempiLista()
    End Sub

    Private Sub RiempiLista()
        Dim Riga As Integer
        Dim Azienda As String
        ' With no company selected, ListView2 is left as it was.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Riga = ListView1.SelectedItems(0).Index
        Azienda = ListView1.Items(Riga).SubItems(1).Text
        ' Single quotes are doubled, so a code A'B is sent as 'A''B'.
        QryElenco = "Select * from AA_RegFineMese where Azienda = '" & Replace(Azienda, "'", "''") & "'"
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Me, "", ListView2, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
    End Sub

    Private Sub CmdNuovo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNuovo.Click
        TipoCorrMAGO = 14
        Mago.ShowDialog()
        Mago.Close()
        Call RiempiLista()
    End Sub

    Private Sub CmdStampa_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdStampa.Click
        TipoStampa = 3
        PrintForm.ShowDialog()
        PrintForm.Close()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub CmdCancella_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancella.Click
        Dim Riga As Integer
        Dim Azienda As String


        ' Both selections are needed: ListView2 for the row to delete, and ListView1 to reload the
        ' list afterwards.
        If ListView2.SelectedItems.Count = 0 Or ListView1.SelectedItems.Count = 0 Then Exit Sub
        Riga = ListView2.SelectedItems(0).Index

        If MsgBox("Si è sicuri di voler cancellare la riga selezionata?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "A T T E N Z I O N E !!!") = MsgBoxResult.Yes Then
            ' The row is matched on Azienda, Gruppo and Commessa (columns 1–3), PrevistoSaldo
            ' (column 5) and Id (column 11). The last two are inserted without quotes, so their
            ' text must be valid SQL numbers.
            Db.Execute("Delete from AA_RegFineMese where Azienda = '" & Replace(ListView2.Items(Riga).SubItems(1).Text, "'", "''") & "' and Gruppo = '" & Replace(ListView2.Items(Riga).SubItems(2).Text, "'", "''") & "' and Commessa = '" & Replace(ListView2.Items(Riga).SubItems(3).Text, "'", "''") & "' and Id = " & ListView2.Items(Riga).SubItems(11).Text & " and PrevistoSaldo = " & ListView2.Items(Riga).SubItems(5).Text)
        End If
        ' The reload runs whether or not the deletion was confirmed.
        Riga = ListView1.SelectedItems(0).Index
        Azienda = ListView1.Items(Riga).SubItems(1).Text
        QryElenco = "Select * from AA_RegFineMese where Azienda = '" & Replace(Azienda, "'", "''") & "'"
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Me, "", ListView2, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()

    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub

    Private Sub FrmRegFineMese_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Running the truncate and the insert in one transaction means that on an error the
            ' rollback leaves XX_RegFineMese as it was.
            Db.BeginTrans()
            RS.Open("Select Top 1 FixDate From XX_Actual", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Dim SqlDat As String
            ' The first FixDate in XX_Actual stamps the copy; an empty table falls back to the
            ' current time. Both are formatted as yyyy-MM-dd HH:mm to fit the CONVERT style.
            If RS.EOF Then
                SqlDat = "CONVERT(DATETIME, '" & Format(Now, "yyyy-MM-dd HH:mm") & "', 102)"
            Else
                SqlDat = "CONVERT(DATETIME, '" & Format(RS.Fields("FixDate").Value, "yyyy-MM-dd HH:mm") & "', 102)"
            End If
            RS.Close()
            Db.Execute("Truncate Table XX_RegFineMese")

            ' Each copied row gets the date appended as one extra last column, so XX_RegFineMese
            ' must have the same columns as AA_RegFineMese plus one.
            Db.Execute("INSERT INTO XX_RegFineMese Select AA_RegFineMese.*, " & SqlDat & " from AA_RegFineMese")
            Db.CommitTrans()
        Catch ex As Exception
            ' On failure the cursor is reset and the transaction is rolled back before the error
            ' text is shown.
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Db.RollbackTrans()
            MsgBox(ErrorToString())
        End Try
    End Sub
End Class
