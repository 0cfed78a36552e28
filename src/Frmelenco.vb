''' <summary>
''' Elenco di scelta. riempio_elenco(Frmelenco, "", Frmelenco.ListView1, ...) lo riempie da RSElenco
''' (colonna 0 vuota, campo k nella colonna k + 1), poi il chiamante fa ShowDialog.
''' Doppio clic o Invio copiano i campi della riga scelta in VoceElenco(0), VoceElenco(1), ... e
''' chiudono; se si chiude senza scegliere VoceElenco(0) resta "". F5 esporta QryElenco in Excel.
''' RSElenco lo chiude il chiamante.
''' </summary>
Public Class Frmelenco

    Private Scelto As Boolean = False

    Private Sub Frmelenco_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Scelto = False
            For k As Integer = 0 To UBound(VoceElenco)
                VoceElenco(k) = ""
            Next
            If ListView1.Items.Count > 0 And ListView1.SelectedItems.Count = 0 Then
                ListView1.Items(0).Selected = True
                ListView1.Items(0).Focused = True
            End If
            ListView1.Focus()
        Else
            If Not Scelto Then VoceElenco(0) = ""
            ' Il prossimo riempimento non deve riordinare a ogni riga aggiunta.
            ListView1.ListViewItemSorter = Nothing
        End If
    End Sub

    Private Sub Scegli()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim Riga As ListViewItem = ListView1.SelectedItems(0)
        Dim k As Integer

        If Riga.SubItems.Count - 2 > UBound(VoceElenco) Then ReDim Preserve VoceElenco(Riga.SubItems.Count - 2)
        For k = 0 To Riga.SubItems.Count - 2
            VoceElenco(k) = Riga.SubItems(k + 1).Text
        Next
        Scelto = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Scegli()
    End Sub

    Private Sub Frmelenco_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                Scegli()
            Case Keys.Escape
                e.Handled = True
                Me.Close()
            Case Keys.F5
                e.Handled = True
                If QryElenco = "" Then Exit Sub
                Try
                    Esporta_Query_xls(QryElenco, Db)
                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    MsgBox("Esportazione in Excel non riuscita." & vbCr & ex.Message, MsgBoxStyle.Exclamation, "Attenzione")
                End Try
        End Select
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Le colonne dei campi vanno da 1 al numero di colonne meno le due di spaziatura.
        If e.Column < 1 Or e.Column > ListView1.Columns.Count - 3 Then Exit Sub
        Select Case tipoColonnaListView(e.Column)
            Case ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adSingle, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDecimal, ADODB.DataTypeEnum.adTinyInt, ADODB.DataTypeEnum.adUnsignedTinyInt, ADODB.DataTypeEnum.adUnsignedSmallInt, ADODB.DataTypeEnum.adUnsignedInt, ADODB.DataTypeEnum.adBigInt, ADODB.DataTypeEnum.adUnsignedBigInt, ADODB.DataTypeEnum.adNumeric
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Number, ListView1.Sorting)
            Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTime, ADODB.DataTypeEnum.adDBTimeStamp
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, ListView1.Sorting)
            Case Else
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Text, ListView1.Sorting)
        End Select
        Colora_ListView(ListView1)
    End Sub

End Class
