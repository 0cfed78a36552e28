' Sets up the cash-flow form when it loads. It reads the current year, last actual month and
' current month from AA_Parametri, using ids 12 to 14 instead of 1 to 3 when PFile is "SZ_". It
' fills the company and job combos and labels the rows of Grd1 in one of two layouts, chosen by
' Sede. It loads the extra forecast entries into both Grd2 and the PrevExtra array, then sizes the
' controls to the MDI parent. The one RecS recordset is shared by every query, so each Open is
' followed by a Close before the next Open. CalcolaTotali runs only once the data and layout are
' in place.
Imports System.Windows.Forms
Imports BaiqiSoft.GridControl
Imports ADODB
Imports System.Drawing

Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form


    Private Sub FrmCashFlow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Grd2 starts read-only and becomes editable only when Abil_InputExtraCF is set, so users
        ' without that flag can view the extra entries but not type into them.
        Grd2.Editable = False
        If Abil_InputExtraCF Then
            Grd2.Editable = True
        End If

        ' RigheGrd1 records the row offset between the two Grd1 layouts below. It is 0 for Milano
        ' and 10 elsewhere, which matches "Flusso di cassa mese" sitting at row 26 in one layout
        ' and row 36 in the other.
        RigheGrd1 = 0
        ' ToUpper makes the site test case-insensitive, so "Milano" or "milano" both select the
        ' Milano layout.
        If Sede.ToUpper <> "MILANO" Then
            RigheGrd1 = 10
        End If


        ' The form is sized from the MDI parent rather than fixed. For example, a parent 1280 by
        ' 900 gives a form 1250 by 750 placed at 2,2.
        Me.Width = My.Forms.FrmMDI.Width - 30
        Me.Height = My.Forms.FrmMDI.Height - 150

        Me.Top = 2
        Me.Left = 2

        Dim w As Integer
        Dim y As Long

        ' DoEvents lets the wait cursor appear before the blocking database reads that follow.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        ' Each id in AA_Parametri is expected to exist. With no matching row, reading
        ' Fields("Valore").Value at EOF raises an ADODB error instead of yielding a default.
        RecS.Open("Select Valore from AA_Parametri where id = 1", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        AnnoCorrente = RecS.Fields("Valore").Value
        RecS.Close()
        RecS.Open("Select Valore from AA_Parametri where id = 2", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        UltimoMeseAct = RecS.Fields("Valore").Value
        RecS.Close()
        RecS.Open("Select Valore from AA_Parametri where id = 3", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        MeseCorrente = RecS.Fields("Valore").Value
        RecS.Close()
        ' For the "SZ_" prefix the three values read above are simply overwritten, so only the ids
        ' 12 to 14 values take effect.
        If PFile = "SZ_" Then
            RecS.Open("Select Valore from AA_Parametri where id = 12", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            AnnoCorrente = RecS.Fields("Valore").Value
            RecS.Close()
            RecS.Open("Select Valore from AA_Parametri where id = 13", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            UltimoMeseAct = RecS.Fields("Valore").Value
            RecS.Close()
            RecS.Open("Select Valore from AA_Parametri where id = 14", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            MeseCorrente = RecS.Fields("Valore").Value
            RecS.Close()
        End If


        Dim TabAziende As New DataTable
        TabAziende.Columns.Add("Codice", GetType(String))
        TabAziende.Columns.Add("Nome", GetType(String))

        ' The blank first row gives ComboBox1 an empty "no company" choice at index 0, ahead of
        ' the real companies.
        TabAziende.Rows.Add("", "")
        RecS.Open("Select Codice, Descrizione from AA_Aziende", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not RecS.EOF
            TabAziende.Rows.Add(RecS.Fields("Codice").Value, RecS.Fields("Descrizione").Value)
            RecS.MoveNext()
        Loop
        RecS.Close()

        ' Display and value are both the company code. OwnerDrawFixed leaves item painting to a
        ' DrawItem event handler, so the Nome column is only visible if that handler uses it.
        ComboBox1.DataSource = TabAziende
        ComboBox1.DisplayMember = "Codice"
        ComboBox1.ValueMember = "Codice"
        ComboBox1.DrawMode = DrawMode.OwnerDrawFixed

        ' The three job combos get identical contents, each with a blank first entry for "no job".
        ComboBox2.Items.Clear()
        ComboBox4.Items.Clear()
        ComboBox5.Items.Clear()

        ComboBox2.Items.Add("")
        ComboBox4.Items.Add("")
        ComboBox5.Items.Add("")
        ' CheckBox3 decides whether deactivated jobs are listed; unchecked keeps only Disattivata
        ' = 0. Group By Commessa lists each job once even if it has several rows. The box is read
        ' only at this point, so changing it later has no effect here.
        If CheckBox3.Checked Then
            RecS.Open("Select Commessa from AA_Commesse Group By Commessa", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Else
            RecS.Open("Select Commessa from AA_Commesse where Disattivata = 0 Group By Commessa", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        End If
        Do While Not RecS.EOF
            ComboBox2.Items.Add(RecS.Fields("Commessa").Value)
            ComboBox4.Items.Add(RecS.Fields("Commessa").Value)
            ComboBox5.Items.Add(RecS.Fields("Commessa").Value)
            RecS.MoveNext()
        Loop
        RecS.Close()


        With Grd1
            ' Shades the month columns that already hold actual figures, with column n standing
            ' for month n. For example, UltimoMeseAct = 4 greys January to April, and 0 greys
            ' nothing.
            For w = 1 To UltimoMeseAct
                .Column(w).BackColor = Color.FromArgb(240, 240, 240)
            Next

            ' ImpostaGriglia runs after the shading and before any row labels are written.
            ImpostaGriglia()

            ' Milano layout: income rows 2 to 11 under the header at 1, expense rows 13 to 25
            ' under the header at 12, the monthly flow at 26, and summary rows 28 to 37.
            If Sede.ToUpper = "MILANO" Then
                .Row(1).BackColor = Color.Yellow
                .Cell(1, 0).FontBold = True
                .Cell(1, 0).Text = "Entrate"
                .Cell(2, 0).Text = "Clienti per Appalti"
                .Cell(3, 0).Text = "Clienti per Locazioni"
                .Cell(4, 0).Text = "Clienti per Vendite"
                .Cell(5, 0).Text = "Clienti per Albergo"
                .Cell(6, 0).Text = "Clienti per Ormeggi"
                .Cell(7, 0).Text = "Clienti per Parcheggi"
                .Cell(8, 0).Text = "Erogazione Mutui"

                .Cell(9, 0).Text = "Entrate diverse"
                .Cell(10, 0).Text = "Assicurazioni ed altri oneri"
                .Cell(11, 0).Text = "Proventi su c/c e altri proventi"

                .Row(12).BackColor = Color.Yellow
                .Cell(12, 0).FontBold = True
                .Cell(12, 0).Text = "Uscite"
                .Cell(13, 0).Text = "Fornitori per Appalti"
                .Cell(14, 0).Text = "Fornitori per Locazioni"
                .Cell(15, 0).Text = "Fornitori per Albergo"
                .Cell(16, 0).Text = "Fornitori per Ormeggi"
                .Cell(17, 0).Text = "Personale e contributi"
                .Cell(18, 0).Text = "Professionisti e ritenute"
                .Cell(19, 0).Text = "Uscite diverse"
                .Cell(20, 0).Text = "Assicurazioni ed altri oneri"
                .Cell(21, 0).Text = "Erario"
                .Cell(22, 0).Text = "Oneri e tasse comunali"
                .Cell(23, 0).Text = "Rimborso mutui"
                .Cell(24, 0).Text = "Oneri finanziari mutui"
                .Cell(25, 0).Text = "Interessi su c/c ed altre spese"

                .Row(26).BackColor = Color.LightGray
                .Cell(26, 0).Alignment = TextAlignment.MiddleRight
                .Cell(26, 0).Text = "Flusso di cassa mese"
                .Cell(28, 0).FontBold = True
                .Cell(30, 0).FontBold = True
                .Cell(32, 0).FontBold = True

                .Cell(28, 0).Text = "Flusso di Cassa Progressivo"
                .Cell(30, 0).Text = "Finanziamenti intragruppo"
                .Cell(32, 0).Text = "Saldo conti correnti"

                .Row(33).ForeColor = Color.Red
                .Row(33).BackColor = Color.LightCyan
                .Cell(33, 0).Text = "Fidi"
                .Cell(34, 0).Text = "Variazione Fido"

                .Row(35).BackColor = Color.LightCyan
                .Cell(35, 0).Text = "Totale disponibilità"

                .Cell(37, 0).Text = "Disponibilità con Extra"
            Else
                ' Non-Milano layout: the job filters are hidden. Income rows run 2 to 11 and
                ' expense rows 13 to 35, with row 23 left unlabelled. The monthly flow moves to 36
                ' and the summaries to 38 to 45.
                RadioButton1.Visible = False
                RadioButton2.Visible = False
                Label2.Visible = False
                ComboBox2.Visible = False
                ComboBox4.Visible = False
                ComboBox5.Visible = False
                CheckBox3.Visible = False
                .Row(1).BackColor = Color.Yellow
                .Cell(1, 0).FontBold = True
                .Cell(1, 0).Text = "Entrate"
                .Cell(2, 0).Text = "Distributori c/acconto e saldo"
                .Cell(3, 0).Text = "SardaFactoring"
                .Cell(4, 0).Text = "Locazioni"
                .Cell(5, 0).Text = "Stampa c/terzi"
                .Cell(6, 0).Text = "Abbonamenti e vari"
                .Cell(7, 0).Text = "Incassi Necro / Pubblicità"
                .Cell(8, 0).Text = "Erogazione banche"
                .Cell(9, 0).Text = "Anticipo fatture BDS"
                .Cell(10, 0).Text = "Giroconti Intercompany"
                .Cell(11, 0).Text = ""

                .Row(12).BackColor = Color.Yellow
                .Cell(12, 0).FontBold = True
                .Cell(12, 0).Text = "Uscite"
                .Cell(13, 0).Text = "Salari e stipendi"
                .Cell(14, 0).Text = "Collaboratori + Occasionali"
                .Cell(15, 0).Text = "Contributi fondi giornalisti"
                .Cell(16, 0).Text = "F24"
                .Cell(17, 0).Text = "Rimborso BdS (Anticipo fatture)"
                .Cell(18, 0).Text = "Prestito BdS"
                .Cell(19, 0).Text = "Rimborso BNL (anticipo fatture)"
                .Cell(20, 0).Text = "Commissioni e spese bancarie"
                .Cell(21, 0).Text = "Leasing e locazioni"
                .Cell(22, 0).Text = "Rimborsi verso banche"
                .Cell(24, 0).Text = "Condominio"
                .Cell(25, 0).Text = "Fornitori materie prime"
                .Cell(26, 0).Text = "Fornitori"
                .Cell(27, 0).Text = "Agenti (acconto e saldo)"
                .Cell(28, 0).Text = "Spese e transazioni legali"
                .Cell(29, 0).Text = "Trasporti (dorsali)"
                .Cell(30, 0).Text = "Utenze (ENEL / Telefoniche)"
                .Cell(31, 0).Text = "Note spese e aggiorn.professionale"
                .Cell(32, 0).Text = "F24 imposte e tasse"
                .Cell(34, 0).Text = "Intercompany"
                .Cell(35, 0).Text = "Sarda Factoring"

                .Row(36).BackColor = Color.LightGray
                .Cell(36, 0).Alignment = TextAlignment.MiddleRight
                .Cell(36, 0).Text = "Flusso di cassa mese"
                .Cell(38, 0).FontBold = True
                .Cell(40, 0).FontBold = True
                .Cell(42, 0).FontBold = True

                .Cell(38, 0).Text = "Flusso di Cassa Progressivo"
                .Cell(40, 0).Text = "Finanziamenti intragruppo"
                .Cell(42, 0).Text = "Saldo conti correnti"

                .Row(43).ForeColor = Color.Red
                .Row(43).BackColor = Color.LightCyan
                .Cell(43, 0).Text = "Fidi"
                .Cell(44, 0).Text = "Variazione Fido"

                .Row(45).BackColor = Color.LightCyan
                .Cell(45, 0).Text = "Totale disponibilità"
                ' A height of 1 all but hides row 33 while keeping the fixed row numbers below it
                ' intact.
                .Row(33).Height = 1
                CmdNuovaRiga.Visible = True
            End If

            ' The month headers map January to December onto columns 1 to 12, the same
            ' month-to-column mapping the shading loop relies on. Column 13 holds the totals.
            .Cell(0, 1).Text = "Gennaio"
            .Cell(0, 2).Text = "Febbraio"
            .Cell(0, 3).Text = "Marzo"
            .Cell(0, 4).Text = "Aprile"
            .Cell(0, 5).Text = "Maggio"
            .Cell(0, 6).Text = "Giugno"
            .Cell(0, 7).Text = "Luglio"
            .Cell(0, 8).Text = "Agosto"
            .Cell(0, 9).Text = "Settembre"
            .Cell(0, 10).Text = "Ottobre"
            .Cell(0, 11).Text = "Novembre"
            .Cell(0, 12).Text = "Dicembre"
            .Cell(0, 13).Text = "Totali"

            ' Rows 1 and 12 are the income and expense headers in both layouts, so they are bolded
            ' outside the Sede branch.
            .Row(1).FontBold = True
            .Row(12).FontBold = True
        End With

        With Grd2
            .Cell(0, 1).Text = "Gennaio"
            .Cell(0, 2).Text = "Febbraio"
            .Cell(0, 3).Text = "Marzo"
            .Cell(0, 4).Text = "Aprile"
            .Cell(0, 5).Text = "Maggio"
            .Cell(0, 6).Text = "Giugno"
            .Cell(0, 7).Text = "Luglio"
            .Cell(0, 8).Text = "Agosto"
            .Cell(0, 9).Text = "Settembre"
            .Cell(0, 10).Text = "Ottobre"
            .Cell(0, 11).Text = "Novembre"
            .Cell(0, 12).Text = "Dicembre"
            .Cell(0, 13).Text = "Totali"

            ' In Grd2, rows 1 to 8 hold the extra entries and row 9 is their labelled total row.
            .Row(9).BackColor = Color.LightGray
            .Row(9).FontBold = True
            .Cell(9, 0).Text = "Totale scritture extra "

            ' Columns 1 to 25 get a currency mask with two decimals, covering every value column
            ' filled from the table below.
            For w = 1 To 25
                .Column(w).EditMask = EditMask.Currency
                .Column(w).DecimalLength = 2
            Next
            .Column(0).Alignment = TextAlignment.MiddleLeft

            ' The table name is built from the PFile prefix, e.g. "SZ_PrevisionaliExtra". The
            ' first field is the row number: a record whose first field is 3 fills Grd2 row 3 and
            ' PrevExtra(3, ·). Fields 1 to 24 go to columns 1 to 24, and the description goes to
            ' column 0 and to PrevExtra slot 25.
            RecS.Open("Select * from " & PFile & "PrevisionaliExtra Order By Id", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While Not RecS.EOF
                y = RecS.Fields(0).Value

                For w = 1 To 24
                    Grd2.Cell(y, w).Text = RecS.Fields(w).Value
                    PrevExtra(y, w) = RecS.Fields(w).Value
                Next

                Grd2.Cell(y, 0).Text = RecS.Fields("Descrizione").Value
                PrevExtra(y, 25) = RecS.Fields("Descrizione").Value
                RecS.MoveNext()
            Loop
            RecS.Close()


            ' After loading, the Totali column of rows 1 to 8 is blanked, so no stored value is
            ' left there before CalcolaTotali runs.
            For y = 1 To 8
                Grd2.Cell(y, 13).Text = ""
            Next
            ' Grd1 takes whatever height remains after Grd2 and a 150 px margin, and Grd2 sits 10
            ' px below it. For example, GroupBox1 at 700 with Grd2 at 200 gives Grd1 350 and Grd2
            ' a top of Grd1.Top + 360.
            GroupBox1.Location = New System.Drawing.Point(1, 1)
            GroupBox1.Width = Me.Width - 40
            GroupBox1.Height = Me.Height - 50
            Grd1.Width = GroupBox1.Width - 30
            Grd1.Height = GroupBox1.Height - 150 - Grd2.Height
            Grd2.Top = Grd1.Top + Grd1.Height + 10
            Grd2.Width = Grd1.Width


            ' The command buttons and Label5 line up 50 px above the bottom of GroupBox1, so they
            ' follow the computed form height.
            CmdFine.Top = GroupBox1.Height - 50
            CmdStampa.Top = GroupBox1.Height - 50
            CmdExcel.Top = GroupBox1.Height - 50
            CmdGrafico.Top = GroupBox1.Height - 50
            CmdStampaAppalti.Top = GroupBox1.Height - 50
            Button3.Top = GroupBox1.Height - 50
            Label5.Top = GroupBox1.Height - 50
            ' GroupBox2 starts hidden but is sized to the same area as GroupBox1. Its buttons and
            ' GroupBox4 sit 55 px above its bottom, and ListView1 fills the rest.
            GroupBox2.Visible = False
            GroupBox2.Location = New System.Drawing.Point(6, 6)
            GroupBox2.Width = Me.Width - 40
            GroupBox2.Height = Me.Height - 50
            CmdRinuncia.Location = New System.Drawing.Point(12, GroupBox2.Height - 55)



            Button2.Location = New System.Drawing.Point(Button2.Left, GroupBox2.Height - 55)
            CmdNuovaRiga.Location = New System.Drawing.Point(CmdNuovaRiga.Left, GroupBox2.Height - 55)
            GroupBox4.Location = New System.Drawing.Point(GroupBox4.Left, GroupBox2.Height - 55)
            ListView1.Width = GroupBox2.Width - 30
            ListView1.Height = GroupBox2.Height - 80
            ' CalcolaTotali is called last, after the extra entries, the Totali blanking and the
            ' layout are done.
            CalcolaTotali()
        End With
        Cursor.Current = Cursors.Default

        ' The newest FixDate in the prefixed SaldiBancaMese table is shown in Label4. With no
        ' rows, the label keeps its previous text.
        RecS.Open("Select Top 1 FixDate From " & PFile & "SaldiBancaMese Group by FixDate order By FixDate Desc", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not RecS.EOF Then Label4.Text = Format(RecS.Fields(0).Value, "dd/MM/yyyy HH:mm:ss")
        RecS.Close()

        TextBoxDescrizione.Tag = "1,64,0,S,Descrizione,true"
        TextBoxImporto.Tag = "0,0,2,D,Importo,true"
        AllineaCampi(TextBoxDescrizione)
        AllineaCampi(TextBoxImporto)


        ' EscludiAziende, the companies left out of the group totals, is a ready SQL list.
        RecS.Open("Select * from AA_Parametri where Id = 17", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        EscludiAziende = RecS.Fields("Valore").Value
        RecS.Close()


    End Sub

End Class
