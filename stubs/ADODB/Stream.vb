' Stand-in for ADODB.Stream (ADO 2.x) in binary mode: bytes held in memory, loaded from and saved
' to files, read from and written to binary fields.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace ADODB

    <ProgId("ADODB.Stream"), ComVisible(True)>
    Public Class Stream
        Private Data As MemoryStream

        Public Property Type As StreamTypeEnum = StreamTypeEnum.adTypeText

        ''' <summary>
        ''' Source, Mode, Options and the credentials are ignored, and the stream always starts
        ''' empty. ADO would open the stream on the resource named by Source.
        ''' </summary>
        Public Sub Open(Optional Source As Object = Nothing, Optional Mode As Integer = 0, Optional Options As Integer = -1, Optional UserName As String = "", Optional Password As String = "")
            If Data IsNot Nothing Then Throw AdoError(3705, "Operation is not allowed when the object is open.")
            Data = New MemoryStream()
        End Sub

        Private Function Opened() As MemoryStream
            If Data Is Nothing Then Throw AdoError(3704, "Operation is not allowed when the object is closed.")
            Return Data
        End Function

        Public Sub Close()
            Opened()
            Data = Nothing
        End Sub

        Public ReadOnly Property Size As Integer
            Get
                Return CInt(Opened().Length)
            End Get
        End Property

        Public Property Position As Integer
            Get
                Return CInt(Opened().Position)
            End Get
            Set(value As Integer)
                Opened().Position = value
            End Set
        End Property

        ''' <summary>Replaces the contents with the file's bytes; Position goes to 0.</summary>
        Public Sub LoadFromFile(FileName As String)
            Dim bytes = File.ReadAllBytes(FileName)
            Dim d = Opened()
            d.SetLength(0)
            d.Write(bytes, 0, bytes.Length)
            d.Position = 0
        End Sub

        Public Sub SaveToFile(FileName As String, Optional Options As SaveOptionsEnum = SaveOptionsEnum.adSaveCreateNotExist)
            Dim d = Opened()
            If Options <> SaveOptionsEnum.adSaveCreateOverWrite AndAlso File.Exists(FileName) Then Throw AdoError(3004, "Write to file failed: the file exists.")
            Using f As New FileStream(FileName, FileMode.Create, FileAccess.Write, FileShare.None)
                d.WriteTo(f)
            End Using
        End Sub

        ''' <summary>Writes a Byte() (a binary field's value) at Position.</summary>
        Public Sub Write(Buffer As Object)
            If Type <> StreamTypeEnum.adTypeBinary Then Throw AdoError(3001, "Arguments are of the wrong type: the stream is not binary.")
            Dim bytes = CType(Buffer, Byte())
            Opened().Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>The bytes from Position on (NumBytes of them, or all).</summary>
        Public Function Read(Optional NumBytes As Integer = -1) As Byte()
            Dim d = Opened()
            Dim n = CInt(d.Length - d.Position)
            If NumBytes >= 0 AndAlso NumBytes < n Then n = NumBytes
            Dim bytes(n - 1) As Byte
            d.Read(bytes, 0, n)
            Return bytes
        End Function
    End Class

End Namespace
