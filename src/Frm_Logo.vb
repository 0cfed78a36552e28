''' <summary>
''' Program name panel: a borderless MDI child that FrmMDI keeps at the bottom-right of its
''' window (FrmMDI_Load sets Height 108 and the position; FrmMDI_Resize moves it). It is shown
''' before the database is connected, so it reads nothing from it.
''' </summary>
Public Class Frm_Logo

End Class
