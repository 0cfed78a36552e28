' The form's data-extraction handlers fill the project lists from AA_Commesse and switch the grids
' between the live XX_ tables and a stored ZZ_ snapshot. They also save the extra rows of Grd2 and
' add manual entries to XX_Partite. RadioButton3 or ComboBox6 sets the shared PFile prefix, which
' CheckBox2 then uses when it rewrites PrevisionaliExtra. They also load AnnoCorrente,
' MeseCorrente and UltimoMeseAct, which drive the column shading and the column-to-month mapping
' in CmdRegistra. RecS is a single recordset that several handlers reuse, each opening and closing
' it in turn.
Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by CheckBox3, RadioButton3 and ComboBox6. Each opens it and closes it before
    ''' returning, because ADO raises an error when Open is called on a recordset that is already
    ''' open.
    ''' </summary>
    Private ReadOnly RecS As Object = New ADODB.Recordset
    ' The extras by Grd2 row (1-8, and 9, the total row, which can be typed into too) and month
    ' (1-24), the description at 25.
    Private ReadOnly PrevExtra(9, 25) As String

    ''' <summary>
    ''' Rebuilds the three project lists from scratch. Each list starts with a blank item so that no
    ''' project can be chosen, then gets every distinct Commessa that passes the filters.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        ComboBox2.Items.Clear()
        ComboBox4.Items.Clear()
        ComboBox5.Items.Clear()
        ComboBox2.Items.Add("")
        ComboBox4.Items.Add("")
        ComboBox5.Items.Add("")
        Dim FiltroCons As String

        ' An empty FiltroCons also lists deactivated projects.
        If CheckBox3.Checked Then FiltroCons = "" Else FiltroCons = " and Disattivata = 0 "

        ' The company code is the first two characters of ComboBox1; an item "01 - ..." filters on
        ' '01'. With no company chosen, every non-empty company is included, and Group By removes
        ' duplicate projects.
        If ComboBox1.Text <> "" Then
            RecS.Open("Select Commessa from AA_Commesse where Azienda = '" & Replace(Mid(ComboBox1.Text, 1, 2), "'", "''") & "' " & FiltroCons & " Group By Commessa", db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Else
            RecS.Open("Select Commessa from AA_Commesse where Azienda <> '' " & FiltroCons & " Group By Commessa", db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        End If
        Do While Not RecS.EOF
            ComboBox2.Items.Add(RecS.Fields("Commessa").Value)
            ComboBox4.Items.Add(RecS.Fields("Commessa").Value)
            ComboBox5.Items.Add(RecS.Fields("Commessa").Value)
            RecS.MoveNext
        Loop
        RecS.Close()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Switches Grd2 between the two value formats. When checked and Abil_InputExtraCF allows
    ''' input, it first saves rows 1-8 of PrevExtra and then locks the grid. When unchecked, it
    ''' shows the Formatta values and unlocks the grid for users allowed to type. Row 9 of PrevExtra
    ''' is shown elsewhere but never saved here.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        Dim Riga, Colonna As Integer


        If CheckBox2.Checked Then
            If Abil_InputExtraCF Then

                Try
                    db.BeginTrans()
                    ' The delete and all eight inserts share one transaction, so a failed insert
                    ' rolls back to the previous rows instead of leaving the table half written.
                    db.Execute("Delete FROM " & PFile & "PrevisionaliExtra")
                    For Riga = 1 To 8
                        Sql = "Insert INTO " & PFile & "PrevisionaliExtra Values (" & Riga & ", "
                        For Colonna = 1 To 24
                            Dim VAppo As Double
                            ' The String-to-Double conversion throws on text that is not a number.
                            ' The Catch then rolls back the whole save.
                            VAppo = PrevExtra(Riga, Colonna)
                            ' Under a culture with a decimal comma, 1234,5 becomes 1234.5, so the
                            ' SQL literal parses as one number rather than two values.
                            Sql = Sql & Replace(CStr(VAppo), ",", ".") & ", "

                            Grd2.Cell(Riga, Colonna).Text = FormattaX(Grd2, PrevExtra(Riga, Colonna), Riga, Colonna)
                        Next
                        ' Outside Milano the Label4 text is reordered from day-first to
                        ' month-first. For "dd/MM/yyyy hh:mm:ss", Mid(4,3) gives "MM/", Mid(1,2)
                        ' gives "dd" and Mid(6) gives "/yyyy hh:mm:ss", which yields "MM/dd/yyyy
                        ' hh:mm:ss".
                        If Sede.ToUpper = "MILANO" Then
                            Sql = Sql & "'" & Replace(PrevExtra(Riga, 25), "'", "''") & "', " & "'" & Replace(Label4.Text, "'", "''") & "')"
                        Else
                            Sql = Sql & "'" & Replace(PrevExtra(Riga, 25), "'", "''") & "', " & "'" & Replace(Mid(Label4.Text, 4, 3) & Mid(Label4.Text, 1, 2) & Mid(Label4.Text, 6), "'", "''") & "')"
                        End If
                        db.Execute(Sql)
                    Next
                    db.CommitTrans()
                Catch ex As Exception
                    ' Exit Sub skips the grid refresh and the lock below, so the grid keeps its
                    ' old text while CheckBox2 stays checked.
                    Cursor.Current = Cursors.Default
                    db.RollbackTrans()
                    MsgBox(ErrorToString)
                    Exit Sub
                End Try
            Else
                For Riga = 1 To 8
                    For Colonna = 1 To 24
                        Grd2.Cell(Riga, Colonna).Text = FormattaX(Grd2, PrevExtra(Riga, Colonna), Riga, Colonna)
                    Next
                Next
            End If
            Grd2.Editable = False
        Else
            For Riga = 1 To 8
                For Colonna = 1 To 24
                    Grd2.Cell(Riga, Colonna).Text = Formatta(Grd2, PrevExtra(Riga, Colonna), Riga, Colonna)
                Next
            Next
            If Abil_InputExtraCF Then Grd2.Editable = True
        End If
        ' Both branches end by reloading the detail grid with the current filters and recomputing
        ' the totals.
        VisualizzaDettaglioInGriglia(Mid(ComboBox1.Text, 1, 2), ComboBox2.Text, ComboBox4.Text, ComboBox5.Text)
        CalcolaTotali()
    End Sub

    Private Sub Grd1_Click(sender As Object, e As EventArgs) Handles Grd1.Click

    End Sub


    ''' <summary>
    ''' Totals are recalculated first. For Milano, row 37 of Grd1 then becomes row 35 plus the
    ''' running sum of Grd2 row 9 up to that column. With extras of 10 and 20 in columns 1 and 2 and
    ''' a row 35 value of 100 in each, row 37 reads 110 and then 130. An empty row 35 cell counts as
    ''' 0.
    ''' </summary>
    Private Sub Grd2_AfterSelectionChange(sender As Object, e As BaiqiSoft.GridControl.AfterSelectionChangeEventArgs) Handles Grd2.AfterSelectionChange
        CalcolaTotali()
        Dim Colonna, Riga As Integer

        If Sede.ToUpper = "MILANO" Then
            Dim TotExtra, TotaleRiga As Double
            TotExtra = 0
            For Colonna = 1 To ColonneCF - 1
                TotExtra = TotExtra + CDbl(Grd2.Cell(9, Colonna).Text)
                If Grd1.Cell(35, Colonna).Text <> "" Then
                    TotaleRiga = Grd1.Cell(35, Colonna).Text
                Else
                    TotaleRiga = 0
                End If
                Grd1.Cell(37, Colonna).Text = Formatta(Grd1, TotaleRiga + TotExtra, 37, Colonna)
            Next
        End If
        ' Blank cells in rows 1-8 are set to 0 only after CalcolaTotali has run on the current
        ' text.
        For Riga = 1 To 8
            For Colonna = 1 To Grd2.ColCount - 1
                If Grd2.Cell(Riga, Colonna).Text = "" Then Grd2.Cell(Riga, Colonna).Text = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' Lists one item per FixDate and Descrizione pair, formatted as "dd/MM/yyyy HH:mm:ss -
    ''' Descrizione". ComboBox6_SelectedIndexChanged cuts that text apart by fixed character
    ''' positions, so the format string and that parser must change together.
    ''' </summary>
    Private Sub RadioButton4_Click(sender As Object, e As EventArgs) Handles RadioButton4.Click
        Dim RSX As New ADODB.Recordset


        ComboBox6.Items.Clear()

        RSX.Open("Select ZZ_Actual.FixDate, Descrizione From ZZ_Actual Left Join ZZ_Periodi on ZZ_Actual.FixDate = ZZ_Periodi.FixDate  Group by ZZ_Actual.FixDate, Descrizione order By Descrizione", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        Do Until RSX.EOF
            ComboBox6.Items.Add(Format(RSX(0).Value, "dd/MM/yyyy HH:mm:ss") & " - " & RSX(1).Value)
            RSX.MoveNext()
        Loop
        RSX.Close()

        ComboBox6.Enabled = True
        ' Grd2 stays disabled while snapshots are being browsed; RadioButton3 re-enables it.
        Grd2.Enabled = False
    End Sub

    ''' <summary>
    ''' Returns to the live data. It sets PFile to XX_ and reloads the year and month parameters,
    ''' ids 1-3, from AA_Parametri. The parameter rows must exist, since their fields are read
    ''' without an EOF check.
    ''' </summary>
    Private Sub RadioButton3_Click(sender As Object, e As EventArgs) Handles RadioButton3.Click
        Dim Riga As Integer


        ComboBox6.Enabled = False

        RSElenco.Open("Select Top 1 Fixdate FROM XX_SaldiBancaMese", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        ' If the table is empty (no extraction yet), Label4 keeps its previous text.
        If Not RSElenco.EOF Then Label4.Text = RSElenco.Fields(0).Value

        RSElenco.Close()

        PFile = "XX_"

        ComboBox6.Items.Clear()

        RecS.Open("Select Valore from AA_Parametri where id = 1", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        AnnoCorrente = RecS.Fields("Valore").Value
        RecS.Close()


        RecS.Open("Select Valore from AA_Parametri where id = 2", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        UltimoMeseAct = RecS.Fields("Valore").Value
        RecS.Close()
        RecS.Open("Select Valore from AA_Parametri where id = 3", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        MeseCorrente = RecS.Fields("Valore").Value
        RecS.Close()

        ' Columns up to UltimoMeseAct are shaded grey and the rest white. A value of 3 greys
        ' columns 1-3, and a value of 0 greys none. Rows 26, 33 and 35 are shifted down by
        ' RigheGrd1.
        For Riga = 1 To UltimoMeseAct
            Grd1.Column(Riga).BackColor = Color.FromArgb(240, 240, 240)
        Next
        For Riga = UltimoMeseAct + 1 To Grd1.ColCount - 1
            Grd1.Column(Riga).BackColor = Color.FromArgb(255, 255, 255)
        Next
        Grd1.Row(1).BackColor = Color.Yellow
        Grd1.Row(12).BackColor = Color.Yellow
        Grd1.Row(26 + RigheGrd1).BackColor = Color.LightGray
        Grd1.Row(33 + RigheGrd1).BackColor = Color.LightCyan
        Grd1.Row(35 + RigheGrd1).BackColor = Color.LightCyan

        Grd2.Enabled = True
    End Sub

    ''' <summary>
    ''' Label4 takes the whole combo text, description included. Only its fixed leading positions
    ''' are read after that.
    ''' </summary>
    Private Sub ComboBox6_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox6.SelectedIndexChanged
        Dim Riga As Integer

        Label4.Text = ComboBox6.Text

        PFile = "ZZ_"

        Dim DtoX As String

        With Label4.Text
            ' Positions 7-10, 4-5, 1-2 and 12-19 are rearranged into "yyyy-MM-dd HH:mm:ss" and
            ' passed to CONVERT with style 102, so the lookup matches on FixDate.
            DtoX = "CONVERT(DATETIME, '" & Replace(Mid(Label4.Text, 7, 4) & "-" & Mid(Label4.Text, 4, 2) & "-" & Mid(Label4.Text, 1, 2) & " " & Mid(Label4.Text, 12, 8), "'", "''") & "', 102)"
        End With

        ' A snapshot listed without a ZZ_Periodi row (the left join lists it too) keeps the year
        ' and months in use.
        RecS.Open("Select * from ZZ_Periodi where FixDate = " & DtoX, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If Not RecS.EOF Then
            UltimoMeseAct = RecS.Fields("UltimoMeseChiuso").Value
            MeseCorrente = RecS.Fields("MeseCorrente").Value
            AnnoCorrente = RecS.Fields("AnnoCorrente").Value
        End If
        RecS.Close()

        ' Same shading as RadioButton3, using the snapshot's months when a ZZ_Periodi row was
        ' found.
        For Riga = 1 To UltimoMeseAct
            Grd1.Column(Riga).BackColor = Color.FromArgb(240, 240, 240)
        Next
        For Riga = UltimoMeseAct + 1 To Grd1.ColCount - 1
            Grd1.Column(Riga).BackColor = Color.FromArgb(255, 255, 255)
        Next
        Grd1.Row(1).BackColor = Color.Yellow
        Grd1.Row(12).BackColor = Color.Yellow
        Grd1.Row(26 + RigheGrd1).BackColor = Color.LightGray
        Grd1.Row(33 + RigheGrd1).BackColor = Color.LightCyan
        Grd1.Row(35 + RigheGrd1).BackColor = Color.LightCyan
    End Sub

    Private Sub FrmCashFlow_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    End Sub

    Private Sub GroupBox1_Resize(sender As Object, e As EventArgs) Handles GroupBox1.Resize

    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged

    End Sub


    ''' <summary>
    ''' Shows the entry panel; CmdRegistra saves what is typed into it.
    ''' </summary>
    Private Sub CmdNuovaRiga_Click(sender As Object, e As EventArgs) Handles CmdNuovaRiga.Click
        GroupBox4.Visible = True 'Inserimento Nuova Partita
    End Sub

    ''' <summary>
    ''' Adds a manual entry to XX_Partite for the selected Grd1 cell. The new row is a copy of the
    ''' ZZ_Partite row with the highest NRec, taking fields 0-9 and 11 onward but not field 10. The
    ''' named fields are then overwritten, and FixDate is taken from XX_Actual.
    ''' </summary>
    Private Sub CmdRegistra_Click(sender As Object, e As EventArgs) Handles CmdRegistra.Click
        Dim RSX As New ADODB.Recordset
        Dim RSY As New ADODB.Recordset
        Dim Col As Integer
        Dim RigaTemp As Long
        Dim ColTemp As Integer
        Dim AnnoX, MeseX As Integer

        RigaTemp = Grd1.CurrentRowIndex
        ColTemp = Grd1.CurrentColIndex

        If ComboBoxAziende.Text = "" Then
            MsgBox("Scegliere l'Azienda in cui inserire la scrittura")
            Exit Sub
        End If

        Try
            Db.BeginTrans()
            ' ZZ_Partite must hold at least one row. Reading fields from an empty recordset raises
            ' an error, and the Catch then rolls everything back.
            RSX.Open("Select Top 1 * from ZZ_Partite Order By NRec Desc", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            RSY.Open("Select Top 1 * from XX_Partite", Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

            ' Columns 1-12 are months of AnnoCorrente, and columns 13-24 are months of the
            ' following year. Column 14 gives month 2 of AnnoCorrente + 1, so Scadenza is "01/02/"
            ' followed by that year.
            If ColTemp < 13 Then
                AnnoX = AnnoCorrente
                MeseX = ColTemp
            Else
                AnnoX = CDbl(AnnoCorrente) + 1
                MeseX = ColTemp - 12
            End If
            RSY.AddNew()

            For Col = 0 To 9
                RSY(Col).Value = RSX(Col).Value
            Next
            For Col = 11 To RSX.Fields.Count - 1
                RSY(Col).Value = RSX(Col).Value
            Next

            RSY("Azienda").Value = ComboBoxAziende.Text.Substring(0, 2)
            RSY("IdPartite").Value = 0
            RSY("NMov").Value = 0
            RSY("CliFor").Value = ""
            RSY("Commessa").Value = ""
            RSY("Scadenza").Value = "01/" & Format(MeseX, "00") & "/" & AnnoX
            ' An empty amount is written back as "0", so the later CDbl calls and the grid update
            ' see a number.
            If TextBoxImporto.Text = "" Then TextBoxImporto.Text = "0"
            RSY("Importo").Value = CDbl(TextBoxImporto.Text)
            RSY("Gruppo").Value = ""
            ' The grid row index is stored in Riga, which ties the entry to the row it was added
            ' on.
            RSY("Riga").Value = RigaTemp
            RSY("RagSoCliFor").Value = ""
            RSY("DtaDocumento").Value = Now
            RSY("TotalePartita").Value = CDbl(TextBoxImporto.Text)
            RSY("Note").Value = TextBoxDescrizione.Text
            RSY("Bloccata").Value = 0

            RSX.Close()

            RSX.Open("Select Top 1 FixDate from XX_Actual", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

            RSY("FixDate").Value = RSX("FixDate").Value

            RSY.Update()
            RSY.Close()

            RSX.Close()


            Db.CommitTrans()

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            Db.RollbackTrans()
            MsgBox(ErrorToString)
            Exit Sub
        End Try

        ' The grid cell changes only after the commit succeeds. On error the Catch exits first,
        ' leaving the cell as it was. In the thousands view the amount is added in thousands.
        Grd1.Cell(RigaTemp, ColTemp).Text = Formatta(Grd1, CDbl(Grd1.Cell(RigaTemp, ColTemp).Text) + CDbl(TextBoxImporto.Text) / IIf(CheckBox2.Checked, 1000, 1), RigaTemp, ColTemp)
        CalcolaTotali()
        ' Reloads the analytical detail for the same cell so the new entry appears next to the
        ' updated total.
        VisualizzaAnalitica(RigaTemp, ColTemp, Mid(ComboBox1.Text, 1, 2), ComboBox2.Text, ComboBox4.Text, ComboBox5.Text)
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub


    ''' <summary>
    ''' Left empty: the handlers that need the company read ComboBox1.Text directly when they run.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub

End Class
