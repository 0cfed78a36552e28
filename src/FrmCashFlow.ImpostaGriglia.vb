' Drives the cash-flow form's two grids and the detail list behind them. The radio buttons set
' ColonneCF24 and call ImpostaGriglia, which lays out Grd1 and Grd2 for 12 or 24 months and copies
' PrevExtra into Grd2. When the user is allowed to enter these extra forecasts, the radio buttons
' also rewrite PrevExtra to PrevisionaliExtra in one transaction. Double-clicking Grd1 builds a
' detail query for the clicked cell, stores it in QryElenco for the export button and fills
' ListView1. Double-clicking a journal line in ListView1 can move it to another grid row, then
' refreshes the overview.
Imports ADODB
Partial Public Class FrmCashFlow
    Inherits Form

    Private Sub Grd1_DoubleClick(sender As Object, e As EventArgs) Handles Grd1.DoubleClick
        Dim DataD As Object, DataA As String, RigaGriglia As Long
        Dim ColonnaGriglia As Integer

        ' Label4 holds the fix date as dd/mm/yyyy hh:mm:ss: characters 7-10 give the year, 4-5 the
        ' month, 1-2 the day and 12-19 the time, rebuilt here as an SQL Server style 102 date
        ' literal.
        DataD = Label4.Text
        DataA = "CONVERT(DATETIME, '" & Mid(DataD, 7, 4) & "-" & Mid(DataD, 4, 2) & "-" & Mid(DataD, 1, 2) & " " & Mid(DataD, 12, 8) & "', 102)"
        RigaGriglia = Grd1.CurrentRowIndex
        ColonnaGriglia = Grd1.CurrentColIndex

        ' These rows are the header and separator rows that ImpostaGriglia colours or leaves
        ' blank, and rows past 33+RigheGrd1. RigheGrd1 shifts every lower row, so these checks and
        ' the colours in ImpostaGriglia must use the same offsets.
        If Grd1.Cell(RigaGriglia, ColonnaGriglia).Text = "" Or RigaGriglia = 1 Or RigaGriglia = 12 Or RigaGriglia = 26 + RigheGrd1 Or RigaGriglia = 28 + RigheGrd1 Or RigaGriglia > 33 + RigheGrd1 Then Exit Sub

        ' And binds tighter than Or, so this reads as (column 13 in 12-month mode) or column 25.
        ' Both are the "Totali" columns, which open the totals analysis instead of a single-cell
        ' detail.
        If ColonnaGriglia = 13 And Not ColonneCF24 Or ColonnaGriglia = 25 Then
            VisualizzaAnaliticaTotali(RigaGriglia, Mid(ComboBox1.Text, 1, 2), ComboBox2.Text, ComboBox4.Text, ComboBox5.Text)
            GroupBox2.Visible = True
            GroupBox1.Visible = False
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor

        ' Row 33+RigheGrd1 is the red-on-cyan row set in ImpostaGriglia, and its details come from
        ' the Fidi table for the clicked month.
        If RigaGriglia = 33 + RigheGrd1 Then
            If ColonnaGriglia = 0 Then Exit Sub
            If Grd1.Cell(RigaGriglia, ColonnaGriglia).Text = "" Then Exit Sub

            If ColonnaGriglia < 25 Then 'Visualizza ListView1SE E' RIGA 33.
                Dim MeseTabella As String = ""
                ' The Italian month name is put straight into the query as a column name, so these
                ' names must match the column names in the database. The next year's columns
                ' (13-24) show December's lines, as the grid does.
                Select Case ColonnaGriglia
                    Case Is = 1
                        MeseTabella = "Gennaio"
                    Case Is = 2
                        MeseTabella = "Febbraio"
                    Case Is = 3
                        MeseTabella = "Marzo"
                    Case Is = 4
                        MeseTabella = "Aprile"
                    Case Is = 5
                        MeseTabella = "Maggio"
                    Case Is = 6
                        MeseTabella = "Giugno"
                    Case Is = 7
                        MeseTabella = "Luglio"
                    Case Is = 8
                        MeseTabella = "Agosto"
                    Case Is = 9
                        MeseTabella = "Settembre"
                    Case Is = 10
                        MeseTabella = "Ottobre"
                    Case Is = 11
                        MeseTabella = "Novembre"
                    Case Is >= 12
                        MeseTabella = "Dicembre"
                End Select

                ' SaldiBancaMese is always joined on month 12, whatever column was clicked. Only
                ' the month column picked above is filtered to non-zero, at the fix date of the
                ' current view.
                Sql = "Select TbA.Azienda, TbA.Pdc, DescrizioneConto, " & MeseTabella & " from " & PFile & "Fidi as TbA" _
                      & " LEFT JOIN " & PFile & "SaldiBancaMese as TbB on TbA.Pdc = TbB.Pdc and TbB.Mese = 12 and TbA.Azienda = TbB.Azienda" _
                      & " where " & MeseTabella & " <> 0 " _
                      & " and TbA.FixDate = " & DataA
                ' A chosen company is matched on the first two characters of ComboBox1. With no
                ' company, the companies in EscludiAziende are left out instead.
                If ComboBox1.Text <> "" Then
                    Sql += " and TbA.Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "'"
                Else
                    Sql += " and TbA.Azienda not in (" & EscludiAziende & ")"
                End If
            End If
            ' QryElenco keeps the exact text shown in the list, so Button2 exports the same rows.
            QryElenco = Sql
            ' RSElenco is opened static and read-only, stays open only across riempio_elenco and
            ' is closed right after, so the next double-click can open it again.
            RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, True)
            RSElenco.Close()
        Else
            ' Row 32+RigheGrd1 holds monthly bank balances. Only columns 1-12 map to a month, so
            ' column 3 queries Mese = 3, and the +1 and total columns are ignored.
            If RigaGriglia = 32 + RigheGrd1 Then
                If ColonnaGriglia = 0 Or ColonnaGriglia > 12 Then Exit Sub
                Dim IdMese As Integer = ColonnaGriglia
                ' The account code literal is excluded from the balance list.
                Dim SqlSaldi As Object = "Select Azienda, PdC, DescrizioneConto, Saldo from " & PFile & "SaldiBancaMese where Mese = " & IdMese & " and FixDate = " & DataA & " And Pdc <> 'AC0408020028'"
                If ComboBox1.Text <> "" Then SqlSaldi &= " and Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "'" Else SqlSaldi &= " and Azienda not in (" & EscludiAziende & ") "
                QryElenco = SqlSaldi
                RSElenco.Open(SqlSaldi, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, True)
                RSElenco.Close()
            Else
                ' Every other cell goes to VisualizzaAnalitica with its row and column, the
                ' two-character company code and the three project filters.
                VisualizzaAnalitica(RigaGriglia, ColonnaGriglia, Mid(ComboBox1.Text, 1, 2), ComboBox2.Text, ComboBox4.Text, ComboBox5.Text)
            End If
        End If

        ' Each path that reaches here swaps the grid panel for the list panel.
        GroupBox2.Visible = True
        GroupBox1.Visible = False
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub ComboBox1_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedValueChanged
        ' The three project lists are rebuilt from scratch, each starting with a blank entry so
        ' that no project filter can be chosen.
        ComboBox2.Items.Clear()
        ComboBox4.Items.Clear()
        ComboBox5.Items.Clear()
        ComboBox2.Items.Add("")
        ComboBox4.Items.Add("")
        ComboBox5.Items.Add("")

        Dim FiltroCons As String
        ' With CheckBox3 ticked, deactivated projects are listed too.
        If CheckBox3.Checked Then FiltroCons = "" Else FiltroCons = " and Disattivata = 0 "
        If ComboBox1.Text <> "" Then
            ' Group By returns each project code once, even if it appears on several rows.
            RecS.Open("Select Commessa from AA_Commesse where Azienda = '" & Replace(Mid(ComboBox1.Text, 1, 2), "'", "''") & "' " & FiltroCons & " Group By Commessa", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Else
            RecS.Open("Select Commessa from AA_Commesse where Azienda <> '' " & FiltroCons & " Group By Commessa", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        End If
        Do While Not RecS.EOF
            ComboBox2.Items.Add(RecS.Fields("Commessa").Value)
            ComboBox4.Items.Add(RecS.Fields("Commessa").Value)
            ComboBox5.Items.Add(RecS.Fields("Commessa").Value)
            RecS.MoveNext()
        Loop
        RecS.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds both grids for the layout chosen by ColonneCF24, so callers must set that flag
    ''' first. In 24-month mode Grd1 has columns 0-27 (months, +1 months, totals, to-finish and
    ''' grand total). In 12-month mode it has columns 0-13, with column 13 relabelled as the total.
    ''' ColonneCF records which layout is active.
    ''' </summary>
    Private Sub ImpostaGriglia()
        Dim I As Integer
        Dim J As Integer

        With Grd1 'ImpostaGriglia

            If ColonneCF24 Then
                ColonneCF = 27
                .RowCount = 50
                Grd2.RowCount = 10
                .ColCount = 28
                Grd2.ColCount = 28
                ' Grd2 rows 1-8 take the extra forecasts from PrevExtra. Its columns 1-24 hold the
                ' months and its column 25 holds the row label, which goes in grid column 0.
                For I = 1 To 8
                    For J = 1 To 24
                        Grd2.Cell(I, J).Text = PrevExtra(I, J)
                    Next J
                    Grd2.Cell(I, 0).Text = PrevExtra(I, 25)
                Next I

                For I = 0 To .RowCount
                    .Row(I).Height = 17
                    .Row(I).Alignment = BaiqiSoft.GridControl.TextAlignment.MiddleCenter
                    .Row(I).Locked = True
                    .Row(I).FontSize = 8.5
                Next I
                For I = 0 To Grd2.RowCount
                    Grd2.Row(I).Height = 17
                    Grd2.Row(I).Alignment = BaiqiSoft.GridControl.TextAlignment.MiddleCenter
                    Grd2.Row(I).FontSize = 8.5
                Next I

                .Column(0).Alignment = BaiqiSoft.GridControl.TextAlignment.MiddleLeft
                .Column(0).Width = 200
                Grd2.Column(0).Width = 200
                For I = 1 To 27
                    .Column(I).Width = 64
                    Grd2.Column(I).Width = 64
                Next I
            Else
                ColonneCF = 13
                .RowCount = 50
                Grd2.RowCount = 10
                .ColCount = 14
                Grd2.ColCount = 14
                ' In 12-month mode only the first 12 forecast columns are shown, but PrevExtra
                ' still keeps all 24.
                For I = 1 To 8
                    For J = 1 To 12
                        Grd2.Cell(I, J).Text = PrevExtra(I, J)
                    Next J
                    Grd2.Cell(I, 0).Text = PrevExtra(I, 25)
                Next I

                For I = 0 To .RowCount
                    .Row(I).Height = 20
                    .Row(I).Alignment = BaiqiSoft.GridControl.TextAlignment.MiddleCenter
                    .Row(I).Locked = True
                    .Row(I).FontSize = 9
                Next I
                For I = 0 To Grd2.RowCount
                    Grd2.Row(I).Height = 20
                    Grd2.Row(I).Alignment = BaiqiSoft.GridControl.TextAlignment.MiddleCenter
                    Grd2.Row(I).FontSize = 9
                Next I

                .Column(0).Alignment = BaiqiSoft.GridControl.TextAlignment.MiddleLeft
                .Column(0).Width = 300
                Grd2.Column(0).Width = 300
                For I = 1 To 14
                    .Column(I).Width = 90
                    Grd2.Column(I).Width = 90
                Next I
            End If

            ' Column 13 is emptied on every row, because after a layout switch it can hold either
            ' the first +1 month or the 12-month total.
            For I = 1 To Grd1.RowCount - 1
                .Cell(I, 13).Text = ""
            Next I

            ' Rows 1, 12 and 26+RigheGrd1 are highlighted as non-clickable; Grd1_DoubleClick
            ' ignores exactly these rows.
            .Row(1).BackColor = Color.Yellow
            .Row(12).BackColor = Color.Yellow
            .Row(26 + RigheGrd1).BackColor = Color.LightGray
            .Row(33 + RigheGrd1).ForeColor = Color.Red
            .Row(33 + RigheGrd1).BackColor = Color.LightCyan
            .Row(35 + RigheGrd1).BackColor = Color.LightCyan

            .Cell(0, 13).Text = "GEN +1"
            .Cell(0, 14).Text = "FEB +1"
            .Cell(0, 15).Text = "MAR +1"
            .Cell(0, 16).Text = "APR +1"
            .Cell(0, 17).Text = "MAG +1"
            .Cell(0, 18).Text = "GIU +1"
            .Cell(0, 19).Text = "LUG +1"
            .Cell(0, 20).Text = "AGO +1"
            .Cell(0, 21).Text = "Set +1"
            .Cell(0, 22).Text = "OTT +1"
            .Cell(0, 23).Text = "NOV +1"
            .Cell(0, 24).Text = "DIC +1"
            .Cell(0, 25).Text = "Totali"
            .Cell(0, 26).Text = "A finire"
            .Cell(0, 27).Text = "Tot.Gen."

            .Row(1).FontBold = True
            .Row(12).FontBold = True

        End With

        With Grd2 'Inserisce intestazioni
            .Cell(0, 13).Text = "GEN +1"
            .Cell(0, 14).Text = "FEB +1"
            .Cell(0, 15).Text = "MAR +1"
            .Cell(0, 16).Text = "APR +1"
            .Cell(0, 17).Text = "MAG +1"
            .Cell(0, 18).Text = "GIU +1"
            .Cell(0, 19).Text = "LUG +1"
            .Cell(0, 20).Text = "AGO +1"
            .Cell(0, 21).Text = "Set +1"
            .Cell(0, 22).Text = "OTT +1"
            .Cell(0, 23).Text = "NOV +1"
            .Cell(0, 24).Text = "DIC +1"
            .Cell(0, 25).Text = "Totali"
            .Row(9).BackColor = Color.LightGray
            .Row(9).FontBold = True

            ' Grd2's month and total columns accept numbers with two decimals, the values that the
            ' radio buttons later save through CDbl.
            For I = 1 To 25
                .Column(I).EditMask = BaiqiSoft.GridControl.EditMask.QuarterNumber
                .Column(I).DecimalLength = 2
            Next I
        End With
        ' The +1 labels written above are overwritten here, because in 12-month mode column 13 is
        ' the total column.
        If ColonneCF = 13 Then
            Grd1.Cell(0, 13).Text = "Totali"
            Grd2.Cell(0, 13).Text = "Totali"
        End If
    End Sub

    Private Sub Grd2_Click(sender As Object, e As EventArgs) Handles Grd2.Click

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Exports whatever query was last stored in QryElenco; the double-click paths on Grd1 set
        ' it.
        Call Esporta_Query_xls(QryElenco, Db)
    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        Dim RecS As Recordset
        Dim Azienda As Object
        Dim BC As Boolean
        Dim TestoSub As String
        Dim RigaPrimaNota, RigaPrimaNotaNew As Integer
        Dim RecordPN As Long

        ' Sub-item 1 of the selected line is the company code, used to read that company's BC
        ' flag.
        Azienda = ListView1.SelectedItems(0).SubItems(1).Text

        RecS = New Recordset
        BC = False
        RecS.Open("Select * From AA_Aziende where Codice = '" & Replace(Azienda, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RecS.Fields("BC").Value = 1 Then BC = True
        RecS.Close()

        ' Only journal rows are moved or corrected. Lists without a column 16 throw here and are
        ' skipped, the same as rows whose source is not "Primanota".
        Try
            If ListView1.SelectedItems(0).SubItems(16).Text <> "Primanota" Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        ' For companies without the BC flag, users of type 0 or 3 in 12-month mode get the Mago
        ' dialog instead. TipoCorrMAGO is 2 only while the dialog is open and is set back to 1
        ' afterwards.
        If BC = False Then
            If (TipoUtente = 0 Or TipoUtente = 3) And RadioButton1.Checked = True Then
                TipoCorrMAGO = 2
                Mago.ShowDialog()
                Mago.Close()
                TipoCorrMAGO = 1
            End If

            Exit Sub
        End If

        ' Sub-item 12 is the grid row the entry is booked to and sub-item 13 is its record id.
        RigaPrimaNota = ListView1.SelectedItems(0).SubItems(12).Text
        RecordPN = ListView1.SelectedItems(0).SubItems(13).Text

        TestoSub = InputBox("Sposta la scrittura alla riga ......", "Riclassifica scrittura", RigaPrimaNota)
        ' Cancel or an empty answer stops here. Val turns non-numeric text into 0, and an
        ' unchanged row number means nothing needs updating.
        If TestoSub <> "" Then RigaPrimaNotaNew = Val(TestoSub) Else Exit Sub
        If RigaPrimaNotaNew = RigaPrimaNota Then Exit Sub

        ' The same record is moved in both tables: BC_MovimentiBanca is matched by Id, XX_Actual
        ' by company and IdRec. Moving from row 15 to 18 updates both rows to 18.
        TestoSub = "Update BC_MovimentiBanca Set Riga = " & RigaPrimaNotaNew & " where Id = " & RecordPN
        Db.Execute(TestoSub)

        TestoSub = "Update XX_Actual Set Riga = " & RigaPrimaNotaNew & " where Azienda = '" & Replace(Azienda, "'", "''") & "' and IdRec = " & RecordPN
        Db.Execute(TestoSub)

        ' The list line is updated in place so the user sees the new row without requerying.
        ListView1.SelectedItems(0).SubItems(12).Text = RigaPrimaNotaNew

        ' The grid totals are rebuilt so the moved amount leaves its old row and appears in its
        ' new one.
        Call AggiornaQuadroGenerale()

    End Sub

    Private Sub RadioButton2_Click(sender As Object, e As EventArgs) Handles RadioButton2.Click
        Dim I As Integer
        Dim PrevExtraTmp As String

        Cursor.Current = Cursors.WaitCursor
        ' The grids are hidden while ImpostaGriglia rebuilds them and shown again once the layout
        ' is complete.
        Grd1.Visible = False
        Grd2.Visible = False
        ColonneCF24 = True
        ImpostaGriglia()
        ' Columns 26 and 27 (to-finish and grand total) are shrunk to width 1, which hides them in
        ' the 24-month view.
        Grd1.Column(26).Width = 1
        Grd1.Column(27).Width = 1
        Grd2.Column(26).Width = 1
        Grd2.Column(27).Width = 1

        Grd1.Visible = True
        Grd2.Visible = True

        ' The forecasts are saved only when CheckBox2 is unticked and the user has
        ' Abil_InputExtraCF. All eight rows are deleted and inserted again inside one transaction,
        ' so a failure leaves the previous table contents.
        If CheckBox2.Checked = False And Abil_InputExtraCF = True Then
            Try
                Db.BeginTrans()
                Db.Execute("Delete FROM " & PFile & "PrevisionaliExtra")
                For I = 1 To 8
                    Sql = "Insert INTO " & PFile & "PrevisionaliExtra Values (" & I & ", "
                    For Col = 1 To 24
                        PrevExtraTmp = PrevExtra(I, Col)
                        ' CDbl turns each cell into a number, and the comma decimal separator
                        ' becomes a dot for SQL. For example "1234,5" is written as 1234.5. An
                        ' empty or non-numeric cell makes CDbl throw, which rolls back the whole
                        ' rewrite.
                        Sql += Replace(CDbl(PrevExtraTmp), ",", ".") & ", "
                    Next Col
                    If Sede.ToUpper = "MILANO" Then
                        Sql += "'" & Replace(PrevExtra(I, 25), "'", "''") & "', '" & Label4.Text & "')"
                    Else
                        ' Outside the MILANO site the fix date is reordered from dd/mm/yyyy to
                        ' mm/dd/yyyy: characters 4-6 give "mm/", 1-2 give "dd", and the rest from
                        ' character 6 adds "/yyyy hh:mm:ss".
                        Sql += "'" & Replace(PrevExtra(I, 25), "'", "''") & "', '" & Mid(Label4.Text, 4, 3) & Mid(Label4.Text, 1, 2) & Mid(Label4.Text, 6) & "')"
                    End If
                    Db.Execute(Sql)
                Next I
                Db.CommitTrans()
            Catch ex As Exception
                ' The wait cursor is cleared before the error message so the user is not left with
                ' it during the dialog.
                Cursor.Current = Cursors.Default
                Db.RollbackTrans()
                MsgBox(ErrorToString)
                Exit Sub
            End Try
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub RadioButton1_Click(sender As Object, e As EventArgs) Handles RadioButton1.Click
        Dim I, Col As Integer
        Dim PrevExtraTmp As String

        Cursor.Current = Cursors.WaitCursor
        Grd1.Visible = False
        Grd2.Visible = False
        ' Setting the flag before ImpostaGriglia selects the 14-column layout, and
        ' Grd1_DoubleClick treats column 13 as the total column from then on.
        ColonneCF24 = False
        ImpostaGriglia()
        Grd1.Visible = True
        Grd2.Visible = True

        ' This is the same all-or-nothing rewrite of PrevisionaliExtra as in 24-month mode. All 24
        ' forecast columns are saved even though only 12 are visible.
        If CheckBox2.Checked = False And Abil_InputExtraCF = True Then
            Try
                Db.BeginTrans()
                Db.Execute("Delete FROM " & PFile & "PrevisionaliExtra")
                For I = 1 To 8
                    Sql = "Insert INTO " & PFile & "PrevisionaliExtra Values (" & I & ", "
                    For Col = 1 To 24
                        PrevExtraTmp = PrevExtra(I, Col)
                        Sql += Replace(CDbl(PrevExtraTmp), ",", ".") & ", "
                    Next Col
                    If Sede.ToUpper = "MILANO" Then
                        Sql += "'" & Replace(PrevExtra(I, 25), "'", "''") & "', '" & Label4.Text & "')"
                    Else
                        Sql += "'" & Replace(PrevExtra(I, 25), "'", "''") & "', '" & Mid(Label4.Text, 4, 3) & Mid(Label4.Text, 1, 2) & Mid(Label4.Text, 6) & "')"
                    End If
                    Db.Execute(Sql)
                Next I
                Db.CommitTrans()
            Catch ex As Exception
                Cursor.Current = Cursors.Default
                Db.RollbackTrans()
                MsgBox(ErrorToString)
                Exit Sub
            End Try
        End If

        'Cancella le colonne a +1 per le voci di utilizzo, che sono poi ricalcolate
        For I = 1 To 8
            ' ImpostaGriglia copies only columns 1-12 into Grd2 in this mode, so the total column
            ' starts empty for rows 1-8.
            Grd2.Cell(I, 13).Text = ""
        Next I

        Cursor.Current = Cursors.Default

    End Sub
End Class
