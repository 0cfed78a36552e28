' Keeps one AA_Fidi row of twelve monthly amounts for each company, PdC code and year, and shows
' the rows for the chosen year in ListView1. Choosing a year reloads that list through the shared
' QryElenco, RSElenco and riempio_elenco, and resets the grid. Double-clicking a list row, or
' pressing Enter on it, loads that row into the grid, company combo and text box and enables
' editing. Saving deletes any row with the same key and inserts a new one inside a transaction,
' then refreshes the list. The single RS is shared by these paths, so each one closes it before
' another opens it.
Imports ADODB

Public Class Frm_Fidi

    ''' <summary>
    ''' ADO does not allow Open on a recordset that is already open, so every use here pairs Open
    ''' with Close.
    ''' </summary>
    Private RS As New Recordset

    Private Sub CmdRinuncia_Click(sender As Object, e As EventArgs) Handles CmdRinuncia.Click

        ' Only disables input; the grid and fields keep their values.
        GroupBox1.Enabled = False

    End Sub

    Private Sub Frm_Fidi_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ComboBox2.Items.Clear()
        For i As Integer = 2018 To 2030
            ComboBox2.Items.Add(i)
        Next i
        ' Setting the year selects it and raises SelectedIndexChanged (a DropDownList raises no TextChanged on
        ' Mono), which loads the list and sets up the grid headers.
        ComboBox2.Text = Year(Now)

        ' The comma-separated Tag is read by AllineaCampi and by the Leave handler below.
        TextBox1.Tag = "3,20,0,S,PdC,true"
        AllineaCampi(TextBox1)

        ComboBox1.Items.Clear()
        ' Later code takes the first two characters of an item as the company code, so items are
        ' matched by that prefix.
        RS.Open("Select Codice, Descrizione from AA_Aziende Order by Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While RS.EOF = False
            ComboBox1.Items.Add(RS.Fields("Codice").Value & " - " & RS.Fields("Descrizione").Value)
            RS.MoveNext()
        Loop
        RS.Close()

    End Sub

    Private Sub MixedControls_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        KeyP(sender, e)
    End Sub

    Private Sub MixedControls_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        Dim campi() As String
        ' With this Tag, campi(0) is "3" and campi(2) is "0", so LostF receives 3 and 0 and its
        ' third argument is left out.
        campi = Split(sender.Tag, ",")
        LostF(sender, Val(campi(0)), , Val(campi(2)))
    End Sub

    Private Sub MixedControls_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        KeyU(sender, e)
    End Sub

    Private Sub MixedControls_gotfocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        GotF(sender)
    End Sub

    Private Sub MixedControls_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        GotF(sender)
    End Sub

    ''' <summary>
    ''' Fills the ? placeholders in the order the values are passed. Strings become adVarWChar sized
    ''' to their length, and Math.Max keeps an empty string at size 1. Every other value becomes
    ''' adDouble, so ("…Azienda = ? and Anno = ?", "01", 2024.0) gives a two-character text and a
    ''' double.
    ''' </summary>
    Private Function ComandoSql(ByVal sql As String, ByVal ParamArray valori() As Object) As Command
        Dim cmd As New Command
        cmd.ActiveConnection = Db
        cmd.CommandText = sql
        For Each valore As Object In valori
            If TypeOf valore Is String Then
                cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(CStr(valore))), valore))
            Else
                cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, 0, valore))
            End If
        Next
        Return cmd
    End Function

    Private Sub CmdRegistra_Click(sender As Object, e As EventArgs) Handles CmdRegistra.Click

        Dim i As Int32

        Try

            Db.BeginTrans()

            ' Deleting first makes a save replace the existing key. The delete and the insert
            ' share one transaction, so a failure rolls back both.
            ComandoSql("Delete from AA_Fidi where Azienda = ? and PdC = ? and Anno = ?", Mid(ComboBox1.Text, 1, 2), TextBox1.Text, Val(ComboBox2.Text)).Execute()

            ' Opened only to get an updatable recordset with the table's columns for AddNew.
            RS.Open("Select * from AA_Fidi where PdC = ''", Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

            RS.AddNew()
            RS.Fields("Azienda").Value = Mid(ComboBox1.Text, 1, 2)
            RS.Fields("PdC").Value = TextBox1.Text
            RS.Fields("Anno").Value = Val(ComboBox2.Text)

            For i = 1 To 12
                ' Grid row i is written to field i+1 by position, so the month columns must sit at
                ' positions 2 to 13. Text that CDbl cannot convert jumps to the Catch and the
                ' whole save is rolled back.
                RS.Fields(i + 1).Value = CDbl(Grd1.Cell(i, 1).Text)
            Next i

            RS.Update()

            RS.Close()

            Db.CommitTrans()

        Catch ex As Exception

            Cursor.Current = Cursors.Default
            ' Exit Sub skips the list refresh and leaves the group enabled, so the entry can be
            ' corrected and saved again (RS, left open by a failure after its Open, is closed).
            If RS.State <> ObjectStateEnum.adStateClosed Then RS.Close()
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub

        End Try

        ' Runs only after a commit. It repeats the list reload from ComboBox2_SelectedIndexChanged
        ' but does not reset the grid.
        GroupBox1.Enabled = False

        QryElenco = "SELECT * from AA_Fidi WHERE Anno = " & Val(ComboBox2.Text) & " ORDER BY Anno, Azienda, PdC"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Me, "", ListView1, "", 1000, 1000, False, , 10)
        RSElenco.Close()

    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click

        Me.Close()

    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick

        ListViewDblClick()

    End Sub

    Public Sub ListViewDblClick()

        Dim i As Int32, v As Int32

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        If ListView1.Items.Count <> 0 Then

            If ListView1.Columns.Count > 1 Then

                ' Subitems 1 to Count-3 go into VoceElenco from index 0. The query below reads
                ' indexes 0, 1 and 14, so the list needs at least 18 columns for index 14 to be
                ' filled by this row.
                For i = 1 To ListView1.Columns.Count - 3

                    VoceElenco(i - 1) = ListView1.SelectedItems(0).SubItems(i).Text

                Next i

            End If

        End If

        ' The Command carries its own connection, so Open leaves the connection argument out.
        RS.Open(ComandoSql("Select * from AA_Fidi where " & _
                "Azienda = ? and " & _
                "Pdc = ? and " & _
                "Anno = ?", VoceElenco(0), VoceElenco(1), Val(VoceElenco(14))), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        With Grd1
            .Cell(1, 1).Text = Format(RS.Fields("Gennaio").Value, "0.00")
            .Cell(2, 1).Text = Format(RS.Fields("Febbraio").Value, "0.00")
            .Cell(3, 1).Text = Format(RS.Fields("Marzo").Value, "0.00")
            .Cell(4, 1).Text = Format(RS.Fields("Aprile").Value, "0.00")
            .Cell(5, 1).Text = Format(RS.Fields("Maggio").Value, "0.00")
            .Cell(6, 1).Text = Format(RS.Fields("Giugno").Value, "0.00")
            .Cell(7, 1).Text = Format(RS.Fields("Luglio").Value, "0.00")
            .Cell(8, 1).Text = Format(RS.Fields("Agosto").Value, "0.00")
            .Cell(9, 1).Text = Format(RS.Fields("Settembre").Value, "0.00")
            .Cell(10, 1).Text = Format(RS.Fields("Ottobre").Value, "0.00")
            .Cell(11, 1).Text = Format(RS.Fields("Novembre").Value, "0.00")
            .Cell(12, 1).Text = Format(RS.Fields("Dicembre").Value, "0.00")
        End With

        ' If no item has a matching prefix, the combo keeps its previous text.
        For v = 0 To ComboBox1.Items.Count - 1
            If Mid(ComboBox1.Items(v), 1, 2) = VoceElenco(0) Then
                ComboBox1.Text = ComboBox1.Items(v)
                Exit For
            End If
        Next v

        TextBox1.Text = RS.Fields("Pdc").Value

        RS.Close()

        ' A later save deletes and rewrites the row for the key now shown.
        GroupBox1.Enabled = True

    End Sub

    Private Sub ListView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListView1.KeyPress
        ' Keys.Enter is 13, the carriage-return character code, so Enter acts like a double-click.
        If Asc(e.KeyChar) = Keys.Enter Then ListViewDblClick()
    End Sub

    Private Sub CmdNuovo_Click(sender As Object, e As EventArgs) Handles CmdNuovo.Click

        ' Nothing is cleared, so the grid and text box keep the values of the last loaded or reset
        ' record.
        GroupBox1.Enabled = True
        ComboBox1.Focus()

    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged

        ' Val returns 0 for empty or non-numeric text, and the number is then concatenated into
        ' the query.
        QryElenco = "SELECT * from AA_Fidi WHERE Anno = " & Val(ComboBox2.Text) & " ORDER BY Anno, Azienda, PdC"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Me, "", ListView1, "", 1000, 1000, False, , 10)
        RSElenco.Close()

        With Grd1
            For r As Int32 = 0 To 12
                .Row(r).Height = 19
                .Cell(r, 1).Text = "0,00"
            Next r
            .Cell(0, 0).Text = "Mese"
            .Cell(0, 1).Text = "Importo"
            .Cell(1, 0).Text = "Gennaio"
            .Cell(2, 0).Text = "Febbraio"
            .Cell(3, 0).Text = "Marzo"
            .Cell(4, 0).Text = "Aprile"
            .Cell(5, 0).Text = "Maggio"
            .Cell(6, 0).Text = "Giugno"
            .Cell(7, 0).Text = "Luglio"
            .Cell(8, 0).Text = "Agosto"
            .Cell(9, 0).Text = "Settembre"
            .Cell(10, 0).Text = "Ottobre"
            .Cell(11, 0).Text = "Novembre"
            .Cell(12, 0).Text = "Dicembre"
            .Column(1).Alignment = BaiqiSoft.GridControl.TextAlignment.RightCenter
        End With

    End Sub

End Class
