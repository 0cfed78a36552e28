Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Win32 mouse-wheel message; WndProc turns it into vertical scroll requests for the preview
    ''' control.
    ''' </summary>
    Const WM_MOUSEWHEEL As Int32 = &H20A
    Const WM_VSCROLL As Int32 = &H115
    ''' <summary>
    ''' Win32 scroll-bar request codes, sent as the wParam of WM_VSCROLL.
    ''' </summary>
    Const SB_LINEUP As Int32 = 0
    Const SB_LINEDOWN As Int32 = 1
    Const SB_PAGEUP As Int32 = 2
    Const SB_PAGEDOWN As Int32 = 3
    Private Const SB_ENDSCROLL As Integer = 8
    'canc
#Region "variabili globali"
    Private _Data As StreamReader
    Private _currentPage As Integer = 0
    Private _headerFont As Font
    Private _bodyFont As Font
    ''' <summary>
    ''' These are shared system brushes, not owned by this form, so they must not be disposed here.
    ''' </summary>
    Private _defaultBrush As Brush = Brushes.Black
    Private _defaultBrushRed As Brush = Brushes.Red
    ''' <summary>
    ''' A 0.25-unit pen gives hairline rules on the printed page.
    ''' </summary>
    Private _defaultPen As New Pen(Brushes.Black, 0.25F)
    'fine canc
    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
    'Page Printing: Needed Module Level Declarations for St. Intervento.rpt 
    Private ReadOnly LarghezzaFoglio As Integer
    Dim UltimaPagina As Integer                         'Calculate latest page 
    Dim PaginaCorrente As Integer                       'The Current Page to print
    Private RS As New ADODB.Recordset()
    Private ReadOnly CodForn As String
    Dim NOrdine As Long
    Dim PrimaRigaOrdine As Boolean
    ''' <summary>
    ''' Each of these arrays holds 31 slots, indexed 0 to 30. ReadOnly fixes only the array
    ''' reference; the totals inside can still be written.
    ''' </summary>
    Private ReadOnly TotOrdine(30) As Double
    Private ReadOnly TotFornitore(30) As Double
    Private ReadOnly TotCommessa(30) As Double
    Private TotaleSAL As Double
    Private Approvato As Double
    Private NPagina As Integer
    Private UltimaPaginaDI As Integer                         'Calculate latest page 
    Private Iniz As Boolean = True
    ' Define the font for the header and body of the document
    Private _Font As Font
    ' Define local variables to keep track of the current line to
    ' be printed, the x- and y-coordinate where printing begins
    ' and the width to the right margin
    Private CurrentY As Double
    Private CurrentX As Double
    Private CurrentX_D As Double
    Private ReadOnly currentLine As Integer = 2
    ' Define a variable to measure text
    Private TextMeasurement As SizeF
    Private ReadOnly TmpString As String = ""
    Dim i As Integer = 0
    Private Y1 As Single = 0
    Private Y2 As Single = 0
    Private YTesta As Single = 0
    ''' <summary>
    ''' This array holds 51 entries, indexed 0 to 50.
    ''' </summary>
    Private ReadOnly LCol(50) As Integer
    Private LRiga As Integer
    Private ReadOnly CurrentX_L As Integer
    Private NOrdineInterno As String
    Private pageWidth As Single
    Private leftMargin As Single
    Private TotaliGenerali As Boolean
    Private SupplierTesta As String
    Private CompanyNameTesta As String
    Private BillOfLadingId As Long
    Private OldNDocSAL As String
    Private OldCostCenter As String
    Private OldCostCenterDescr As String
    Private OldOfferta As String
    Private OldOrdine As String
    Private OldCommessa As String = "9999999999"
    Private OldFornitore As String
    Private OldConto As String
    Private BudgetResiduo As Double
    Private FuoriBudget As String
    ''' <summary>
    ''' Created by this form, unlike the shared brushes above.
    ''' </summary>
    Private ReadOnly LightGrayBrush As New SolidBrush(Color.FromArgb(240, 240, 240))
    Dim GiaAutorizzato As Integer
    Private FineEseguito As Boolean
    Private NumeroSAL As String
    Private DataSAL As String
    Private NumeroTest As Integer = -1
    Private UltimoR As Integer
    Private AvvioStampa As Boolean = True
#End Region

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents PicBarCode As System.Windows.Forms.PictureBox
    Friend WithEvents PicQRCode As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox12 As PictureBox
    Friend WithEvents PictureBox13 As PictureBox

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If (m.Msg = WM_MOUSEWHEEL) Then
            ' The high word of wParam is the signed wheel delta: bits 16-31, moved to the top of a
            ' Long and back with an arithmetic shift that keeps the sign, so 0xFF880000 gives -120
            ' in a 64-bit process too. Negative means the wheel was turned toward the user.
            Dim delta As Integer = CInt(m.WParam.ToInt64() << 32 >> 48)

            If (delta < 0) Then
                ' Each wheel event moves one whole preview page, however large the delta is.
                SendMessage(Me.PrintPreviewControl1.Handle, WM_VSCROLL, SB_PAGEDOWN, IntPtr.Zero)
            Else
                SendMessage(Me.PrintPreviewControl1.Handle, WM_VSCROLL, SB_PAGEUP, IntPtr.Zero)
            End If

            ' Closes the scroll sequence after the page move, as a scroll bar does when it is
            ' released.
            SendMessage(Me.PrintPreviewControl1.Handle, WM_VSCROLL, SB_ENDSCROLL, IntPtr.Zero)
            ' Mono's preview leaves WM_VSCROLL unanswered: there its scroll bar is a child control
            ' of its own (vbar), moved here by one screen the same way.
            Dim barra = TryCast(GetType(PrintPreviewControl).GetField("vbar", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(PrintPreviewControl1), ScrollBar)
            If barra IsNot Nothing AndAlso barra.Visible Then barra.Value = Math.Max(barra.Minimum, Math.Min(barra.Maximum - barra.LargeChange + 1, barra.Value - Math.Sign(delta) * barra.LargeChange))
        End If

        ' This runs for every message, including the wheel, so default handling still happens
        ' after the preview has been scrolled.
        MyBase.WndProc(m)
    End Sub

    Friend WithEvents PrintPreviewControl1 As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Combo2 As System.Windows.Forms.ComboBox
    Friend WithEvents Combo1 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' InitializeComponent creates the controls, so nothing may touch them before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
