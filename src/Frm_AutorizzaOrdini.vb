''' <summary>
''' Purchase-order authorisation form. PrintForm (report 5501, PrintForm.Anteprima.vb and PrintForm.ApprovazioneOrdineAcquisto.vb)
''' reads ComboBox1 (its text starts with the two-character company code) and CheckGiaStampati
''' (prints the "RISTAMPA" watermark). Nothing in the program opens it.
''' </summary>
Public Class Frm_AutorizzaOrdini

End Class
