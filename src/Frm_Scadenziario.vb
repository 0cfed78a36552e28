' Shows a contract-deadline calendar and lists the contracts whose notice limit (deadline minus
' GG_Preavviso days) falls on the picked day. Each resize bolds the notice dates of open contracts
' with a future deadline. Picking a date, or changing the number box, runs a query for that day
' into ListView1 through riempio_elenco. Both queries use the shared RSElenco recordset on Db, so
' each must close it before the next Open. A double-click opens Frm_Scadenze modally, with the
' row's second column as its search text.
Imports ADODB

Imports WindowsApplication1.ModVariabili
Public Class Frm_Scadenziario
    Private Sub Frm_Scadenziario_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub MonthCalendar1_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateChanged

        Label1.Text = e.Start
        Label2.Text = e.End


        ' Posted, so the calendar finishes its click first: run inside its mouse-down, riempio_elenco's
        ' DoEvents lets Mono handle the mouse-up before the calendar holds its button, and the calendar
        ' then keeps selecting (and searching) on every mouse move.
        BeginInvoke(New MethodInvoker(Sub()
                                          CercaScadenze()
                                          MonthCalendar1.Focus()
                                      End Sub))

    End Sub
    Private Sub CercaScadenze()
        ' Label1 keeps its designer text until a date is picked, so a number-box change before
        ' then exits here instead of failing the date conversion below.
        If Label1.Text = "Label1" Then
            Exit Sub
        End If

        ' The date is read back from the label's text, so it depends on the current culture
        ' converting the string both ways.
        Dim DData As Date = Label1.Text

        Dim sSql As String

        ' In questa Query è NON già rinnovato  se Già In_Trattativa allora è rinnovato

        sSql = "Select sc.Codice as Id, tipocontratto.Descrizione as TipoContratto, aziende.Descrizione as Società, CliFor, RagSocSoggetto as Soggetto, Scadenza, DateAdd(day, -GG_Preavviso, Scadenza) as LimitePreavviso, " &
               "Rinnovato as In_Trattativa " &
               "from SC_Scadenze as sc JOIN SC_TipoContratto as tipocontratto on TipoContratto = codiceTipoContratto JOIN AA_Aziende as aziende on Azienda = aziende.Codice " &
                "where DateAdd(day, -GG_Preavviso, Scadenza) = CONVERT(DATETIME, '" & Format(DData, "yyyy-MM-dd 00:00") & "', 102) and ContrattoChiuso = 0 " &
                    "Order By Scadenza, tipocontratto.Descrizione, Azienda"

        ' Sorting is cleared so the rows keep the query's Order By sequence.
        ListView1.ListViewItemSorter = Nothing
        ListView1.Sorting = SortOrder.None

        RSElenco.Open(sSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, False)

        If Not RSElenco.EOF Then
            ListView1.Items.Item(0).Selected = True
        End If

        ' Closing here lets the next search or resize reopen the shared recordset.
        RSElenco.Close()

    End Sub

    Private Sub NumericUpDown1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        CercaScadenze()
    End Sub


    Private Sub CmdFine_Click(sender As System.Object, e As System.EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub Frm_Scadenziario_Resize(sender As System.Object, e As System.EventArgs) Handles MyBase.Resize


        ' The calendar is hidden while dates are added and shown again at the end, so it is
        ' redrawn once.
        MonthCalendar1.Visible = False

        Dim sSql As String
        sSql = "Select DateAdd(day, -GG_Preavviso, Scadenza) as Data from Sc_Scadenze where Scadenza > '" & Format(Now, "yyyyMMdd") & "' and ContrattoChiuso = 0"


        RSElenco.Open(sSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Dim DataPreavviso As Date
        Do Until RSElenco.EOF
            ' Formatting to a day-only string and converting it back to Date drops the time, so
            ' each bolded date falls at midnight.
            DataPreavviso = Format(RSElenco!Data.Value, "dd/MM/yyyy")
            MonthCalendar1.AddBoldedDate(DataPreavviso)
            RSElenco.MoveNext()
        Loop

        RSElenco.Close()

        MonthCalendar1.Visible = True
        MonthCalendar1.Refresh()
        Application.DoEvents()

    End Sub


    Private Sub ListView1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListView1.SelectedIndexChanged



    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick

        Dim i As Integer
        Try
            ' With nothing selected, SelectedItems(0) throws and the handler just exits.
            i = ListView1.SelectedItems(0).Index
        Catch ex As Exception
            Exit Sub
        End Try


        If ListView1.Items(i).SubItems(1).Text = "" Then Exit Sub

        ' ShowDialog blocks until Frm_Scadenze closes, so the flag is true only while that dialog
        ' is open.
        ScadenzeDaCalendario = True

        Frm_Scadenze.TxtCerca.Text = ListView1.Items(i).SubItems(1).Text
        Frm_Scadenze.ShowDialog()

        ScadenzeDaCalendario = False

    End Sub

End Class
