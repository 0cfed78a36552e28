' Stands in for the Signature library's XDoc type. PrintForm.Forecash.vb has Imports Signature and declares
' Dim ds As XDoc, which it never uses, so an empty class is all the program needs. The namespace is
' Global.Signature because Imports Signature does not find WindowsApplication1.Signature.
Namespace Global.Signature

    Public Class XDoc
    End Class

End Namespace
