Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

''' <summary>
''' Funzioni di uso generale: lettura del file ini, password, date, SQL e MD5.
''' </summary>
Public Module Module1

    ''' <summary>
    ''' Legge la chiave key della sezione section del file ini. Sezioni e chiavi non distinguono
    ''' maiuscole e minuscole. Se il file, la sezione o la chiave mancano restituisce "nn trovato".
    ''' </summary>
    Public Function LeggiINI(ByVal file As String, ByVal section As String, ByVal key As String) As String
        Dim Righe() As String
        Dim SezioneCorrente As String = ""
        Dim Riga As String
        Dim Uguale As Integer
        Dim Valore As String

        Try
            Righe = System.IO.File.ReadAllLines(file, Encoding.Default)
        Catch ex As Exception
            Return "nn trovato"
        End Try

        For Each Riga In Righe
            Riga = Trim(Riga)
            If Riga = "" OrElse Riga.StartsWith(";") OrElse Riga.StartsWith("#") Then Continue For

            If Riga.StartsWith("[") Then
                If Riga.IndexOf("]") > 0 Then
                    SezioneCorrente = Trim(Riga.Substring(1, Riga.IndexOf("]") - 1))
                End If
                Continue For
            End If

            If String.Compare(SezioneCorrente, Trim(section), True) <> 0 Then Continue For

            Uguale = Riga.IndexOf("=")
            If Uguale <= 0 Then Continue For
            If String.Compare(Trim(Riga.Substring(0, Uguale)), Trim(key), True) = 0 Then
                Valore = Trim(Riga.Substring(Uguale + 1))
                ' Come GetPrivateProfileString, le virgolette intorno al valore vengono tolte.
                If Valore.Length >= 2 AndAlso Valore.StartsWith("""") AndAlso Valore.EndsWith("""") Then
                    Valore = Valore.Substring(1, Valore.Length - 2)
                End If
                Return Valore
            End If
        Next

        Return "nn trovato"
    End Function

    ''' <summary>
    ''' Decodifica la password del file ini, scritta in Base64 (Module2.EncodeStr64).
    ''' </summary>
    Public Function DECRIPTA(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return DecodeStr64(Trim(s))
    End Function

    ''' <summary>
    ''' La data di oggi come testo gg/mm/aaaa.
    ''' </summary>
    Public Function Oggi() As String
        Return Format(Now.Day, "00") & "/" & Format(Now.Month, "00") & "/" & Format(Now.Year, "0000")
    End Function

    ''' <summary>
    ''' Raddoppia gli apici, per usare il testo dentro un letterale SQL '...'.
    ''' </summary>
    Public Function CtrlSQL(ByVal s As Object) As String
        If s Is Nothing OrElse IsDBNull(s) Then Return ""
        Return Replace(CStr(s), "'", "''")
    End Function

    ''' <summary>
    ''' Chiede una data all'utente. Restituisce gg/mm/aaaa (10 caratteri), oppure "" se l'utente
    ''' annulla.
    ''' </summary>
    Public Function ChiediData(ByVal prompt As String) As String
        Dim Maschera As New Form
        Dim Etichetta As New Label
        Dim Data As New DateTimePicker
        Dim BtnOK As New Button
        Dim BtnAnnulla As New Button
        Dim Risultato As String = ""

        Maschera.Text = "Data"
        Maschera.Name = "FrmChiediData"
        Maschera.FormBorderStyle = FormBorderStyle.FixedDialog
        Maschera.StartPosition = FormStartPosition.CenterScreen
        Maschera.MaximizeBox = False
        Maschera.MinimizeBox = False
        Maschera.ShowInTaskbar = False
        Maschera.ClientSize = New Size(340, 110)

        Etichetta.Name = "Label1"
        Etichetta.Text = prompt
        Etichetta.Location = New Point(12, 9)
        Etichetta.Size = New Size(316, 30)

        Data.Name = "DateTimePicker1"
        Data.Format = DateTimePickerFormat.Custom
        Data.CustomFormat = "dd/MM/yyyy"
        Data.Value = Today
        Data.Location = New Point(12, 42)
        Data.Size = New Size(120, 20)

        BtnOK.Name = "CmdOK"
        BtnOK.Text = "OK"
        BtnOK.DialogResult = DialogResult.OK
        BtnOK.Location = New Point(172, 76)
        BtnOK.Size = New Size(75, 23)

        BtnAnnulla.Name = "CmdAnnulla"
        BtnAnnulla.Text = "Annulla"
        BtnAnnulla.DialogResult = DialogResult.Cancel
        BtnAnnulla.Location = New Point(253, 76)
        BtnAnnulla.Size = New Size(75, 23)

        Maschera.Controls.Add(Etichetta)
        Maschera.Controls.Add(Data)
        Maschera.Controls.Add(BtnOK)
        Maschera.Controls.Add(BtnAnnulla)
        Maschera.AcceptButton = BtnOK
        Maschera.CancelButton = BtnAnnulla

        If Maschera.ShowDialog() = DialogResult.OK Then
            Risultato = Format(Data.Value.Day, "00") & "/" & Format(Data.Value.Month, "00") & "/" & Format(Data.Value.Year, "0000")
        End If
        Maschera.Dispose()
        Return Risultato
    End Function

    ''' <summary>
    ''' MD5 del testo (byte UTF-8) in esadecimale minuscolo, 32 caratteri.
    ''' </summary>
    Public Function GetMd5Hash(ByVal input As String) As String
        Using md5Hash As MD5 = MD5.Create()
            Dim data As Byte() = md5Hash.ComputeHash(Encoding.UTF8.GetBytes(input))
            Dim sBuilder As New StringBuilder()
            For i As Integer = 0 To data.Length - 1
                sBuilder.Append(data(i).ToString("x2"))
            Next
            Return sBuilder.ToString()
        End Using
    End Function

End Module
