Imports ADODB
Imports System.Globalization

''' <summary>
''' "Riepilogo movimenti settimanali di entrate/uscite" (Import/Export menu, FrmMDI.Elenchi.vb
''' ToolStripMenuItem1_Click, modal). The receipts and payments of the current extraction summed
''' by week (Monday to Sunday): the journal movements of XX_Actual by registration date, or the
''' open items of XX_Partite (not blocked) by due date. A positive amount is a receipt, a
''' negative one a payment, as FrmImporta writes them. The last row holds the totals.
''' </summary>
Public Class FrmImporta_Weekly

    Private Pronto As Boolean = False

    Private Sub FrmImporta_Weekly_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Rs As New ADODB.Recordset
        Rs.Open("Select Max(FixDate) as FixDate from (Select FixDate from XX_Actual Union All Select FixDate from XX_Partite) as T", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If IsDBNull(Rs.Fields("FixDate").Value) Then
            LblEstrazione.Text = "Nessuna estrazione presente: lanciare un'importazione dei dati da contabilità."
        Else
            LblEstrazione.Text = "Estrazione del " & Format(CDate(Rs.Fields("FixDate").Value), "dd/MM/yyyy HH:mm")
        End If
        Rs.Close()
        Carica()
        Pronto = True
    End Sub

    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged
        ' Each click changes two buttons: reload once, for the one that becomes checked.
        If CType(sender, RadioButton).Checked And Pronto Then Carica()
    End Sub

    ''' <summary>Fills ListView1 with one row per week plus the totals row.</summary>
    Private Sub Carica()
        Dim Rs As New ADODB.Recordset
        Dim Sql As String
        Dim Settimane As New SortedDictionary(Of Date, Double())
        Dim Giorno As Date
        Dim Lunedi As Date
        Dim TotEntrate As Double = 0
        Dim TotUscite As Double = 0
        Dim Voce As ListViewItem

        ' Receipts and payments are summed per day in SQL and per week here, which keeps the SQL
        ' free of week functions (they differ between database engines).
        If RadioButton1.Checked Then
            Sql = "Select DataReg as Data, Sum(CASE WHEN Importo > 0 THEN Importo ELSE 0 END) as Entrate, Sum(CASE WHEN Importo < 0 THEN -Importo ELSE 0 END) as Uscite " &
                  "from XX_Actual where DataReg Is Not Null Group By DataReg"
        Else
            Sql = "Select Scadenza as Data, Sum(CASE WHEN Importo > 0 THEN Importo ELSE 0 END) as Entrate, Sum(CASE WHEN Importo < 0 THEN -Importo ELSE 0 END) as Uscite " &
                  "from XX_Partite where Bloccata = 0 and Scadenza Is Not Null Group By Scadenza"
        End If

        Cursor.Current = Cursors.WaitCursor
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        Try
            Rs.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While Not Rs.EOF
                Giorno = CDate(Rs.Fields("Data").Value).Date
                Lunedi = Giorno.AddDays(-((CInt(Giorno.DayOfWeek) + 6) Mod 7))
                If Not Settimane.ContainsKey(Lunedi) Then Settimane.Add(Lunedi, New Double() {0, 0})
                Settimane(Lunedi)(0) += Importo(Rs.Fields("Entrate").Value)
                Settimane(Lunedi)(1) += Importo(Rs.Fields("Uscite").Value)
                Rs.MoveNext()
            Loop
            Rs.Close()

            For Each Settimana As KeyValuePair(Of Date, Double()) In Settimane
                ' ISO week: the week belongs to the year of its Thursday.
                Dim Giovedi As Date = Settimana.Key.AddDays(3)
                Dim NumSett As Integer = CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(Giovedi, CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
                Voce = ListView1.Items.Add(Format(NumSett, "00") & "/" & Giovedi.Year)
                Voce.SubItems.Add(Format(Settimana.Key, "dd/MM/yyyy"))
                Voce.SubItems.Add(Format(Settimana.Key.AddDays(6), "dd/MM/yyyy"))
                AggiungiImporti(Voce, Settimana.Value(0), Settimana.Value(1), False)
                TotEntrate += Settimana.Value(0)
                TotUscite += Settimana.Value(1)
            Next

            Voce = ListView1.Items.Add("Totale")
            Voce.SubItems.Add("")
            Voce.SubItems.Add("")
            AggiungiImporti(Voce, TotEntrate, TotUscite, True)
        Catch ex As Exception
            MsgBox("Impossibile leggere i movimenti: " & ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
        ListView1.EndUpdate()
        Cursor.Current = Cursors.Default

        LblTotale.Text = Settimane.Count & " settimane - entrate " & Format(TotEntrate, "#,##0.00") & ", uscite " & Format(TotUscite, "#,##0.00") & ", saldo " & Format(TotEntrate - TotUscite, "#,##0.00")
    End Sub

    ''' <summary>Adds the Entrate, Uscite and Saldo columns; the totals row is bold on grey.</summary>
    Private Sub AggiungiImporti(ByVal Voce As ListViewItem, ByVal Entrate As Double, ByVal Uscite As Double, ByVal Totale As Boolean)
        Voce.UseItemStyleForSubItems = False
        Voce.SubItems.Add(Format(Entrate, "#,##0.00"))
        Voce.SubItems.Add(Format(Uscite, "#,##0.00"))
        Dim Saldo As ListViewItem.ListViewSubItem = Voce.SubItems.Add(Format(Entrate - Uscite, "#,##0.00"))
        If Entrate - Uscite < 0 Then Saldo.ForeColor = Color.Red
        If Totale Then
            For Each Colonna As ListViewItem.ListViewSubItem In Voce.SubItems
                Colonna.Font = New Font(ListView1.Font, FontStyle.Bold)
                Colonna.BackColor = Color.LightGray
            Next
        End If
    End Sub

    Private Shared Function Importo(ByVal Valore As Object) As Double
        If Valore Is Nothing OrElse IsDBNull(Valore) Then Return 0
        Return CDbl(Valore)
    End Function

    Private Sub CmdChiudi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdChiudi.Click
        Me.Close()
    End Sub

End Class
