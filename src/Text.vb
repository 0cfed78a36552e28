Imports System.Globalization

''' <summary>
''' Gestione dei campi di input. Il Tag di ogni campo vale "tipo,lunghezza,decimali,S|D,campo,obbligatorio":
''' tipo 0 numero con decimali, 1 testo, 2 data gg/mm/aaaa, 3 testo maiuscolo (codici), 4 ora hh:mm,
''' 10 numero con zeri davanti fino a lunghezza; S/D allineamento sinistra/destra; obbligatorio "true".
''' Nella barra di stato il pannello 1 mostra il nome del campo, il pannello 2 INS o SOV.
''' </summary>
Public Module Text

    Private ReadOnly ColoreFuoco As Color = Color.LightYellow
    Private ColorePrecedente As Color = Color.White
    Private Sovrascrittura As Boolean = False

    ''' <summary>Parte indice del Tag, "" se manca.</summary>
    Private Function ParteTag(ByVal ctl As Control, ByVal indice As Integer) As String
        Dim Parti() As String = Split(If(ctl.Tag, "").ToString, ",")
        If indice <= UBound(Parti) Then Return Trim(Parti(indice))
        Return ""
    End Function

    Private Sub ScriviStato(ByVal sb As StatusBar, ByVal campo As String)
        If sb Is Nothing Then Exit Sub
        If sb.Panels.Count > 1 Then sb.Panels(1).Text = campo
        If sb.Panels.Count > 2 Then sb.Panels(2).Text = If(Sovrascrittura, "SOV", "INS")
    End Sub

    ''' <summary>Sposta il fuoco al campo seguente (o precedente) della maschera di ctl.</summary>
    Private Sub Avanza(ByVal ctl As Control, ByVal avanti As Boolean)
        Dim Maschera As Form = ctl.FindForm()
        If Maschera Is Nothing Then Exit Sub
        Maschera.SelectNextControl(ctl, avanti, True, True, True)
    End Sub

    Private Function DataTesto(ByVal d As Date) As String
        Return d.ToString("dd'/'MM'/'yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Campo che prende il fuoco (o cliccato): lo colora, seleziona il testo e scrive il nome del
    ''' campo nella barra di stato.
    ''' </summary>
    Public Sub GotF(ByVal sender As Object, Optional ByVal sb As StatusBar = Nothing)
        Dim ctl As Control = TryCast(sender, Control)
        If ctl Is Nothing Then Exit Sub

        If ctl.BackColor <> ColoreFuoco Then
            ColorePrecedente = ctl.BackColor
            ctl.BackColor = ColoreFuoco
        End If
        If TypeOf ctl Is TextBoxBase Then CType(ctl, TextBoxBase).SelectAll()

        ScriviStato(sb, ParteTag(ctl, 4))
    End Sub

    ''' <summary>
    ''' Filtra i tasti secondo il tipo del campo. Invio passa al campo seguente.
    ''' </summary>
    Public Sub KeyP(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim ctl As Control = TryCast(sender, Control)
        If ctl Is Nothing Then Exit Sub
        Dim txt As TextBoxBase = TryCast(ctl, TextBoxBase)

        If e.KeyChar = ChrW(Keys.Enter) Then
            If txt IsNot Nothing AndAlso txt.Multiline Then Exit Sub
            e.Handled = True
            Avanza(ctl, True)
            Exit Sub
        End If

        ' Tasti di controllo (cancella, copia, incolla...) passano sempre.
        If Char.IsControl(e.KeyChar) Then Exit Sub

        If ParteTag(ctl, 0) <> "" Then
            Dim Separatore As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Select Case CInt(Val(ParteTag(ctl, 0)))
                Case 0 ' numero: il punto diventa il separatore decimale
                    If e.KeyChar = "."c Or e.KeyChar = ","c Then e.KeyChar = Separatore.Chars(0)
                    If Char.IsDigit(e.KeyChar) Or e.KeyChar = "-"c Then
                    ElseIf e.KeyChar = Separatore.Chars(0) And Val(ParteTag(ctl, 2)) > 0 Then
                    Else
                        e.Handled = True
                    End If
                Case 10 ' numero intero
                    If Not Char.IsDigit(e.KeyChar) Then e.Handled = True
                Case 2 ' data
                    If e.KeyChar = "."c Or e.KeyChar = "-"c Then e.KeyChar = "/"c
                    If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = "/"c) Then e.Handled = True
                Case 4 ' ora
                    If e.KeyChar = "."c Then e.KeyChar = ":"c
                    If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = ":"c) Then e.Handled = True
                Case 3 ' codice in maiuscolo
                    e.KeyChar = Char.ToUpper(e.KeyChar)
            End Select
        End If

        ' In sovrascrittura il carattere scritto prende il posto di quello sotto il cursore.
        If Not e.Handled And Sovrascrittura And txt IsNot Nothing Then
            If txt.SelectionLength = 0 And txt.SelectionStart < txt.TextLength Then txt.SelectionLength = 1
        End If
    End Sub

    ''' <summary>
    ''' Frecce su/giù passano al campo precedente/seguente; Ins alterna inserimento e sovrascrittura.
    ''' </summary>
    Public Sub KeyU(ByVal sender As Object, ByVal e As KeyEventArgs, Optional ByVal sb As StatusBar = Nothing)
        Dim ctl As Control = TryCast(sender, Control)
        If ctl Is Nothing Then Exit Sub
        Dim txt As TextBoxBase = TryCast(ctl, TextBoxBase)

        Select Case e.KeyCode
            Case Keys.Insert
                Sovrascrittura = Not Sovrascrittura
                ScriviStato(sb, ParteTag(ctl, 4))
            Case Keys.Down
                If txt IsNot Nothing AndAlso Not txt.Multiline Then Avanza(ctl, True)
            Case Keys.Up
                If txt IsNot Nothing AndAlso Not txt.Multiline Then Avanza(ctl, False)
        End Select
    End Sub

    ''' <summary>
    ''' Campo che perde il fuoco: rimette il colore e sistema il testo secondo il tipo. decimali non
    ''' indicato prende i decimali dal Tag. Un testo non valido resta com'è.
    ''' </summary>
    Public Sub LostF(ByVal sender As Object, ByVal tipo As Integer, Optional ByVal sb As StatusBar = Nothing, Optional ByVal decimali As Integer = -1)
        Dim ctl As Control = TryCast(sender, Control)
        If ctl Is Nothing Then Exit Sub

        If ctl.BackColor = ColoreFuoco Then
            ' Un campo obbligatorio segnalato torna bianco quando viene riempito.
            If ColorePrecedente = coloreCampiObbligatori And Trim(ctl.Text) <> "" Then
                ctl.BackColor = Color.White
            Else
                ctl.BackColor = ColorePrecedente
            End If
        End If
        ScriviStato(sb, "")

        If Not TypeOf ctl Is TextBoxBase Then Exit Sub
        Dim t As String = Trim(ctl.Text)
        If t = "" Then Exit Sub

        Select Case tipo
            Case 0
                If decimali < 0 Then decimali = CInt(Val(ParteTag(ctl, 2)))
                If IsNumeric(t) Then
                    If decimali > 0 Then
                        ctl.Text = Format(CDbl(t), "0." & New String("0"c, decimali))
                    Else
                        ctl.Text = CStr(CDbl(t))
                    End If
                Else
                    Beep()
                End If

            Case 2
                Dim Cifre As String = Replace(t, "/", "")
                If t.IndexOf("/") < 0 And IsNumeric(Cifre) And (Cifre.Length = 6 Or Cifre.Length = 8) Then
                    ' 010324 o 01032024
                    t = Cifre.Substring(0, 2) & "/" & Cifre.Substring(2, 2) & "/" & Cifre.Substring(4)
                End If
                If IsDate(t) Then
                    ctl.Text = DataTesto(CDate(t))
                Else
                    Beep()
                End If

            Case 4
                If IsNumeric(t) And (t.Length = 3 Or t.Length = 4) Then
                    ' 930 o 0930
                    t = t.Substring(0, t.Length - 2) & ":" & t.Substring(t.Length - 2)
                End If
                If IsDate(t) Then
                    ctl.Text = CDate(t).ToString("HH:mm", CultureInfo.InvariantCulture)
                Else
                    Beep()
                End If

            Case 10
                If IsNumeric(t) Then
                    Dim Lunghezza As Integer = CInt(Val(ParteTag(ctl, 1)))
                    If Lunghezza > 0 Then
                        ctl.Text = Format(CLng(Val(t)), New String("0"c, Lunghezza))
                    Else
                        ctl.Text = CStr(CLng(Val(t)))
                    End If
                Else
                    Beep()
                End If

            Case 3
                ctl.Text = UCase(ctl.Text)
        End Select
    End Sub

    ''' <summary>Passa al campo seguente della maschera attiva.</summary>
    Public Sub SendTab()
        Dim Maschera As Form = Form.ActiveForm
        If Maschera Is Nothing Then
            SendKeys.Send("{TAB}")
            Exit Sub
        End If
        If Maschera.IsMdiContainer AndAlso Maschera.ActiveMdiChild IsNot Nothing Then Maschera = Maschera.ActiveMdiChild
        Maschera.SelectNextControl(Maschera.ActiveControl, True, True, True, True)
    End Sub

    ''' <summary>
    ''' Applica il Tag al campo: lunghezza massima e allineamento (D = destra).
    ''' </summary>
    Public Sub AllineaCampi(ByVal txt As Control)
        Dim tb As TextBox = TryCast(txt, TextBox)
        If tb Is Nothing Then Exit Sub
        Dim Lunghezza As Integer = CInt(Val(ParteTag(tb, 1)))
        If Lunghezza > 0 Then tb.MaxLength = Lunghezza
        If UCase(ParteTag(tb, 3)) = "D" Then
            tb.TextAlign = HorizontalAlignment.Right
        Else
            tb.TextAlign = HorizontalAlignment.Left
        End If
    End Sub

    ''' <summary>
    ''' False se il campo è obbligatorio (sesta parte del Tag "true") ed è vuoto; in quel caso il
    ''' campo prende il colore coloreCampiObbligatori.
    ''' </summary>
    Public Function controlloCampiObbligatori(ByVal txt As Control) As Boolean
        If LCase(ParteTag(txt, 5)) = "true" And Trim(txt.Text) = "" Then
            txt.BackColor = coloreCampiObbligatori
            Return False
        End If
        Return True
    End Function

End Module
