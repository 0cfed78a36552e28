''' <summary>
''' Finestra "attendere" di riempio_elenco: Label1 mostra quante righe sono state caricate.
''' </summary>
Public Class Frm_Attesa

End Class
