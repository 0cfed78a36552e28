' Handles the command buttons of the deadline form: printing one contract sheet, duplicating the
' current contract, deleting and exporting its stored PDF attachments, and building filtered list
' queries. Each report path writes its SQL into the shared QryElenco and sets TipoStampa before
' showing PrintForm, or opens RSElenco itself before filling and showing Frmelenco. The list
' handlers open RSElenco on QryElenco, fill the list and close it only after the dialog returns.
' The recordsets Rs, Rx and Rxx are reused, so each is closed in the same handler that opens it; a
' second Open on a still-open recordset would fail.
Imports ADODB

Partial Public Class Frm_Scadenze
    Inherits System.Windows.Forms.Form

    Private Rs As ADODB.Recordset
    Private Rx As ADODB.Recordset
    Public codice As String
    ''' <summary>
    ''' Set to True when the form is switched to an unsaved copy in Button5_Click.
    ''' </summary>
    Private NuovoRecord As Boolean
    Private Rxx As ADODB.Recordset
    ''' <summary>
    ''' True only for the duration of the Registra call made while duplicating, and reset to False
    ''' right after.
    ''' </summary>
    Private Duplica As Boolean
    Private Tabella As String

    Friend WithEvents ComboBoxAziende As System.Windows.Forms.ComboBox
    Friend WithEvents Scadenza As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBoxFornitore As System.Windows.Forms.TextBox
    Friend WithEvents Rinnovato As System.Windows.Forms.CheckBox
    Friend WithEvents ContrattoChiuso As System.Windows.Forms.CheckBox
    Friend WithEvents GG_Preavviso As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxImporto As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Public WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents TxtCerca As System.Windows.Forms.TextBox

    Private Sub CmdNuovo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdNuovo.Click
        Nuovo()
    End Sub

    Private Sub CmdStampa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdStampa.Click

        ' When the form is editable the user must confirm. No cancels the print entirely, Yes
        ' saves through Registra and then prints. In read-only mode the prompt and the save are
        ' skipped.
        If ScadenzeReadOnly = False Then
            If MsgBox("Salvare le eventuali modifiche prima di procedere con la stampa?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + vbQuestion, "Stampa scheda contratto") = vbNo Then
                Exit Sub
            Else
                Registra()
            End If
        End If

        Dim Db1 As String = ""

        ' The company code is the first two characters of the combo text. With no company chosen
        ' (as right after Duplica) there is nothing to print.
        If ComboBoxAziende.Text = "" Then Exit Sub
        ' Substring(0, 2) needs at least two characters; combo text of a single character would
        ' throw here.
        Dim CODAZIE As String = ComboBoxAziende.Text.Substring(0, 2)
        Rx.Open("Select RagSociale, DataBaseName from AA_Aziende where Codice = '" & Replace(CODAZIE, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Rx.EOF = False Then
            ' Db1 holds the name of the selected company's own database, used below to qualify its
            ' customer/supplier table.
            Db1 = Rx.Fields("DataBaseName").Value
        End If
        Rx.Close()

        Dim qry As String = "Select Sc_Scadenze.*, SC_ScadenzeDettagli.*, CompanyName, TaxIdNumber, FiscalCode, Address, ZipCode, City, County, SC_TipoContratto.Descrizione as DescrContratto "

        qry = qry & "from SC_Scadenze LEFT JOIN SC_ScadenzeDettagli on SC_Scadenze.Codice = SC_ScadenzeDettagli.CodiceScadenze "
        qry = qry & "LEFT JOIN AA_Aziende on SC_Scadenze.Azienda = AA_Aziende.Codice "
        ' The subject row is matched on CliFor and on a CustSuppType code chosen from TipoCliFor:
        ' 'C' picks the first code, any other value picks the second.
        qry = qry & "LEFT JOIN " & Db1 & ".dbo.MA_CustSupp as TblSoggetti on SC_Scadenze.CliFor = TblSoggetti.CustSupp And TblSoggetti.CustSuppType = " &
            "Case TipoCliFor when 'C' then 3211264 else 3211265 End "
        qry = qry & "LEFT JOIN SC_TipoContratto ON SC_Scadenze.TipoContratto = SC_TipoContratto.CodiceTipoContratto "

        ' Val turns non-numeric search text into 0, so the query then selects Codice = 0.
        qry = qry & "where SC_Scadenze.Codice = " & Val(TxtCerca.Text)

        QryElenco = qry
        CartaAzienda = ComboBoxAziende.Text.Substring(0, 2)
        ' 7001 is the TipoStampa value this handler uses; the other handlers here use 7002, 7003,
        ' 7004 and 7013.
        TipoStampa = 7001
        PrintForm.ShowDialog()
        PrintForm.Close()
    End Sub

    Private Sub TextBoxOggetto_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles GG_Preavviso.Leave, TextBoxOggetto.Leave, TextBoxDataContratto.Leave, TextBoxImporto.Leave
        ' Shared by four text boxes. The sender's Tag is passed through Val, so an empty or
        ' non-numeric Tag becomes 0.
        LostF(sender, Val(sender.Tag))
        ' Empty or non-numeric text stays as it is, as LostF leaves it. Otherwise the amount is
        ' reformatted with thousands grouping and two decimals, for example 1234.5 becomes
        ' 1,234.50 with the current culture's separators.
        If sender.Name = "TextBoxImporto" AndAlso IsNumeric(TextBoxImporto.Text) Then TextBoxImporto.Text = Format(CDbl(TextBoxImporto.Text), "#,##0.00")
    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

    Private Sub GroupBox4_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles GroupBox4.Enter

    End Sub

    Private Sub CmdCancellaPDF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCancellaPDF.Click
        If ListBox1.SelectedIndex >= 0 Then
            If MsgBox("Si è sicuri di voler cancellare il PDF selezionato (" & ListBox1.Text & ") ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + vbQuestion, "A T T E N Z I O N E !!!") = vbYes Then
                ' NFile is read back from the first three characters of the list entry, the
                ' zero-padded number written when the list is filled. For example "007 -
                ' Contratto" gives 7.
                Db.Execute("Delete from SC_ScadenzePDF where CodiceScadenze = " & Val(TxtCerca.Text) & " and NFile = " & Val(ListBox1.Text.Substring(0, 3)))
                ' The list is rebuilt from the table rather than by removing one entry, so it
                ' shows exactly the rows that remain.
                ListBox1.Items.Clear()
                Rs.Open("Select NFile, Descrizione FROM SC_ScadenzePDF where CodiceScadenze = " & Val(TxtCerca.Text), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                While Rs.EOF = False
                    ' Format "000" pads 7 to "007". Delete and export depend on this
                    ' three-character prefix.
                    ListBox1.Items.Add(Format(Rs.Fields("NFile").Value, "000") & " - " & Rs.Fields("Descrizione").Value)
                    Rs.MoveNext()
                End While
                Rs.Close()
            End If
        End If
    End Sub

    Private Sub TextBoxOggetto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxOggetto.TextChanged

    End Sub

    ''' <summary>
    ''' Duplicates the current contract. After an optional save, only company, subject, code and
    ''' attachments are cleared; the other fields keep their values for the copy. Answering No skips
    ''' the duplication as well as the save.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        If ScadenzeReadOnly = False Then
            If MsgBox("Salvare le eventuali modifiche prima di procedere con la stampa?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + vbQuestion, "Stampa scheda contratto") = vbNo Then
                Exit Sub
            Else
                Duplica = True
                Registra()
            End If
        End If

        Duplica = False
        ComboBoxAziende.Text = ""
        TextBoxFornitore.Text = ""

        StatusBar1.Panels(0).Text = "F3 = Cancella   -   F7 = Rinuncia   -   F9 = Registra"
        ComboBoxAziende.Enabled = True
        ' The integer -1 becomes the text "-1" in both TxtCerca and codice, marking a record that
        ' has no code yet.
        TxtCerca.Text = -1
        codice = -1
        ' Attachments are not carried over to the copy, and Button2 stays disabled while it is
        ' unsaved.
        ListBox1.Items.Clear()
        Button2.Enabled = False
        NuovoRecord = True
        ComboBoxAziende.Focus()
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        ' CheckBox2 picks the print layout here and also switches the date filter in
        ' PreparaDatiPerStampa.
        If CheckBox2.Checked = False Then
            TipoStampa = 7002
        Else
            TipoStampa = 7004
        End If

        PreparaDatiPerStampa(1)
    End Sub

    ''' <summary>
    ''' Builds the list query into QryElenco from the filter controls. Tipo 1 also shows PrintForm;
    ''' any other value only builds the query, as Button10 does before opening it itself.
    ''' </summary>
    Private Sub PreparaDatiPerStampa(ByVal Tipo As Integer)

        Dim Qry As String

        ' With CheckBox3 clear, rows are chosen by the year of the notice limit, Scadenza minus
        ' GG_Preavviso days. A deadline 20 days into a year with 30 days' notice falls in the
        ' previous year.
        If CheckBox3.Checked = False Then
            Qry = "Select sc.Codice as Id, tipocontratto.Descrizione as TipoContratto, aziende.Descrizione as Società, CliFor, RagSocSoggetto as Soggetto, DataContratto, Scadenza, DateAdd(day, -GG_Preavviso, Scadenza) as LimitePreavviso, Rinnovato, ContrattoChiuso, Oggetto, GG_Preavviso, UfficioCompetente, NoteTesoreria, NoteTesoreriaTipologia, NoteTesoreriaRamo "

            Qry = Qry & "from SC_Scadenze as sc JOIN SC_TipoContratto as tipocontratto on TipoContratto = codiceTipoContratto JOIN AA_Aziende as aziende on Azienda = aziende.Codice "
            If CheckBox2.Checked = False Then
                Qry = Qry & "where Year(DateAdd(day, -GG_Preavviso, Scadenza)) = " & NumericUpDown1.Value
                If ComboBox4.Text <> "" Then
                    ' SelectedIndex 0 becomes month 1. The month filter is added only when the
                    ' combo has text.
                    Qry = Qry & " and Month(DateAdd(day, -GG_Preavviso, Scadenza)) = " & ComboBox4.SelectedIndex + 1
                End If
            Else
                ' With CheckBox2 checked, only rows whose notice limit falls in year 1900 are
                ' listed, grouped by the month of DataContratto instead.
                Qry = Qry & "where Year(DateAdd(day, -GG_Preavviso, Scadenza)) = 1900 and Month(DataContratto) = " & ComboBox4.SelectedIndex + 1
            End If

            If ScadenzeArea <> "" Then
                Qry = Qry & " and UfficioCompetente = '" & Replace(ScadenzeArea, "'", "''") & "' "
            End If

            If Trim(ComboBox1.Text) <> "" Then
                Qry = Qry & " and Azienda = '" & Replace(Mid(ComboBox1.Text, 1, 2), "'", "''") & "' "
            End If
        Else
            Qry = "Select sc.Codice as Id, tipocontratto.Descrizione as TipoContratto, aziende.Descrizione as Società, CliFor, RagSocSoggetto as Soggetto, DataContratto, Scadenza, DateAdd(day, -GG_Preavviso, Scadenza) as LimitePreavviso, Rinnovato, ContrattoChiuso, Oggetto, GG_Preavviso, UfficioCompetente, NoteTesoreria, NoteTesoreriaTipologia, NoteTesoreriaRamo "

            Qry = Qry & "from SC_Scadenze as sc JOIN SC_TipoContratto as tipocontratto on TipoContratto = codiceTipoContratto JOIN AA_Aziende as aziende on Azienda = aziende.Codice "
            If Trim(ComboBox1.Text) = "" Then
                ' "sc.Codice > 0" only opens the WHERE so every later filter can begin with "and".
                Qry = Qry & " where sc.Codice > 0 "
            Else
                Qry = Qry & " where Azienda = '" & Replace(Mid(ComboBox1.Text, 1, 2), "'", "''") & "' "
            End If

            If ScadenzeArea <> "" Then
                Qry = Qry & " and UfficioCompetente = '" & Replace(ScadenzeArea, "'", "''") & "' "
            End If

            ' With neither radio button checked, both customers and suppliers are included.
            If RadioButton4.Checked = True Then
                Qry = Qry & " and TipoCliFor = 'C' "
            ElseIf RadioButton5.Checked = True Then
                Qry = Qry & " and TipoCliFor = 'F' "
            End If
        End If

        ' Both branches leave an open WHERE, so these optional filters and the final clause are
        ' appended with "and".
        If ComboBox2.Text <> "" Then
            Qry = Qry & " and tipocontratto.Descrizione = '" & Replace(ComboBox2.Text, "'", "''") & "' "
        End If

        If ComboBox3.Text <> "" Then
            Qry = Qry & " and RagSocSoggetto = '" & Replace(ComboBox3.Text, "'", "''") & "' "
        End If

        ' Closed contracts are always excluded from these lists.
        Qry = Qry & "and ContrattoChiuso = 0 Order By Scadenza, Azienda, tipocontratto.Descrizione"
        QryElenco = Qry

        If Tipo = 1 Then
            PrintForm.ShowDialog()
            PrintForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the subject choices every time the combo gains focus, narrowed by the company and
    ''' contract-type combos. The blank first item lets the user clear the subject filter, since a
    ''' blank ComboBox3 adds no condition.
    ''' </summary>
    Private Sub ComboBox3_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox3.GotFocus
        Dim QRy As String = "Select sc.Codice As Id, tipocontratto.Descrizione As TipoContratto, Oggetto, aziende.Descrizione As Società, CliFor, RagSocSoggetto As Soggetto, Scadenza, GG_Preavviso, Rinnovato, ContrattoChiuso "
        QRy = QRy & "from SC_Scadenze As sc JOIN SC_TipoContratto As tipocontratto On TipoContratto = codiceTipoContratto JOIN AA_Aziende As aziende On Azienda = aziende.Codice "
        ' "Azienda <> ''" only opens the WHERE so the optional filters can begin with "and".
        QRy = QRy & " WHERE Azienda <> '' "
        If Trim(ComboBox1.Text) <> "" Then QRy = QRy & " and Azienda = '" & Replace(Mid(ComboBox1.Text, 1, 2), "'", "''") & "'"
        If Trim(ComboBox2.Text) <> "" Then QRy = QRy & " and tipocontratto.Descrizione = '" & Replace(Trim(ComboBox2.Text), "'", "''") & "'"
        ' Wraps the inner query and groups on Soggetto so each subject appears once, in
        ' alphabetical order.
        QRy = "Select Soggetto FROM (" & QRy & ") As sc GROUP BY Soggetto Order By Soggetto"
        Rxx.Open(QRy, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add("")
        While Rxx.EOF = False
            ComboBox3.Items.Add(Rxx.Fields(0).Value)
            Rxx.MoveNext()
        End While
        Rxx.Close()
    End Sub

    Private Sub CmdNoteTesoreria_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdNoteTesoreria.Click
        Frm_NoteTesoreriaScadenze.ShowDialog()
        Frm_NoteTesoreriaScadenze.Close()
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click
        TipoStampa = 7003
        PreparaDatiPerStampa(1)
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        RiempiLista(2)

        TipoStampa = 7013
        PrintForm.ShowDialog()
        PrintForm.Close()
    End Sub

    ''' <summary>
    ''' Exports the selected attachment. The PDF field's bytes are written into a binary ADODB
    ''' Stream and saved to the chosen file, replacing any file already there.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim SaveExtract As New SaveFileDialog
        SaveExtract.Title = "Nome del file da esportare"
        SaveExtract.Filter = "All files (*.pdf;*.p7m)|*.pdf;*.p7m|All files (*.*)|*.*"
        SaveExtract.FilterIndex = 1

        ' With no attachment picked there is nothing to export.
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        If SaveExtract.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Des As String
            Des = InputBox("Descrizione dell'allegato", "Caricamento PDF", SaveExtract.FileName)
            Dim fname As String = SaveExtract.FileName
            Dim strm As New ADODB.Stream
            ' The stream type must be binary before Open for Write to accept the field's byte
            ' array.
            strm.Type = StreamTypeEnum.adTypeBinary
            strm.Open()

            ' The row is located by the contract code and the three-digit prefix of the selected
            ' entry, as in the delete handler.
            Rxx.Open("Select * from SC_ScadenzePDF where CodiceScadenze = " & Val(TxtCerca.Text) & " and NFile = " & Val(ListBox1.Text.Substring(0, 3)), Db,
                       CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            strm.Write(Rxx.Fields("PDF").Value)
            strm.SaveToFile(fname, SaveOptionsEnum.adSaveCreateOverWrite)

            Rxx.Close()
            MsgBox("Esportazione terminata")
            strm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Tipo 2 builds the same filtered query without showing PrintForm; the recordset is then
    ''' opened here and shown in Frmelenco.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        PreparaDatiPerStampa(2)
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Riepilogo finanziario", 0, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' Lists the open insurance contracts (Assicurazione = 1) of every company, without using the
    ''' form's filter controls.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Dim Qryln As String

        Qryln = "Select sc.Codice As Id, tipocontratto.Descrizione As TipoContratto, Oggetto, aziende.Descrizione As Società, CliFor, RagSocSoggetto As Soggetto, Scadenza, GG_Preavviso, Rinnovato, ContrattoChiuso "
        Qryln = Qryln & "from SC_Scadenze As sc JOIN SC_TipoContratto As tipocontratto On TipoContratto = codiceTipoContratto JOIN AA_Aziende As aziende On Azienda = aziende.Codice "
        Qryln = Qryln & " WHERE Azienda <> '' "

        Qryln = Qryln & " and tipocontratto.Assicurazione = 1 and ContrattoChiuso = 0 "

        Qryln = Qryln & " Order By Azienda, Scadenza, tipocontratto.Descrizione"

        QryElenco = Qryln
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Riepilogo polizze in essere", 0, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' Each open contract with a future, non-1900 deadline can yield up to three reminders, one per
    ''' UNION branch. Each branch is listed while its Avviso1, Avviso2 or Avviso3 flag is 0. The
    ''' reminder date is Scadenza - GG_Preavviso - N + 1 with N of 60, 30 or 10. For example, 30
    ''' days' notice and N = 60 gives a date 89 days before the deadline.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim QRy As String = "Select Scadenza - GG_Preavviso - 60 + 1 as [Data avviso], 'Avviso1' as [Tipo avviso], Codice as [Id scadenza], Azienda, Scadenza, GG_Preavviso, Case when TipoCliFor = 'C' then 'Attivo' else 'Passivo' End as [Attivo/Passivo], RagSocSoggetto as Soggetto, Oggetto, Case when NoScadenza = 0 then 'No' else 'Sì' End as [Con scadenza (Sì/No)] from SC_Scadenze where Year(Scadenza) <> 1900 and Avviso1 = 0 and ContrattoChiuso = 0 and Scadenza > GetDAte()" & vbCrLf &
            "Union All" & vbCrLf &
            "Select Scadenza - GG_Preavviso - 30 + 1 as [Data avviso], 'Avviso2' as [Tipo avviso], Codice as [Id scadenza], Azienda, Scadenza, GG_Preavviso, Case when TipoCliFor = 'C' then 'Attivo' else 'Passivo' End as [Attivo/Passivo], RagSocSoggetto as Soggetto, Oggetto, Case when NoScadenza = 0 then 'No' else 'Sì' End as [Con scadenza (Sì/No)] from SC_Scadenze where Year(Scadenza) <> 1900 and Avviso2 = 0 and ContrattoChiuso = 0 and Scadenza > GetDAte()" & vbCrLf &
            "Union All" & vbCrLf &
            "Select Scadenza - GG_Preavviso - 10 + 1 as [Data avviso], 'Avviso3' as [Tipo avviso], Codice as [Id scadenza], Azienda, Scadenza, GG_Preavviso, Case when TipoCliFor = 'C' then 'Attivo' else 'Passivo' End as [Attivo/Passivo], RagSocSoggetto as Soggetto, Oggetto, Case when NoScadenza = 0 then 'No' else 'Sì' End as [Con scadenza (Sì/No)] from SC_Scadenze where Year(Scadenza) <> 1900 and Avviso3 = 0 and ContrattoChiuso = 0 and Scadenza > GetDAte()" & vbCrLf &
            "Order By [Data avviso]"
        QryElenco = QRy

        Application.UseWaitCursor = True ' La clessidra fa il suo dovere
        ' DoEvents lets the wait cursor appear before the query blocks the UI thread.
        Application.DoEvents()
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Riepilogo polizze in essere", 0, 0, False)
        ' The cursor is restored before ShowDialog so the list window does not open showing the
        ' busy cursor.
        Application.UseWaitCursor = False
        Application.DoEvents()
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub
End Class
