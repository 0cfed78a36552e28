' Stands in for MarginInfo, a helper class missing from the first commit that PrintForm's report pages
' create from a device context, New MarginInfo(hdc.ToInt32()), to read the printer's hard margins.
' Left and Top are the physical offsets of the printable area, in hundredths of an inch, the unit the
' callers work in after setting PageUnit = Inch and PageScale = 0.01.
Public Class MarginInfo

    Private Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer

    Private Const LOGPIXELSX As Integer = 88
    Private Const LOGPIXELSY As Integer = 90
    Private Const PHYSICALOFFSETX As Integer = 112
    Private Const PHYSICALOFFSETY As Integer = 113

    Private _left As Single
    Private _top As Single

    Public Sub New(ByVal deviceHandle As Integer)
        Try
            Dim hdc As New IntPtr(deviceHandle)
            Dim dpiX As Integer = GetDeviceCaps(hdc, LOGPIXELSX)
            Dim dpiY As Integer = GetDeviceCaps(hdc, LOGPIXELSY)
            If dpiX > 0 Then _left = GetDeviceCaps(hdc, PHYSICALOFFSETX) * 100.0F / dpiX
            If dpiY > 0 Then _top = GetDeviceCaps(hdc, PHYSICALOFFSETY) * 100.0F / dpiY
        Catch ex As Exception
            ' No gdi32 GetDeviceCaps (Mono on Linux maps gdi32 to libgdiplus, which lacks it):
            ' the hard margins are unknown and taken as zero.
            _left = 0
            _top = 0
        End Try
    End Sub

    Public ReadOnly Property Left As Single
        Get
            Return _left
        End Get
    End Property

    Public ReadOnly Property Top As Single
        Get
            Return _top
        End Get
    End Property

End Class
