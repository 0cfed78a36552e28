''' <summary>
''' Shows the companies from AA_Aziende in ListView1 and, when one is clicked, fills ListView2 with
''' that company's AA_Acconti rows. Each fill opens the shared RSElenco, lets riempio_elenco copy it
''' into a list, and closes it right away, so the recordset is never left open between events. New
''' and edit work happens in the Mago form and printing in PrintForm. The global TipoCorrMAGO or
''' TipoStampa is set just before the modal call, and the list is reloaded afterwards. Deletion runs
''' directly against Db.
''' </summary>
Public Class FrmAcconti
    Dim Sql As String
    Dim RS As New ADODB.Recordset
    Dim FixData As Date

    Private Sub FrmAcconti_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The global flag is reset whenever the form closes, including through the Fine button.
        frm_Acconti_attivo = False
    End Sub

    Private Sub FrmAcconti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sql As String

        sql = "SELECT Codice from AA_Aziende Order By Codice "
        ' RSElenco is shared and must be closed before it is opened again.
        RSElenco.Open(sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' riempio_elenco reads from RSElenco, so it has to run while the recordset is open.
        riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()

    End Sub

    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click

        'Aggiorna la ListView2
        RiempiLista()

    End Sub

    Private Sub CmdFine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub ListView2_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView2.ColumnClick
        Dim I As Integer
        ListView2.Visible = False
        ' tipoColonnaListView gives the ADO type of the clicked column. A type that matches no
        ' Case keeps the previous sorter.
        Select Case tipoColonnaListView(e.Column)
            Case ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adSingle, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adTinyInt, ADODB.DataTypeEnum.adUnsignedTinyInt, ADODB.DataTypeEnum.adNumeric
                ListView2.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Number, ListView2.Sorting)
            Case ADODB.DataTypeEnum.adBoolean, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adLongVarWChar
                ListView2.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Text, ListView2.Sorting)
            Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTimeStamp
                ListView2.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, ListView2.Sorting)

        End Select
        ' The header icon follows the current Sorting value. Image 14 marks descending and 15
        ' ascending, and the loop below clears the icon on every other column.
        If ListView2.Sorting = SortOrder.Descending Then
            ListView2.Columns.Item(e.Column).ImageIndex = 14
        Else
            ListView2.Columns.Item(e.Column).ImageIndex = 15
        End If
        For I = 0 To ListView2.Columns.Count - 1
            If I <> e.Column Then
                ListView2.Columns.Item(I).ImageIndex = -1
            End If
        Next
        Colora_ListView(ListView2)
        ListView2.Visible = True
        SendKeys.Send("{DOWN}")
        SendKeys.Send("{UP}")
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        ' ShowDialog blocks, so the reload below only runs after Mago is dismissed. Mode 3 is used
        ' for an existing row, while CmdNuovo uses mode 4.
        TipoCorrMAGO = 3
        My.Forms.Mago.ShowDialog()
        My.Forms.Mago.Close()
        'Aggiorna la ListView2
        RiempiLista()
    End Sub

    Private Sub RiempiLista()
        Dim I As Integer
        Dim azienda As String

        ' With no company selected, ListView2 keeps whatever it already shows.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        ' Legge l'azienda  
        I = ListView1.SelectedItems(0).Index
        ' The company code is read from the second column, SubItems(1), not from the item text.
        azienda = ListView1.Items.Item(I).SubItems(1).Text

        ' Doubling quotes keeps the value inside the SQL literal, so A'B becomes 'A''B'.
        QryElenco = "Select * from AA_Acconti where Azienda = " & "'" & Replace(azienda, "'", "''") & "'"
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        riempio_elenco(Me, "", ListView2, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()

    End Sub

    Private Sub CmdNuovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNuovo.Click

        TipoCorrMAGO = 4
        My.Forms.Mago.ShowDialog()
        My.Forms.Mago.Close()

        'Aggiorna la ListView2
        RiempiLista()

    End Sub

    Private Sub CmdStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdStampa.Click
        ' Mode 3 is passed to PrintForm through the global value. The list is not reloaded after
        ' printing.
        TipoStampa = 3
        My.Forms.PrintForm.ShowDialog()
        My.Forms.PrintForm.Close()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub CmdCancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancella.Click
        Dim Risposta As MsgBoxResult
        Dim I As Integer
        Dim azienda As String

        ' Both selections are required because the reload at the end reads the company from
        ' ListView1.
        If ListView2.SelectedItems.Count = 0 Or ListView1.SelectedItems.Count = 0 Then Exit Sub

        I = ListView2.SelectedItems(0).Index
        ' vbDefaultButton2 makes No the default answer, so pressing Enter does not delete.
        Risposta = MsgBox("Si è sicuri di voler cancellare la riga selezionata?", vbQuestion + vbYesNo + vbDefaultButton2, "A T T E N Z I O N E !!!")

        If Risposta = vbYes Then
            ' The row is matched on columns 1 to 3 as quoted text, and on columns 11 (IdAcconto)
            ' and 5 (PrevistoSaldo) inserted unquoted. Those two cells must therefore hold text
            ' the database reads as numbers.
            Db.Execute("Delete from AA_Acconti where Azienda = " & "'" & Replace(ListView2.Items(I).SubItems(1).Text, "'", "''") & "' and Gruppo = " & "'" & Replace(ListView2.Items(I).SubItems(2).Text, "'", "''") & "' and Commessa = " & "'" & Replace(ListView2.Items(I).SubItems(3).Text, "'", "''") & "' and IdAcconto = " & ListView2.Items(I).SubItems(11).Text & " and PrevistoSaldo = " & ListView2.Items(I).SubItems(5).Text)
        End If

        ' Legge l'azienda
        I = ListView1.SelectedItems(0).Index
        ' The reload runs whether the answer was Yes or No.
        azienda = ListView1.Items.Item(I).SubItems(1).Text

        QryElenco = "Select * from AA_Acconti where Azienda = " & "'" & Replace(azienda, "'", "''") & "'"
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        riempio_elenco(Me, "", ListView2, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()

    End Sub

    Private Sub ListView2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub
End Class
