Imports ADODB

''' <summary>
''' Button panel shown by FrmMDI_Load as an MDI child at 5,5 (Height 500). It opens the forms that
''' no menu of FrmMDI opens, each as the rest of the code opens it:
''' Frm_Scadenziario (calendar, MDI child), Frm_Scadenze (modal, then Close, as PrintForm and the
''' calendar expect its default instance), Frm_CreaMovSardinia (MDI child: its Load does the import
''' and ends with Me.Show()), Frm_CancellaImportazione in mode 2 (ModoArchiviazione = 2, modal).
''' A button shows only for users with the right: AA_Utenti.Abilitazioni character 4 "Scadenze",
''' character 6 "Sardinia ECommerce"; administrators (TipoUtente 0 or 3, the users who see the
''' Cashflow menu) also see Scadenze and the restore.
''' </summary>
Public Class Frm_Menu

    Private Sub Frm_Menu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Abilitazioni As String = ""
        Try
            Dim Rs As ADODB.Recordset = ApriConParametri("Select Abilitazioni from AA_Utenti where Codice = ?", NomeUtente)
            If Not Rs.EOF Then Abilitazioni = CStr(ValoreCampo(Rs, "Abilitazioni", ""))
            Rs.Close()
        Catch ex As Exception
            ' Without the rights string only the administrator buttons can show.
        End Try

        Dim Amministratore As Boolean = (TipoUtente = 0 Or TipoUtente = 3)
        CmdScadenziario.Visible = Amministratore Or Mid(Abilitazioni, 4, 1) = "1"
        CmdScadenze.Visible = CmdScadenziario.Visible
        CmdSardinia.Visible = (Mid(Abilitazioni, 6, 1) = "1")
        CmdRiprendi.Visible = Amministratore
        LblNessuna.Visible = Not (CmdScadenziario.Visible Or CmdSardinia.Visible Or CmdRiprendi.Visible)
    End Sub

    Private Sub CmdScadenziario_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdScadenziario.Click
        Frm_Scadenziario.MdiParent = Me.MdiParent
        Frm_Scadenziario.Show()
        Frm_Scadenziario.Activate()
    End Sub

    Private Sub CmdScadenze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdScadenze.Click
        ScadenzeDaCalendario = False
        Frm_Scadenze.ShowDialog()
        Frm_Scadenze.Close()
    End Sub

    Private Sub CmdSardinia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSardinia.Click
        Frm_CreaMovSardinia.MdiParent = Me.MdiParent
        Frm_CreaMovSardinia.Show()
        Frm_CreaMovSardinia.Activate()
    End Sub

    Private Sub CmdRiprendi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRiprendi.Click
        ' Mode 2 restores an archived run into the XX_ tables (Frm_CancellaImportazione).
        ModoArchiviazione = 2
        Frm_CancellaImportazione.ShowDialog()
        Frm_CancellaImportazione.Close()
    End Sub

End Class
