Imports System.IO

''' <summary>
''' Variabili globali del programma: file ini, connessione, utente, liste e opzioni.
''' Le variabili lette dal file ini vengono valorizzate da FrmMDI_Load (FrmMDI.Avvio.vb).
''' </summary>
Public Module ModVariabili

    '--- File ini ---------------------------------------------------------------------------------
    ' USgo.ini sta accanto al programma. BaseDirectory è la cartella di USgo.exe quando gira il
    ' programma, e la cartella bin quando USgo.exe è caricato da un test.
    Public fileini As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "USgo.ini")

    '--- Connessione al database (chiavi [DATABASE] del file ini) ---------------------------------
    Public TipoDataBase As String = ""          ' mssql, mysql o access
    Public cerca_NRecords As Integer = 1000      ' massimo di righe delle ricerche
    Public DataBaseXXX As String = ""
    Public ServerXXX As String = ""
    Public UserXXX As String = ""
    Public PasswordXXX As String = ""            ' criptata: passa sempre da DECRIPTA
    Public DriverXXX As String = "{SQL Server Native Client 11.0}"
    Public ServerBCO As String = ""
    Public DataBaseBCO As String = ""
    Public conDataTable As String = ""           ' stringa SqlClient per CreaDataTable

    Public Db As New ADODB.Connection
    Public NDataBase As String = ""              ' database Mago dell'azienda corrente

    '--- Parametri e opzioni ([PARAMETRI] e [OPZIONI] del file ini) -------------------------------
    Public AnnoDefault As Integer = 0
    Public SalvaExcel As Integer = 0
    Public StampanteEtichette As String = ""
    Public StampanteDW As String = "Docuware Printer"
    Public coloreCampiObbligatori As Color = Color.FromArgb(255, 255, 192, 192)
    Public colore As Color = coloreCampiObbligatori

    Public Sede As String = ""
    Public Versione As String = "Rel. " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()

    '--- Utente collegato ---------------------------------------------------------------------------
    Public NomeUtente As String = ""
    Public TipoUtente As Integer = 0             ' 0 e 3 completi, 2 ridotto
    Public UserPGM As String = ""
    Public PasswordPGM As String = ""
    Public Abil_InputExtraCF As Boolean = False
    Public Abil_GH_Budget As Boolean = False
    Public ScadenzeArea As String = ""           ' "" = tutti gli uffici
    Public ScadenzeReadOnly As Boolean = False

    '--- Elenchi (Frmelenco e riempio_elenco) -------------------------------------------------------
    Public RSElenco As New ADODB.Recordset
    Public QryElenco As String = ""
    Public VoceElenco(255) As String             ' campi della riga scelta in Frmelenco
    Public tipoColonnaListView(255) As Integer   ' tipo ADO di ogni colonna (colonna 1 = campo 0)

    '--- Finestre già aperte -------------------------------------------------------------------------
    Public frm_CashFlow_attivo As Boolean = False
    Public frm_CheckScritture_attivo As Boolean = False
    Public frm_Acconti_attivo As Boolean = False
    Public frm_RegFineMese_attivo As Boolean = False
    Public frm_AssociaConti_attivo As Boolean = False
    Public frm_Users_attivo As Boolean = False

    '--- Cash flow --------------------------------------------------------------------------------
    Public PFile As String = "XX_"               ' XX_ estrazione, ZZ_ archivio, SZ_ pubblicato
    Public UltimoMeseAct As Integer = 0
    Public MeseCorrente As Integer = 0
    Public ColonneCF As Integer = 13             ' 13 (12 mesi) o 27 (24 mesi)
    Public Saldo_Banche_1_1 As String = ""
    Public Grd2_Riga As Integer = 0
    Public Grd2_Colonna As Integer = 0
    Public TipoTrasferimentoFattureAcq As Integer = 0
    Public TipoCorrMAGO As Integer = 0           ' modalità della maschera Mago
    Public ModoArchiviazione As Integer = 0      ' 1 = cancella, 2 = riprendi (Frm_CancellaImportazione)

    '--- Stampe -------------------------------------------------------------------------------------
    Public TipoStampa As Integer = 0
    Public UltimoPDF As String = ""
    Public CartaAzienda As String = ""

    '--- Scadenze ----------------------------------------------------------------------------------
    Public Filtri() As String = {"", "", "", ""}
    Public ScadenzeDaCalendario As Boolean = False
    Public NoteTesoreriaTesto As String = ""
    Public NoteTesoreriaTipologia As String = ""
    Public NoteTesoreriaRamo As String = ""

    '--- Errori -------------------------------------------------------------------------------------
    Public ErroreRegistrazione As Integer = 0    ' Err.Number dell'ultima registrazione fallita

End Module
