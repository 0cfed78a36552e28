''' <summary>
''' Holds two separate text transforms and a key scorer. Base64 encoding turns each 3 characters
''' into 4 alphabet characters through EncodeQuantumB and the table from MakeEncTab, and decoding
''' reverses this with the table from MakeDecTab. The cipher sends each character's high nibble
''' through stages 1–16 and its low nibble through stages 17–32, using per-stage tables and offsets
''' that a key setup routine fills, then steps the offsets. All cipher state lives in shared module
''' fields, so decoding matches encoding only from the same key setup and character order.
''' KeyQuality scores a key from 0 to 100.
''' </summary>
Module Module2
''' <summary>
''' Per-table position at which a stage's offset carries into the next stage when the boxes turn;
''' indexed by the table number a stage uses.
''' </summary>
Private BoxTurnOver
''' <summary>
''' Maps a character code to its 6-bit Base64 value, 64 for '=' and -1 for characters decoding
''' skips, such as line breaks.
''' </summary>
Private aDecTab(255) As Integer
''' <summary>
''' Maps each 6-bit value 0–63 to the code of its Base64 character.
''' </summary>
Private aEncTab(63) As Byte
''' <summary>
''' Sixteen substitution tables of 16 entries each, filled by PROBAinitKey; each stage picks one by
''' number.
''' </summary>
Private sBoxInit(15)
''' <summary>
''' Current offset 0–15 of each stage 1–32, added to the stage input before lookup and advanced
''' after every character.
''' </summary>
Private sBoxPos(32) As Byte
''' <summary>
''' Table number 0–15 chosen by the key for each stage 1–32.
''' </summary>
Private sBox(32) As Byte
''' <summary>
''' Output nibble of each stage for the latest character; encoding and decoding fill it with the
''' same values, so the conditional rotations match.
''' </summary>
Private sBoxOut(32) As Byte
''' <summary>
''' Inverse of sBoxInit: sBoxInvInit(t, sBoxInit(t)(j)) = j, used to run a stage backwards.
''' </summary>
Private sBoxInvInit(32, 15) As Byte

'BASE64
'************************************************************************
'           BUILD: EncodeStr64, DecodeStr64
'     DESCRIPTION: Get encoded/decoded String
'      PARAMETERS: encString,MaxPerLine = String
'         RETURNS: EncodeStr64 = encoded String
'                    DecodeStr64 = decoded String
'************************************************************************
Public Function EncodeStr64(ByVal encString As String, ByVal MaxPerLine As Integer) As String
   Dim a2() As Byte, a4(3) As Byte
   Dim a5 As String, intCounter As Integer
   Dim CounterL As Long, a7 As Long, LngMax As Long
   Dim LineCount As Integer, LngLen As Long
   Dim b3 As Long, b4 As String
   b4 = "": a5 = ""
   
   LngLen = Len(encString)
   ' Number of complete 3-character groups; a remainder of 1 or 2 characters is padded further
   ' down.
   b3 = LngLen \ 3
   CounterL = 0
   ' The line length counts output characters; values under 10 are raised to 10.
   If MaxPerLine < 10 Then MaxPerLine = 10
   LngMax = b3 + 1
   ' Fills aEncTab, which EncodeQuantumB reads, so it must run before the first group.
   MakeEncTab()
   If b3 > 0 Then
      ' Four output bytes per group; the array grows by two each time a line break is added.
      ReDim a2(b3 * 4 - 1)
      For a7 = 0 To b3 - 1
         For intCounter = 0 To 2
            a4(intCounter) = Asc(Mid$(encString, a7 * 3 + intCounter + 1, 1))
         Next intCounter
         ' Replaces the three bytes in a4 with four Base64 character codes.
         EncodeQuantumB(a4)
         a2(CounterL) = a4(0)
         a2(CounterL + 1) = a4(1)
         a2(CounterL + 2) = a4(2)
         a2(CounterL + 3) = a4(3)
         LineCount = LineCount + 4
         ' LineCount rises in steps of 4, so a break follows the first multiple of 4 at or past
         ' MaxPerLine: with 10, lines hold 12 characters; with 76, they hold 76.
         If LineCount >= MaxPerLine Then
            ReDim Preserve a2(UBound(a2) + 2)
            LineCount = 0
            a2(CounterL + 4) = 13
            a2(CounterL + 5) = 10
            CounterL = CounterL + 6
         Else
            CounterL = CounterL + 4
         End If
      Next a7
      b4 = System.Text.Encoding.Default.GetString(a2)
   End If
   
   ' A remainder of 1 character keeps 2 encoded characters plus "==", and 2 keep 3 plus "="; e.g.
   ' "Ma" becomes a4 = 'M', 'a', 0, whose first three codes give "TWE", so the tail is "TWE=". The
   ' tail is never followed by a line break.
   Select Case LngLen Mod 3
      Case 0
         a5 = ""
      Case 1
         a4(0) = Asc(Mid$(encString, LngLen, 1))
         ' Zero bytes fill the missing input so only bits of real characters reach the kept output
         ' characters.
         a4(1) = 0
         a4(2) = 0
         EncodeQuantumB(a4)
         a5 = System.Text.Encoding.Default.GetString(a4)
         a5 = Left$(a5, 2) & "=="
      Case 2
         a4(0) = Asc(Mid$(encString, LngLen - 1, 1))
         a4(1) = Asc(Mid$(encString, LngLen, 1))
         a4(2) = 0
         EncodeQuantumB(a4)
         a5 = System.Text.Encoding.Default.GetString(a4)
         a5 = Left$(a5, 3) & "="
   End Select
   b4 = b4 & a5
   
   EncodeStr64 = b4
End Function

'************************************************************************
'           BUILD: EncodeStr64, DecodeStr64
'     DESCRIPTION: Get encoded/decoded String
'      PARAMETERS: decString = String
'         RETURNS: EncodeStr64 = encoded String
'                  DecodeStr64 = decoded String
Public Function DecodeStr64(ByVal decString As String) As String
   Dim LngInC As Long, CounterS As Long, LngLen As Long
   Dim by1(3) As Byte
   Dim buffer() As Byte, intCounter As Integer, c4 As String
   Dim ByteCount As Integer
   
   c4 = ""
   LngLen = Len(decString)
   ' Inputs shorter than one 4-character group return an empty string.
   If LngLen < 4 Then Return c4
   ' Room for 3 bytes per 4 input characters; line breaks and padding count toward the length, so
   ' the result is trimmed to CounterS further down.
   ReDim buffer(((LngLen \ 4) * 3) - 1)
   CounterS = 0: ByteCount = 0
   MakeDecTab()
   For LngInC = 1 To Len(decString)
      ' Each code indexes aDecTab; characters mapped to -1 are skipped without breaking the
      ' current group of four.
      intCounter = CByte(Asc(Mid$(decString, LngInC, 1)))
      intCounter = aDecTab(intCounter)
      If intCounter >= 0 Then
         by1(ByteCount) = intCounter
         ByteCount = ByteCount + 1
         ' Four 6-bit values make three bytes: "TWE=" gives 19, 22, 4, 64, so the first byte is
         ' 19*4 Or 1 = 77 ('M') and the second is (22 And 15)*16 Or 1 = 97 ('a').
         If ByteCount = 4 Then
            buffer(CounterS) = SHL2(by1(0)) Or (SHR4(by1(1)) And &H3&)
            CounterS = CounterS + 1
            buffer(CounterS) = SHL4(by1(1) And &HF&) Or (SHR2(by1(2)) And &HF&)
            CounterS = CounterS + 1
            buffer(CounterS) = SHL6(by1(2) And &H3&) Or by1(3)
            CounterS = CounterS + 1
            ' A '=' (64) in the fourth place drops the third byte, and one in the third place
            ' drops the second too, so "==" leaves a single byte.
            If by1(3) = 64 Then CounterS = CounterS - 1 : buffer(CounterS) = 0
            If by1(2) = 64 Then CounterS = CounterS - 1 : buffer(CounterS) = 0
            ByteCount = 0
         End If
      End If
      
   Next LngInC
   
   c4 = System.Text.Encoding.Default.GetString(buffer)
   ' Only the first CounterS characters are decoded output.
   c4 = Left$(c4, CounterS)
   DecodeStr64 = c4
End Function
''' <summary>
''' Splits 3 bytes into four 6-bit values (top 6 bits of b(0); low 2 of b(0) with top 4 of b(1); low
''' 4 of b(1) with top 2 of b(2); low 6 of b(2)) and writes their Base64 codes into b(0)–b(3); the
''' caller sees the change because an array is a reference type, and b needs four elements.
''' </summary>
Private Sub EncodeQuantumB(ByVal b() As Byte)
   Dim b1 As Byte, b2 As Byte, b3 As Byte, b4 As Byte
   b1 = SHR2(b(0)) And &H3F
   b2 = SHL4(b(0) And &H3) Or (SHR4(b(1)) And &HF)
   b3 = SHL2(b(1) And &HF) Or (SHR6(b(2)) And &H3)
   b4 = b(2) And &H3F
   b(0) = aEncTab(b1)
   b(1) = aEncTab(b2)
   b(2) = aEncTab(b3)
   b(3) = aEncTab(b4)
End Sub
''' <summary>
''' Rebuilds aDecTab on each call: every code starts at -1, then A–Z map to 0–25, a–z to 26–51, 0–9
''' to 52–61, '+' and '/' to 62 and 63, and '=' to 64.
''' </summary>
Private Function MakeDecTab() As Object
   Dim intCounter As Integer, C3 As Integer
   MakeDecTab = "": For intCounter = 0 To 255: aDecTab(intCounter) = -1: Next intCounter
   C3 = 0
   For intCounter = 0 To 25: aDecTab(intCounter + &H41) = intCounter + C3: Next
   For intCounter = 0 To 25: aDecTab(intCounter + &H61) = intCounter + C3 + 26: Next
   For intCounter = 0 To 9: aDecTab(intCounter + &H30) = intCounter + C3 + 52: Next
   aDecTab(&H2B) = C3 + 62: aDecTab(&H2F) = C3 + 63: aDecTab(&H3D) = C3 + 64
End Function
''' <summary>
''' Rebuilds aEncTab: 0–25 start at &amp;H41, 26–51 add &amp;H47 (26 becomes 97), 52–61 subtract 4
''' (52 becomes 48), and 62, 63 become '+' and '/'.
''' </summary>
Private Function MakeEncTab() As Object
   Dim intCounter As Integer
   MakeEncTab = "": For intCounter = 0 To 25: aEncTab(intCounter) = intCounter + &H41: Next intCounter
   For intCounter = 26 To 51: aEncTab(intCounter) = intCounter + &H47: Next
   For intCounter = 52 To 61: aEncTab(intCounter) = intCounter - 4: Next
   aEncTab(62) = &H2B: aEncTab(63) = &H2F
End Function

''' <summary>
''' Left shifts multiply and mask to 8 bits, so bits pushed past the byte are dropped, e.g.
''' SHL2(&amp;HC1) = &amp;H304 And &amp;HFF = 4.
''' </summary>
Private Function SHL2(ByVal bytValue As Byte) As Byte
   SHL2 = (bytValue * &H4&) And &HFF&
End Function
Private Function SHL4(ByVal bytValue As Byte) As Byte
   SHL4 = (bytValue * &H10&) And &HFF&
End Function
Private Function SHL6(ByVal bytValue As Byte) As Byte
   SHL6 = (bytValue * &H40&) And &HFF&
End Function
''' <summary>
''' Right shifts use integer division and discard the low bits, e.g. SHR4(&amp;H4D) = 4.
''' </summary>
Private Function SHR2(ByVal bytValue As Byte) As Byte
   SHR2 = bytValue \ &H4&
End Function
Private Function SHR4(ByVal bytValue As Byte) As Byte
   SHR4 = bytValue \ &H10&
End Function
Private Function SHR6(ByVal bytValue As Byte) As Byte
   SHR6 = bytValue \ &H40&
End Function

''' <summary>
''' Gives 4 points per character, zero for keys under 5 characters or made of one repeated block,
''' then multiplies by 1.5 for mixed case, for digits alongside letters and for other symbols,
''' capped at 100; e.g. "Abcdef" scores 24, then 36 for mixed case.
''' </summary>
Public Function KeyQuality(ByVal aKey As String) As Integer
    Dim Q As Integer
    Dim B As Boolean
    Dim C As Boolean
    Dim Same As Boolean

    Q = Len(aKey) * 4

    'Key ist zu kurz, also sicher nicht gut
    If Len(aKey) < 5 Then Return 0

    'pruefen, ob der Key nur aus Wiederholungen besteht
    For a As Integer = 1 To Int(Len(aKey) / 2)
      ' For block length a, Same turns True at the first later chunk differing from the first a
      ' characters; if all chunks match, as in "abcabc" with a = 3, the key is one block repeated
      ' and scores 0.
      Same = False
      For J As Integer = a + 1 To Len(aKey) Step a
          If Mid(aKey, 1, a) <> Mid(aKey, J, a) Then
              Same = True
              Exit For
          End If
      Next

      If Same = False Then
          Exit For
      End If
    Next

    If Same = False Then Return 0

    'GRoss- und Kleinbuchstaben?
    For a As Integer = 1 To Len(aKey)
      ' Uppercase is codes 65–90 and lowercase 97–122; other letters count as neither.
      If Asc(Mid(aKey, a, 1)) > 64 And Asc(Mid(aKey, a, 1)) < 91 Then B = True
      If Asc(Mid(aKey, a, 1)) > 96 And Asc(Mid(aKey, a, 1)) < 123 Then C = True
    Next

    'V1.0.2
    If B And C Then Q = Q * 1.5

    'Zahlen?
    For a As Integer = 1 To Len(aKey)
      ' Codes 48–57; the bonus needs a letter already found, and Exit For applies it at most once.
      If Asc(Mid(aKey, a, 1)) > 47 And Asc(Mid(aKey, a, 1)) < 58 Then
          'V1.0.1
          If B Or C Then Q = Q * 1.5
          Exit For
      End If
    Next

    'Nicht-Buchstaben-oder-Ziffern?
    For a As Integer = 1 To Len(aKey)
      ' And binds tighter than Or, so this matches codes below 48, above 122, or 58–64; codes
      ' 91–96 earn no bonus here.
      If Asc(Mid(aKey, a, 1)) < 48 Or Asc(Mid(aKey, a, 1)) > 122 Or Asc(Mid(aKey, a, 1)) > 57 And Asc(Mid(aKey, a, 1)) < 65 Then
          'V1.0.1
          Q = Q * 1.5
          Exit For
      End If
    Next

    'Q checken
    If Q > 100 Then Q = 100

    Return Int(Q)
End Function

'V1.1.0
Public Function PROBAencodeString(ByVal aText As String, ByVal aKey As String, ByVal expandKey As Boolean) As String
    Dim L As Double

    Dim C As String

    ' Key setup resets every stage's table and offset, so each call starts the cipher afresh and
    ' equal text, key and flag give equal output.
    If Not expandKey Then
        PROBAsetKey(aKey)
    Else
        PROBAsetExpandedKey(aKey)
    End If

    For L = 1 To Len(aText)
      ' The offsets move after each character, so a character's output depends on its position and
      ' on every earlier character.
      C = C & Chr(PROBAencodeByte(Asc(Mid(aText, L, 1))))
    Next

    Return (C)
End Function

Public Function PROBAdecodeString(ByVal aText As String, ByVal aKey As String, ByVal expandKey As Boolean) As String
    Dim L As Double

    Dim C As String

    ' Decoding needs the same key and expandKey flag as encoding and must start at the first
    ' character, since the offsets are rebuilt from the key here.
    If Not expandKey Then
        PROBAsetKey(aKey)
    Else
        PROBAsetExpandedKey(aKey)
    End If

    For L = 1 To Len(aText)
      C = C & Chr(PROBAdecodeByte(Asc(Mid(aText, L, 1))))
    Next

    Return (C)
End Function

''' <summary>
''' Fills the sixteen tables, their inverses and BoxTurnOver; both key setup routines call it last,
''' and it leaves sBox and sBoxPos unchanged.
''' </summary>
Private Sub PROBAinitKey()
    Dim I, J As Byte

    'mal ehrlich, ich uebersetz den Quellcode nicht, es steht ja schon alles
    'in der Eingangsdokumentation!

    sBoxInit(0) = New Integer() {&HC, &H8, &H9, &H1, &H2, &H4, &HA, &HD, &HB, &H3, &H0, &HF, &H7, &H6, &HE, &H5}
    sBoxInit(1) = New Integer() {&H4, &H0, &HA, &HB, &H3, &HE, &H9, &H8, &HD, &H1, &H2, &H7, &H5, &H6, &HC, &HF}
    sBoxInit(2) = New Integer() {&H0, &HC, &HF, &H2, &H4, &H3, &H9, &HD, &H1, &HA, &H8, &HB, &HE, &H5, &H7, &H6}
    sBoxInit(3) = New Integer() {&H7, &H6, &H8, &H5, &H0, &H9, &H3, &H2, &H1, &HA, &HF, &HB, &HE, &H4, &HD, &HC}
    sBoxInit(4) = New Integer() {&HB, &HD, &H4, &H3, &H9, &HA, &H5, &H1, &H8, &HC, &H6, &HE, &H7, &HF, &H2, &H0}
    sBoxInit(5) = New Integer() {&HE, &H3, &H4, &H1, &H0, &HA, &H5, &HB, &H2, &HF, &H6, &H8, &HC, &HD, &H9, &H7}
    sBoxInit(6) = New Integer() {&H1, &H5, &HB, &HC, &H6, &H4, &HF, &H0, &H7, &H3, &HE, &H9, &HD, &H8, &HA, &H2}
    sBoxInit(7) = New Integer() {&H5, &H3, &HB, &HD, &H2, &H1, &HC, &HA, &H0, &H4, &H7, &H6, &HE, &H8, &HF, &H9}
    sBoxInit(8) = New Integer() {&HB, &H3, &HA, &H5, &H1, &HE, &HC, &HD, &HF, &H2, &H7, &H8, &H6, &H0, &H9, &H4}
    sBoxInit(9) = New Integer() {&H1, &H2, &H6, &H0, &HF, &H5, &HD, &H3, &HE, &H4, &HA, &HC, &H9, &HB, &H8, &H7}
    sBoxInit(10) = New Integer() {&HC, &HB, &HD, &H3, &H2, &HE, &H9, &H4, &H1, &HA, &H8, &H7, &H0, &H6, &H5, &HF}
    sBoxInit(11) = New Integer() {&H3, &HA, &H4, &H5, &H0, &H9, &H6, &H8, &H7, &HB, &HC, &HD, &H2, &HF, &HE, &H1}
    sBoxInit(12) = New Integer() {&H7, &H0, &H9, &H8, &H3, &HA, &HD, &H1, &HB, &H4, &H2, &HC, &H6, &HE, &H5, &HF}
    sBoxInit(13) = New Integer() {&H5, &HB, &H4, &H3, &H2, &H0, &HC, &H1, &HF, &HE, &H6, &HA, &H9, &HD, &H7, &H8}
    sBoxInit(14) = New Integer() {&H3, &H2, &H1, &HA, &HB, &H9, &HF, &H4, &H5, &HE, &HD, &H0, &H6, &H7, &HC, &H8}
    sBoxInit(15) = New Integer() {&H2, &H6, &HD, &H0, &HF, &HE, &HC, &H9, &H8, &HB, &H3, &HA, &H5, &H7, &H4, &H1}

    For I = 0 To 15
      For J = 0 To 15
          sBoxInvInit(I, sBoxInit(I)(J)) = J
      Next
    Next

    ' Indexed by a stage's table number; when a stage's offset equals this value after turning,
    ' the next stage turns as well.
    BoxTurnOver = New Integer() { _
            &H0, _
            &H2, _
            &HE, _
            &H6, _
            &HF, _
            &H3, _
            &H7, _
            &HB, _
            &H5, _
            &H9, _
            &H3, _
            &HE, _
            &HD, _
            &H4, _
            &H6, _
            &H8, _
            &H1}

End Sub

''' <summary>
''' Uses the key's UTF-16 bytes, cut or zero-padded to 51: bytes 0–15 give table numbers (low nibble
''' for stages 1–16, high for 17–32) and bytes 16–31 give starting offsets the same way; each
''' character yields two bytes, so only the first 16 characters count.
''' </summary>
Private Sub PROBAsetKey(ByVal aKey As String)
    Dim I As Byte
    Dim T(32) As Byte
    Dim B(50) As Byte

    B = System.Text.Encoding.Unicode.GetBytes(aKey)
    ReDim Preserve B(50)

    For I = 0 To 15
      sBox(I + 1) = B(I) And &HF
      sBox(I + 17) = B(I) \ &H10
    Next

    For I = 0 To 15
      sBoxPos(I + 1) = B(I + 16) And &HF
      sBoxPos(I + 17) = B(I + 16) \ &H10
    Next

    PROBAinitKey()
End Sub

''' <summary>
''' Shuffles the identity permutation 0–255 with the key, then uses entries 1–16 for table numbers
''' and 17–32 for offsets, split into low and high nibbles as in PROBAsetKey.
''' </summary>
Private Sub PROBAsetExpandedKey(ByVal aKey As String)
    Dim aE(255) As Integer

    Dim L As Integer
    Dim T As Byte
    Dim I, J As Integer
    Dim K() As Byte

    For I = 0 To 255
      aE(I) = I
    Next

    '256 Keys berechnet!
    J = 0
    L = Len(aKey)
    K = System.Text.Encoding.Unicode.GetBytes(aKey)

    For I = 0 To 255
      ' Reads only the low byte of each UTF-16 character, cycling through the key; J stays within
      ' 0–254, and an empty key makes I Mod L divide by zero.
      J = (J + aE(I) + K((I Mod L) * 2)) Mod 255
      T = aE(I)
      aE(I) = aE(J)
      aE(J) = T
    Next

    For I = 1 To 16
      sBox(I) = aE(I) And &HF
      sBox(I + 16) = aE(I) \ &H10
    Next

    For I = 1 To 16
      sBoxPos(I) = aE(16 + I) And &HF
      sBoxPos(I + 16) = aE(16 + I) \ &H10
    Next

    PROBAinitKey()
End Sub

''' <summary>
''' Runs two independent chains, each stage feeding the next: high nibble through stages 1–16, low
''' nibble through 17–32; the last outputs form the result, e.g. &amp;H4A starts stage 1 with 4 and
''' stage 17 with &amp;HA. Every output stays in sBoxOut, and the boxes turn only after the result
''' is formed, so this byte uses the old offsets.
''' </summary>
Private Function PROBAencodeByte(ByVal aByte As Byte) As Byte
    Dim B As Byte

    'alle Buchstaben einzeln nach allen Regeln nur "Verschusseln"

    sBoxOut(1) = SBoxEncode(aByte \ &H10, 1)
    sBoxOut(2) = SBoxEncode(sBoxOut(1), 2)
    sBoxOut(3) = SBoxEncode(sBoxOut(2), 3)
    sBoxOut(4) = SBoxEncode(sBoxOut(3), 4)
    sBoxOut(5) = SBoxEncode(sBoxOut(4), 5)
    sBoxOut(6) = SBoxEncode(sBoxOut(5), 6)
    sBoxOut(7) = SBoxEncode(sBoxOut(6), 7)
    sBoxOut(8) = SBoxEncode(sBoxOut(7), 8)
    sBoxOut(9) = SBoxEncode(sBoxOut(8), 9)
    sBoxOut(10) = SBoxEncode(sBoxOut(9), 10)
    sBoxOut(11) = SBoxEncode(sBoxOut(10), 11)
    sBoxOut(12) = SBoxEncode(sBoxOut(11), 12)
    sBoxOut(13) = SBoxEncode(sBoxOut(12), 13)
    sBoxOut(14) = SBoxEncode(sBoxOut(13), 14)
    sBoxOut(15) = SBoxEncode(sBoxOut(14), 15)
    sBoxOut(16) = SBoxEncode(sBoxOut(15), 16)
    sBoxOut(17) = SBoxEncode(aByte And &HF, 17)
    sBoxOut(18) = SBoxEncode(sBoxOut(17), 18)
    sBoxOut(19) = SBoxEncode(sBoxOut(18), 19)
    sBoxOut(20) = SBoxEncode(sBoxOut(19), 20)
    sBoxOut(21) = SBoxEncode(sBoxOut(20), 21)
    sBoxOut(22) = SBoxEncode(sBoxOut(21), 22)
    sBoxOut(23) = SBoxEncode(sBoxOut(22), 23)
    sBoxOut(24) = SBoxEncode(sBoxOut(23), 24)
    sBoxOut(25) = SBoxEncode(sBoxOut(24), 25)
    sBoxOut(26) = SBoxEncode(sBoxOut(25), 26)
    sBoxOut(27) = SBoxEncode(sBoxOut(26), 27)
    sBoxOut(28) = SBoxEncode(sBoxOut(27), 28)
    sBoxOut(29) = SBoxEncode(sBoxOut(28), 29)
    sBoxOut(30) = SBoxEncode(sBoxOut(29), 30)
    sBoxOut(31) = SBoxEncode(sBoxOut(30), 31)
    sBoxOut(32) = SBoxEncode(sBoxOut(31), 32)

    B = sBoxOut(16) * &H10 + sBoxOut(32)

    PROBAturnBoxes()

    Return B
End Function

''' <summary>
''' Runs both chains backwards: the high nibble is stage 16's output and each SBoxDecode recovers
''' the previous stage's output, ending with the original nibble; sBoxOut ends with the values
''' encoding stored, so the following turn matches.
''' </summary>
Private Function PROBAdecodeByte(ByVal aByte As Byte) As Byte
    Dim B1 As Byte
    Dim B2 As Byte

    sBoxOut(16) = aByte \ &H10
    sBoxOut(15) = SBoxDecode(sBoxOut(16), 16)
    sBoxOut(14) = SBoxDecode(sBoxOut(15), 15)
    sBoxOut(13) = SBoxDecode(sBoxOut(14), 14)
    sBoxOut(12) = SBoxDecode(sBoxOut(13), 13)
    sBoxOut(11) = SBoxDecode(sBoxOut(12), 12)
    sBoxOut(10) = SBoxDecode(sBoxOut(11), 11)
    sBoxOut(9) = SBoxDecode(sBoxOut(10), 10)
    sBoxOut(8) = SBoxDecode(sBoxOut(9), 9)
    sBoxOut(7) = SBoxDecode(sBoxOut(8), 8)
    sBoxOut(6) = SBoxDecode(sBoxOut(7), 7)
    sBoxOut(5) = SBoxDecode(sBoxOut(6), 6)
    sBoxOut(4) = SBoxDecode(sBoxOut(5), 5)
    sBoxOut(3) = SBoxDecode(sBoxOut(4), 4)
    sBoxOut(2) = SBoxDecode(sBoxOut(3), 3)
    sBoxOut(1) = SBoxDecode(sBoxOut(2), 2)

    B1 = SBoxDecode(sBoxOut(1), 1)

    sBoxOut(32) = aByte And &HF
    sBoxOut(31) = SBoxDecode(sBoxOut(32), 32)
    sBoxOut(30) = SBoxDecode(sBoxOut(31), 31)
    sBoxOut(29) = SBoxDecode(sBoxOut(30), 30)
    sBoxOut(28) = SBoxDecode(sBoxOut(29), 29)
    sBoxOut(27) = SBoxDecode(sBoxOut(28), 28)
    sBoxOut(26) = SBoxDecode(sBoxOut(27), 27)
    sBoxOut(25) = SBoxDecode(sBoxOut(26), 26)
    sBoxOut(24) = SBoxDecode(sBoxOut(25), 25)
    sBoxOut(23) = SBoxDecode(sBoxOut(24), 24)
    sBoxOut(22) = SBoxDecode(sBoxOut(23), 23)
    sBoxOut(21) = SBoxDecode(sBoxOut(22), 22)
    sBoxOut(20) = SBoxDecode(sBoxOut(21), 21)
    sBoxOut(19) = SBoxDecode(sBoxOut(20), 20)
    sBoxOut(18) = SBoxDecode(sBoxOut(19), 19)
    sBoxOut(17) = SBoxDecode(sBoxOut(18), 18)

    B2 = SBoxDecode(sBoxOut(17), 17)

    PROBAdecodeByte = B1 * &H10 + B2

    PROBAturnBoxes()

    Return PROBAdecodeByte
End Function

''' <summary>
''' One stage adds its offset modulo 16 and looks the sum up in its table; input 5 with offset 13
''' gives 18, wrapped to 2, so the result is entry 2.
''' </summary>
Private Function SBoxEncode(ByVal aByte As Byte, ByVal aBox As Byte) As Byte
    Dim B As Byte

    B = aByte + sBoxPos(aBox)

    If B > 15 Then
      B = B - 16
    End If

    Return sBoxInit(sBox(aBox))(B)
End Function

''' <summary>
''' Inverts SBoxEncode: finds the entry holding aByte, then subtracts the offset modulo 16; entry 2
''' with offset 13 gives -11, wrapped to 5.
''' </summary>
Private Function SBoxDecode(ByVal aByte As Byte, ByVal aBox As Byte) As Byte
    Dim S As Integer

    S = sBoxInvInit(sBox(aBox), aByte)
    S = S - sBoxPos(aBox)

    If S < 0 Then
      S = S + 16
    End If

    Return S
End Function

''' <summary>
''' Steps the offsets after each byte like an odometer in each chain, then adds rotations chosen by
''' this byte's stage outputs.
''' </summary>
Private Sub PROBAturnBoxes()
    Dim I As Byte

    Rotate(1)

    ' Stage I+1 turns only while stage I's offset sits on its table's BoxTurnOver value; the first
    ' stage that does not match ends the carry.
    For I = 1 To 15
      If sBoxPos(I) = BoxTurnOver(sBox(I)) Then
          Rotate(I + 1)
      Else
          Exit For
      End If
    Next

    Rotate(17)

    For I = 17 To 31
      If sBoxPos(I) = BoxTurnOver(sBox(I)) Then
          Rotate(I + 1)
      Else
          Exit For
      End If
    Next

    ' These rotations read sBoxOut, which both directions fill alike, and a stage may turn several
    ' times; e.g. outputs 3 at stage 6 and 5 at stage 27 sum to 8 and turn stage 25.
    If sBoxOut(1) = 0 Then Rotate(26)
    If sBoxOut(1) = 0 Then Rotate(23)
    If sBoxOut(17) = 0 Then Rotate(14)
    If sBoxOut(17) = 0 Then Rotate(8)
    If sBoxOut(3) = 0 Then Rotate(21)
    If sBoxOut(18) = 0 Then Rotate(6)
    If sBoxOut(2) = 0 And sBoxOut(4) = 0 Then Rotate(28)
    If sBoxOut(7) = 0 And sBoxOut(12) = 0 Then Rotate(15)
    If sBoxOut(20) = 0 And sBoxOut(24) = 0 Then Rotate(7)
    If sBoxOut(5) = 0 And sBoxOut(6) = 0 Then Rotate(31)
    If sBoxOut(18) = 0 And sBoxOut(20) = 0 Then Rotate(17)
    If sBoxOut(6) + sBoxOut(27) = 8 Then Rotate(25)
    If sBoxOut(10) + sBoxOut(19) = 8 Then Rotate(5)
    If sBoxOut(8) + sBoxOut(21) = 8 Then Rotate(30)
    If sBoxOut(7) + sBoxOut(19) = 8 Then Rotate(9)
    If sBoxOut(4) + sBoxOut(7) = 8 Then Rotate(10)
    If sBoxOut(2) + sBoxOut(19) = 15 Then Rotate(32)
    If sBoxOut(3) + sBoxOut(22) = 15 Then Rotate(16)
    If sBoxOut(6) + sBoxOut(21) = 15 Then Rotate(11)
    If sBoxOut(7) + sBoxOut(19) = 15 Then Rotate(19)
End Sub

''' <summary>
''' Advances one stage's offset by one, wrapping 15 to 0.
''' </summary>
Private Sub Rotate(ByVal aPos As Byte)
    sBoxPos(aPos) = sBoxPos(aPos) + 1

    If sBoxPos(aPos) > 15 Then
      sBoxPos(aPos) = sBoxPos(aPos) - 16
    End If
End Sub

End Module
