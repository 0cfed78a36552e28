' Opens the program's shared ADO connection Db, moves data between recordset fields and TextBox
' controls, and exports query results to Excel or semicolon-separated text. Connettidb must run
' first, because almost every routine here opens its queries on the module-level Db. The lookup
' routines share the RSElenco recordset, the VoceElenco array and the Frmelenco form: they open
' RSElenco, show the list form modally, then read the chosen values back from VoceElenco.
' Record_update and ErrRegistrazione pass a failure through ErroreRegistrazione, and CreaDataTable
' relies on conDataTable, which Connettidb builds only for the mssql case.
Imports System.Data.SqlClient

Module DBase
    ''' <summary>
    ''' These user32 entry points are used only by ActivatePrevInstance, to restore and bring
    ''' forward another process's main window.
    ''' </summary>
    Declare Function OpenIcon Lib "user32" (ByVal hwnd As Long) As Long
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long


    ''' <summary>
    ''' Builds a connection string for the database kind in TipoDataBase, then reopens the shared Db
    ''' connection with it; a failed open shows the error and ends the whole program.
    ''' </summary>
    Public Sub Connettidb()
        Dim stringaConnessione As String = ""


        ' Any TipoDataBase other than the three cases leaves the string empty, so the Open below
        ' fails and the program ends.
        Select Case TipoDataBase
        Case "mysql"
            stringaConnessione = "DRIVER={MySQL ODBC 3.51 Driver};" & _
           "SERVER=" & LeggiINI(fileini, "DATABASE", "host") & ";" & _
           "DATABASE=" & LeggiINI(fileini, "DATABASE", "database") & ";" & _
           "UID=" & LeggiINI(fileini, "DATABASE", "user") & ";" & _
           "PASSWORD=" & DECRIPTA(LeggiINI(fileini, "DATABASE", "password"))

        Case "mssql"
                stringaConnessione = "server=" & ServerXXX & ";" & _
                   "driver=" & DriverXXX & ";" & _
                   "uid=" & UserXXX & ";" & _
                   "pwd=" & DECRIPTA(PasswordXXX) & ";" & _
                   "DATABASE=" & DataBaseXXX

                ' Builds a second string for the SqlClient adapter in CreaDataTable, without the
                ' driver entry, which SqlClient connection strings do not accept.
                conDataTable = "server=" & ServerXXX & ";" & _
                   "uid=" & UserXXX & ";" & _
                   "pwd=" & DECRIPTA(PasswordXXX) & ";" & _
                   "DATABASE=" & DataBaseXXX

            Case "access"
                stringaConnessione = "Provider=Microsoft.ACE.OLEDB.12.0;" & _
                "Data Source=" & LeggiINI(fileini, "DATABASE", "database") & ";" & _
                "persist security info=false;" & _
                "Integrated Security=true"
        End Select

        Try
            ' Closing first lets this routine be called again to reconnect; the error raised when
            ' Db is not yet open is ignored on purpose.
            Db.Close()

        Catch ex As Exception

        End Try

        Try
            ' Client-side cursors and timeouts of 36000 seconds (ten hours) apply to every query
            ' later run on Db.
            Db.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Db.ConnectionTimeout = 36000
            Db.Open(stringaConnessione)
            Db.CommandTimeout = 36000

        Catch ex As Exception
            ' End stops the process at once, so callers never continue without a connection.
            MsgBox("Impossibile Connettersi al database." & vbCr & ex.Message, MsgBoxStyle.Critical, "Attenzione")
            End
        End Try

    End Sub

    ''' <summary>
    ''' Fills one TextBox from the recordset field named in the fifth comma-separated part of the
    ''' box's Tag, formatting it by the type code in the first part. The Tag must have at least five
    ''' parts, or Dati(4) fails.
    ''' </summary>
    Public Sub Riempio_Campo(ByVal txt As TextBox, ByVal xrs As ADODB.Recordset)
        Dim CampoEsteso As String
        Dim campo As String
        Dim Dati As Object
        CampoEsteso = txt.Tag
        Dati = CampoEsteso.Split(",")
        campo = Dati(4)

        ' A field name of XXX, in any case, marks a box that is not bound to a column, so it is
        ' left as it is.
        If UCase(campo) = "XXX" Then Exit Sub

        Select Case CStr(Dati(0))
            Case "0" 'Testo  ("0,lunghezza,decimali")
                ' A null field converts to an empty string here, so null values clear the box
                ' instead of raising an error.
                If xrs.Fields(campo).Value.ToString <> "" Then
                    If Dati(2) = 0 Then
                        txt.Text = xrs.Fields(campo).Value
                    Else
                        Dim Formato As String
                        ' With a Tag such as "0,10,2,x,Importo", Dati(2) is 2, the mask becomes
                        ' "0.00", and a value of 3.5 shows as "3.50". The ten-character source
                        ' caps the mask at ten decimals.
                        Formato = "0." & Mid("0000000000", 1, CInt(Dati(2)))
                        txt.Text = Format(xrs.Fields(campo).Value, Formato)
                    End If
                Else
                    txt.Text = ""
                End If

            Case "1", "3" 'Testo
                If xrs.Fields(campo).Value.ToString <> "" Then
                    ' Trim drops the padding that fixed-width character columns carry.
                    txt.Text = Trim(xrs.Fields(campo).Value)
                Else
                    txt.Text = ""
                End If

            Case "2" 'Data  
                If xrs.Fields(campo).Value.ToString <> "" Then
                    txt.Text = Format(xrs.Fields(campo).Value, "dd/MM/yyyy")
                Else
                    txt.Text = ""
                End If

            Case "4" 'ora("4,xx,xx")
                If xrs.Fields(campo).Value.ToString <> "" Then
                    txt.Text = Format(xrs.Fields(campo).Value, "HH:mm")
                Else
                    txt.Text = ""
                End If

            Case "10" 'Numerico  ("10,lunghezza,0")
                If xrs.Fields(campo).Value.ToString <> "" Then
                    Dim MioPicture As String
                    ' The third part sets the width: a Tag "10,5,0,x,Codice" gives the mask
                    ' "00000", so 42 shows as "00042". Val turns non-numeric text into 0 before
                    ' formatting.
                    MioPicture = Mid("000000000000000000000000000000", 1, CInt(Dati(1)))
                    txt.Text = Format(Val(xrs.Fields(campo).Value), MioPicture)
                Else
                    txt.Text = ""
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Writes one TextBox back into its Tag-named recordset field, the reverse of Riempio_Campo; it
    ''' only sets the field value, and saving is left to a later Update such as Record_update.
    ''' </summary>
    Public Sub Riempio_Record(ByVal txt As TextBox, ByVal xrs As ADODB.Recordset)
        Dim CampoEsteso As String
        Dim campo As String
        Dim Dati As Object
        CampoEsteso = txt.Tag
        Dati = CampoEsteso.Split(",")
        campo = Dati(4)

        ' Unbound boxes (field XXX) are never written.
        If UCase(campo) = "XXX" Then Exit Sub

        ' An empty box leaves the field at its current value, so a cleared box does not null the
        ' column.
        If txt.Text <> "" Then
            ' Type code 0 is stored as a Double, so its text must convert with CDbl or this raises
            ' an error; every other type is stored as the raw text.
            If Dati(0) <> 0 Then
                xrs.Fields(campo).Value = txt.Text
            Else
                xrs.Fields(campo).Value = CDbl(txt.Text)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Resets a TextBox to the empty value for its Tag type: zero in the right format for types 0
    ''' and 10, an empty string for the rest. Only the first three Tag parts are read here.
    ''' </summary>
    Public Sub Vuoto_Campo(txt As TextBox)
        Dim CampoEsteso As String
        Dim Dati As Object
        CampoEsteso = txt.Tag
        Dim Tipo As Double
        Dim Mypicture As String
        Dati = CampoEsteso.Split(",")

        ' Val makes the type code numeric, so "10" and "010" are both 10.
        Tipo = Val(Dati(0))
        Select Case Tipo
            Case 0 'Testo  ("0,lunghezza,decimali")
                If Dati(2) = 0 Then
                    txt.Text = "0"
                Else
                    Dim Formato As String
                    Formato = "0." & Mid("0000000000", 1, CInt(Dati(2)))
                    txt.Text = Format(0, Formato)
                End If

            ' The string "10" is compared as the number 10, matching the Val result above; with a
            ' width of 4 the box shows "0000".
            Case Is = "10" ' numerico
                Mypicture = Mid("000000000000000000000000000000", 1, CInt(Dati(1)))
                txt.Text = Format(0, Mypicture)

            Case Else
                txt.Text = ""
        End Select

    End Sub

    ''' <summary>
    ''' Exports a query to a new workbook in a running Excel instance: field names go in row 1 and
    ''' each record in the rows below, one column per field. Nothing happens for an empty query or
    ''' an empty result.
    ''' </summary>
    Sub Esporta_Query_xls(Query As String, Db As ADODB.Connection)
        Dim oExcel As Object
        Dim s As Integer
        Dim Riga As Integer
        Dim RsQuery As New ADODB.Recordset
        If Query = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        ' This opens on the Db passed in as a parameter, not on the module connection.
        RsQuery.Open(Query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RsQuery.EOF Then
            RsQuery.Close()
            Exit Sub
        End If

        'Setto Oggetti di MS-Excel
        oExcel = CreateObject("Excel.application")
        ' Excel is driven through late binding, so the cells calls resolve on the active sheet of
        ' the new workbook.
        oExcel.Workbooks.Add()

        RsQuery.MoveFirst()

        Riga = 1
        For s = 0 To RsQuery.Fields.Count - 1
            oExcel.cells(Riga, s + 1).Formula = RsQuery.Fields(s).Name
        Next


        Do While Not RsQuery.EOF
            Riga = Riga + 1
            For s = 0 To RsQuery.Fields.Count - 1
                Select Case RsQuery.Fields(s).Type
                    Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBTimeStamp
                        If Not IsDBNull(RsQuery.Fields(s).Value) Then
                            ' Dates are written as MM/dd/yyyy text; a null and the one fixed
                            ' literal date compared here are both left as blank cells.
                            If RsQuery.Fields(s).Value <> #12/31/1799# Then
                                oExcel.cells(Riga, s + 1).Value = Format(RsQuery.Fields(s).Value, "MM/dd/yyyy")
                            End If
                        End If

                    Case ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adLongVarChar, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adWChar, ADODB.DataTypeEnum.adLongVarWChar
                        ' The leading apostrophe makes Excel keep the cell as text, so codes such
                        ' as "00123" keep their zeros; & "" turns a null into an empty string.
                        oExcel.cells(Riga, s + 1).Formula = "'" & Trim(RsQuery.Fields(s).Value & "")
                    Case ADODB.DataTypeEnum.adBoolean, ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDecimal, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adInteger, _
                            ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adTinyInt, ADODB.DataTypeEnum.adUnsignedTinyInt, _
                            ADODB.DataTypeEnum.adBigInt, ADODB.DataTypeEnum.adBinary

                        oExcel.cells(Riga, s + 1).Formula = RsQuery.Fields(s).Value
                    Case Else
                        ' A column of any other type gets no value, and the user sees its 1-based
                        ' column number once for every row.
                        MsgBox("errore ! dato non riconosciuto" & s + 1)
                End Select
            Next s
            RsQuery.MoveNext()
            ' DoEvents keeps the form repainting during long exports.
            Application.DoEvents()
        Loop

        ' The workbook is shown only when complete and is left open and unsaved for the user.
        oExcel.Visible = True
        RsQuery.Close()


        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Does the same export on the shared Db and RSElenco, advancing the ProgressBar by one per
    ''' record. The caller must set T.Maximum to at least the row count, since setting a Value above
    ''' Maximum raises an error.
    ''' </summary>
    Sub Esporta_Query_xls_ProgBar(Query As String, ByRef T As ProgressBar)
        Dim oExcel As Object
        Dim s As Integer
        Dim Riga As Integer
        If Query = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        RSElenco = New ADODB.Recordset

        RSElenco.Open(Query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RSElenco.EOF Then
            RSElenco.Close()
            Exit Sub
        End If

        'Setto Oggetti di MS-Excel
        oExcel = CreateObject("Excel.application")
        oExcel.Workbooks.Add()

        RSElenco.MoveFirst()

        Riga = 1
        For s = 0 To RSElenco.Fields.Count - 1
            oExcel.cells(Riga, s + 1).Formula = RSElenco.Fields(s).Name
        Next
        'Setto la barra di avanzamento
        T.Value = 0


        Do While Not RSElenco.EOF
            T.Value = T.Value + 1
            Riga = Riga + 1
            For s = 0 To RSElenco.Fields.Count - 1
                Select Case RSElenco.Fields(s).Type
                    Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBTimeStamp
                        If Not IsDBNull(RSElenco.Fields(s).Value) Then

                            ' Unlike the export above, dates go in as raw values, and nulls become
                            ' blank cells.
                            oExcel.cells(Riga, s + 1).Formula = RSElenco.Fields(s).Value
                        End If

                    Case ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adLongVarChar, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adWChar, ADODB.DataTypeEnum.adLongVarWChar
                        oExcel.cells(Riga, s + 1).Formula = "'" & Trim(RSElenco.Fields(s).Value & "")
                    ' adUnsignedTinyInt is not in this list, so such columns hit the Case Else
                    ' message here.
                    Case ADODB.DataTypeEnum.adBoolean, ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDecimal, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adInteger, _
                            ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adTinyInt, _
                            ADODB.DataTypeEnum.adBigInt, ADODB.DataTypeEnum.adBinary

                        oExcel.cells(Riga, s + 1).Formula = RSElenco.Fields(s).Value
                    Case Else
                        MsgBox("errore ! dato non riconosciuto" & s + 1)
                End Select
            Next s
            RSElenco.MoveNext()
            Application.DoEvents()
        Loop

        oExcel.Visible = True
        RSElenco.Close()


        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes the query result as semicolon-separated lines to a fixed file path, header first,
    ''' advancing the ProgressBar one per record. Each line ends with a trailing semicolon.
    ''' </summary>
    Sub Esporta_Query_CSV_ProgBar(Query As String, ByRef T As ProgressBar)
        Dim s As Integer
        Dim conta As Integer
        Dim testo As String
        Dim NomeFile As String
        Dim FileNum As Integer
        If Query = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        RSElenco = New ADODB.Recordset

        RSElenco.Open(Query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RSElenco.EOF Then
            RSElenco.Close()
            Exit Sub
        End If

        NomeFile = "P:\Spa90\Portolan.csv"

        FileNum = 1

        Try
            ' Output mode creates the file or overwrites it.
            FileOpen(FileNum, NomeFile, OpenMode.Output)
        Catch eccezione As Exception
            MsgBox("Impossibile accedere a """ & NomeFile & """", MsgBoxStyle.Critical, "Errore")
            RSElenco.Close()
            Exit Sub
        End Try

        RSElenco.MoveFirst()

        'Setto la barra di avanzamento
        T.Value = 0

        Do While Not RSElenco.EOF

            T.Value = T.Value + 1

            conta = conta + 1
            testo = ""
            ' The field-name header is written only once, just before the first data line, using
            ' the row counter.
            If conta = 1 Then
                For s = 0 To RSElenco.Fields.Count - 1
                    testo = testo & RSElenco.Fields(s).Name & ";"

                Next
                PrintLine(FileNum, testo)
                testo = ""
            End If
            For s = 0 To RSElenco.Fields.Count - 1
                ' Values are written with no quoting, and the & operator turns a null into an
                ' empty string.
                testo = testo & RSElenco.Fields(s).Value & ";"

            Next
            PrintLine(FileNum, testo)
            RSElenco.MoveNext()
            Application.DoEvents()
        Loop

        FileClose(FileNum)
        RSElenco.Close()


        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The same CSV export as above, on RsQuery, to the file named by the caller and with no
    ''' progress bar.
    ''' </summary>
    Sub Esporta_Query_CSV(Query As String, ByRef NomeFile As String)
        Dim s As Integer
        Dim conta As Integer
        Dim RsQuery As New ADODB.Recordset
        Dim testo As String
        Dim FileNum As Integer
        If Query = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor


        RsQuery.Open(Query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RsQuery.EOF Then
            RsQuery.Close()
            Exit Sub
        End If


        FileNum = 1

        Try
            FileOpen(FileNum, NomeFile, OpenMode.Output)
        Catch eccezione As Exception
            MsgBox("Impossibile accedere a """ & NomeFile & """", MsgBoxStyle.Critical, "Errore")
            Exit Sub
        End Try

        RsQuery.MoveFirst()

        Do While Not RsQuery.EOF

            conta = conta + 1
            testo = ""
            If conta = 1 Then
                For s = 0 To RsQuery.Fields.Count - 1
                    testo = testo & RsQuery.Fields(s).Name & ";"

                Next
                PrintLine(FileNum, testo)
                testo = ""
            End If
            For s = 0 To RsQuery.Fields.Count - 1
                testo = testo & RsQuery.Fields(s).Value & ";"

            Next
            PrintLine(FileNum, testo)
            RsQuery.MoveNext()
            Application.DoEvents()
        Loop

        FileClose(FileNum)
        RsQuery.Close()


        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves pending changes on RS and returns True, or False with the error number left in
    ''' ErroreRegistrazione so ErrRegistrazione can show a message afterwards.
    ''' </summary>
    Public Function Record_update(RS As ADODB.Recordset) As Boolean
        'Ritorna FALSE SE C'è STATO UN ERRORE IN REGISTRAZIONE ALTRIMENTI TRUE
        On Error GoTo Err_Errore
        Record_update = True
        RS.Update()
        Exit Function

Err_Errore:
        Record_update = False
        ' The error number is kept here because the caller reads it only later, through
        ' ErrRegistrazione.
        ErroreRegistrazione = Err.Number
    End Function

    ''' <summary>
    ''' Opens a lookup list for Query and copies the value the user picks, taken from entry campo of
    ''' VoceElenco, into txt. An empty result only shows a message.
    ''' </summary>
    Public Sub RicercaVeloce(ByRef txt As TextBox, Query As String, campo As Byte)
        Dim i As Integer
        ' Entries 0 to 50 are cleared, so VoceElenco needs at least 51 slots and campo must be 50
        ' or less for a pick to show.
        For i = 0 To 50
            VoceElenco(i) = ""
        Next
        ' RSElenco must be closed on entry, since opening an open recordset raises an error; it is
        ' closed again at the end.
        RSElenco.Open(Query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If Not RSElenco.EOF Then
            VoceElenco(campo) = ""
            riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 800, 0, False, Nothing, 0, False)
            Frmelenco.ShowDialog()
            ' An empty entry after the dialog means nothing was picked, and txt keeps its text.
            If VoceElenco(campo) <> "" Then
                txt.Text = VoceElenco(campo)
            End If
        Else
            MsgBox("Nessun record......")
        End If
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' Shows the query's records in the list form and puts VoceElenco(0) into txt when one is
    ''' given.
    ''' </summary>
    Public Sub Listarecords(query As String, Optional ByRef txt As TextBox = Nothing)

        RSElenco.Open(query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If Not RSElenco.EOF Then
            VoceElenco(0) = ""
            riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
            Frmelenco.ShowDialog()
            ' Resume Next lets callers omit txt: the null reference on the next line is skipped.
            On Error Resume Next
            txt.Text = VoceElenco(0)
            On Error GoTo 0
        Else
            MsgBox("Nessun record......")
        End If
        RSElenco.Close()
    End Sub


    ''' <summary>
    ''' Shows every row of Tab_Descrizioni in the list form and fills the six boxes from VoceElenco
    ''' entries 0 to 5, but only when entry 0 came back non-empty.
    ''' </summary>
    Public Sub RicercaDescrizione(ByRef txt As TextBox, ByRef txt1 As TextBox, ByRef txt2 As TextBox, ByRef txt3 As TextBox, ByRef txt4 As TextBox, ByRef txt5 As TextBox)
        Dim strsql As String
        strsql = "SELECT * FROM Tab_Descrizioni"
        RSElenco.Open(strsql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        VoceElenco(0) = ""
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 800, 0, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        If VoceElenco(0) <> "" Then

            txt1.Text = VoceElenco(1)
            txt2.Text = VoceElenco(2)
            txt3.Text = VoceElenco(3)
            txt4.Text = VoceElenco(4)
            txt5.Text = VoceElenco(5)
            txt.Text = VoceElenco(0)
        End If
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' Shows the message for the last Record_update failure. These two error codes get a fixed
    ''' message about duplicate or zero-length values; any other code shows Err.Description.
    ''' </summary>
    Public Sub ErrRegistrazione()
        If ErroreRegistrazione = -2147217887 Or ErroreRegistrazione = -2147467259 Then
            MsgBox("Attenzione! Record già esistente oppure campi a lunghezza zero non consentiti", MsgBoxStyle.Exclamation, "ATTENZIONE!")
        Else
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ATTENZIONE!")
        End If
    End Sub
    ''' <summary>
    ''' Writes the query result into a new file through ACE OLEDB and ADOX: it deletes any old file,
    ''' creates a sheet named Foglio1 with one column per field, then adds the rows one by one, with
    ''' progress on T.
    ''' </summary>
    Sub Esporta_Query_xls_ado_ProgBar(query As String, NomeFileExcel As String, ByRef T As ProgressBar)
        RSElenco = New ADODB.Recordset
        RSElenco.Open(query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RSElenco.EOF Then
            RSElenco.Close()
            Return
        End If
        On Error Resume Next
        ' Kill fails when the file does not exist; that error is ignored.
        Kill(NomeFileExcel)
        On Error GoTo 0

        Dim cnExcel, catExcel, tblExcel, colExcel
        Dim RsExcel
        Dim i As Integer
        Dim connect As String
        ' Prepare Excel Comnnection
        cnExcel = CreateObject("ADODB.Connection")
        ' The Excel 8.0 property selects the older binary workbook format, so the name passed in
        ' should match it.
        connect = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Extended Properties=Excel 8.0;Data Source=" & NomeFileExcel
        cnExcel.Open(connect)

        ' Set the Reference To Excel
        catExcel = CreateObject("ADOX.Catalog")
        catExcel.ActiveConnection = cnExcel

        tblExcel = CreateObject("ADOX.Table")
        tblExcel.Name = "Foglio1"

        ' Create Table
        ' Greate Field

        RSElenco.MoveFirst()
        For i = 0 To RSElenco.Fields.Count - 1
            colExcel = CreateObject("ADOX.Column")
            ' Boolean, numeric and date fields get matching column types; every numeric type is
            ' mapped to adSmallInt, and other types keep the column's default type.
            Select Case RSElenco.Fields(i).Type
                Case ADODB.DataTypeEnum.adBoolean
                    colExcel.Type = ADODB.DataTypeEnum.adBoolean
                Case ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adInteger, _
                        ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adSingle, ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adUnsignedTinyInt

                    colExcel.Type = ADODB.DataTypeEnum.adSmallInt
                Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate
                    colExcel.Type = ADODB.DataTypeEnum.adDate

            End Select
            colExcel.Name = RSElenco.Fields(i).Name
            tblExcel.Columns.Append(colExcel)
            colExcel = Nothing
        Next
        ' When the catalog lists exactly two tables, the one with the new sheet's name is dropped
        ' first so the append does not clash.
        If catExcel.Tables.Count = 2 Then
            catExcel.Tables.Delete(tblExcel.Name)
        End If
        catExcel.Tables.Append(tblExcel)
        RsExcel = CreateObject("ADODB.Recordset")
        ' A keyset cursor with optimistic locking is needed so AddNew and Update can write rows
        ' through the sheet.
        RsExcel.Open("Select * from " & tblExcel.Name, cnExcel, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


        T.Value = 0
        Do While Not RSElenco.EOF
            ' Resume Next also covers the progress step, so going past T.Maximum does not stop the
            ' export.
            On Error Resume Next
            T.Value = T.Value + 1
            RsExcel.AddNew()
            For i = 0 To RSElenco.Fields.Count - 1
                If Not IsDBNull(RSElenco.Fields(i).Value) Then
                    ' Values over 255 characters are cut to their first 255, so a 300-character
                    ' note keeps 255.
                    If Len(RSElenco.Fields(i).Value) <= 255 Then
                        On Error GoTo xover
                        RsExcel.Fields(i).Value = RSElenco.Fields(i).Value
                        On Error GoTo 0
                    Else
                        RsExcel.Fields(i).Value = Mid(RSElenco.Fields(i).Value, 1, 255)
                    End If

                End If

            Next i

            RsExcel.Update()
            RSElenco.MoveNext()
        Loop
        RSElenco.Close()

        ' Normal flow runs the cleanup and returns before reaching xover, which is entered only
        ' through On Error GoTo; its Resume Next goes back into the row loop.
        Do
            On Error Resume Next
            RsExcel.Close()
            cnExcel.Close()
            catExcel = Nothing
            cnExcel = Nothing
            tblExcel = Nothing
            colExcel = Nothing
            RsExcel = Nothing

            Return
xover:
            ' Discards the row opened by AddNew when the sheet column rejects a value, and skips the
            ' rest of that row, whose fields would otherwise go to the row written before.
            RsExcel.CancelUpdate()
            i = RSElenco.Fields.Count
            Resume Next
        Loop

    End Sub
    ''' <summary>
    ''' Same ADOX export as the progress-bar version, but into the Excel 12.0 Xml format, with a
    ''' fixed sheet name, no progress, and a forward-only output recordset.
    ''' </summary>
    Sub Esporta_Query_xls_ado(query As String, NomeFileExcel As String)
        RSElenco = New ADODB.Recordset
        RSElenco.Open(query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RSElenco.EOF Then
            RSElenco.Close()
            Return
        End If
        On Error Resume Next
        Kill(NomeFileExcel)
        On Error GoTo 0

        Dim cnExcel, catExcel, tblExcel, colExcel
        Dim RsExcel
        Dim i As Integer
        Dim connect As String
        ' Prepare Excel Comnnection
        cnExcel = CreateObject("ADODB.Connection")
        connect = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Extended Properties=Excel 12.0 Xml;Data Source=" & NomeFileExcel
        cnExcel.Open(connect)

        ' Set the Reference To Excel
        catExcel = CreateObject("ADOX.Catalog")
        catExcel.ActiveConnection = cnExcel

        tblExcel = CreateObject("ADOX.Table")
        tblExcel.Name = "SaleDoc_New"

        ' Create Table
        ' Greate Field

        RSElenco.MoveFirst()
        For i = 0 To RSElenco.Fields.Count - 1
            colExcel = CreateObject("ADOX.Column")
            Select Case RSElenco.Fields(i).Type
                Case ADODB.DataTypeEnum.adBoolean
                    colExcel.Type = ADODB.DataTypeEnum.adBoolean
                Case ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adInteger,
                        ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adSingle, ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adUnsignedTinyInt

                    colExcel.Type = ADODB.DataTypeEnum.adSmallInt
                Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate
                    colExcel.Type = ADODB.DataTypeEnum.adDate

            End Select
            colExcel.Name = RSElenco.Fields(i).Name
            tblExcel.Columns.Append(colExcel)
            colExcel = Nothing
        Next
        If catExcel.Tables.Count = 2 Then
            catExcel.Tables.Delete(tblExcel.Name)
        End If
        catExcel.Tables.Append(tblExcel)
        RsExcel = CreateObject("ADODB.Recordset")
        RsExcel.Open("Select * from " & tblExcel.Name, cnExcel, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Dim Valore As String


        Do While Not RSElenco.EOF

            RsExcel.AddNew()


            For i = 0 To RSElenco.Fields.Count - 1
                If Not IsDBNull(RSElenco.Fields(i).Value) Then
                    ' Each non-null value goes through a String first, so dates and numbers reach
                    ' the sheet as text.
                    Valore = RSElenco.Fields(i).Value
                    ' A single leading apostrophe is removed, so "'00123" becomes "00123".
                    If Mid(Valore, 1, 1) = "'" Then Valore = Mid(Valore, 2)

                    If Len(Valore) <= 255 Then
                        On Error GoTo xover
                        RsExcel.Fields(i).Value = Valore
                        On Error GoTo 0
                    Else
                        RsExcel.Fields(i).Value = Mid(Valore, 1, 255)
                    End If

                End If

            Next i

            RsExcel.Update()
            RSElenco.MoveNext()
        Loop
        RSElenco.Close()

        Do
            On Error Resume Next
            RsExcel.Close()
            cnExcel.Close()
            catExcel = Nothing
            cnExcel = Nothing
            tblExcel = Nothing
            colExcel = Nothing
            RsExcel = Nothing

            Return
xover:
            ' Same row-rejection handling as the progress-bar export above.
            RsExcel.CancelUpdate()
            i = RSElenco.Fields.Count
            Resume Next
        Loop

    End Sub
    ''' <summary>
    ''' General ADOX export into the sheet NomeFoglio of NomeFileExcel, with the Label T used as a
    ''' bar up to 200 wide. N is the expected row count, used only to scale the bar.
    ''' </summary>
    Sub Esporta_Query_Excel(Query As String, NomeFileExcel As String, NomeFoglio As String, CancellaFile As Boolean,
                            Optional N As Long = 1, Optional ByRef T As Label = Nothing)
        RSElenco = New ADODB.Recordset
        RSElenco.Open(Query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RSElenco.EOF Then
            RSElenco.Close()
            Return
        End If
        ' When CancellaFile is False, the existing workbook is kept, and the sheet is added to it.
        If CancellaFile = True Then
            On Error Resume Next
            Kill(NomeFileExcel)
            On Error GoTo 0
        End If


        Dim cnExcel, catExcel, tblExcel, colExcel
        Dim RsExcel
        Dim i, j As Integer
        Dim connect As String
        Dim cont As Integer = 0
        ' T is optional but is used without a null check, so callers must pass a Label.
        T.Width() = 0
        ' This also changes the shared Db timeout for later queries.
        Db.CommandTimeout = 36000


        ' Prepare Excel Comnnection
        cnExcel = CreateObject("ADODB.Connection")

        ' HDR=YES makes the first sheet row the header, so field names become the column names.
        connect = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Extended Properties=" & """" & "Excel 12.0 Xml;HDR=YES" & """" & ";Data Source=" & NomeFileExcel
        cnExcel.Open(connect)

        ' Set the Reference To Excel
        catExcel = CreateObject("ADOX.Catalog")
        catExcel.ActiveConnection = cnExcel

        tblExcel = CreateObject("ADOX.Table")
        tblExcel.Name = NomeFoglio

        ' Create Table
        ' Greate Field

        RSElenco.MoveFirst()
        j = 1
        For i = 0 To RSElenco.Fields.Count - 1
            colExcel = CreateObject("ADOX.Column")
            Select Case RSElenco.Fields(i).Type
                Case ADODB.DataTypeEnum.adBoolean
                    colExcel.Type = ADODB.DataTypeEnum.adBoolean
                Case ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adInteger,
                        ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adSingle, ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adUnsignedTinyInt

                    colExcel.Type = ADODB.DataTypeEnum.adSmallInt
                Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate
                    colExcel.Type = ADODB.DataTypeEnum.adDate

            End Select
            colExcel.Name = RSElenco.Fields(i).Name
            tblExcel.Columns.Append(colExcel)
            colExcel = Nothing
        Next
        ' There is no check for an existing sheet here, unlike the two exports above.
        catExcel.Tables.Append(tblExcel)
        RsExcel = CreateObject("ADODB.Recordset")
        RsExcel.Open("Select * from " & tblExcel.Name, cnExcel, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Dim Valore As String


        Do While Not RSElenco.EOF

            j = j + 1
            ' j is 2 for the first row, so with N = 400 the width is 0.5, rounded to 0 by the
            ' Integer assignment; at row 200 it is 100, and at row 400 it is 200.
            cont = 200 * (j - 1) / N
            T.Width() = cont
            Application.DoEvents()

            RsExcel.AddNew()


            For i = 0 To RSElenco.Fields.Count - 1
                If Not IsDBNull(RSElenco.Fields(i).Value) Then
                    Valore = RSElenco.Fields(i).Value
                    If Mid(Valore, 1, 1) = "'" Then Valore = Mid(Valore, 2)

                    If Len(Valore) <= 255 Then
                        On Error GoTo xover
                        RsExcel.Fields(i).Value = Valore
                        On Error GoTo 0
                    Else
                        RsExcel.Fields(i).Value = Mid(Valore, 1, 255)
                    End If

                End If

            Next i

            RsExcel.Update()
            RSElenco.MoveNext()
        Loop
        RSElenco.Close()

        Do
            On Error Resume Next
            RsExcel.Close()
            cnExcel.Close()
            catExcel = Nothing
            cnExcel = Nothing
            tblExcel = Nothing
            colExcel = Nothing
            RsExcel = Nothing

            Return
xover:
            RsExcel.CancelUpdate()
            i = RSElenco.Fields.Count
            Resume Next
        Loop

    End Sub

    ''' <summary>
    ''' Looks for another process whose main window title equals argStrAppToFind, ignoring case; for
    ''' user types other than 0 and 3 it warns, restores that window, brings it forward and ends
    ''' this process.
    ''' </summary>
    Sub ActivatePrevInstance(ByVal argStrAppToFind As String)
        Dim hwnd As Long
        Dim Process1 As Process
        Dim AllProcess() As Process
        AllProcess = Process.GetProcesses()

        For Each Process1 In AllProcess
            ' TipoUtente values 0 and 3 never match, so those users may run more than one copy.
            If UCase(Process1.MainWindowTitle) = UCase(argStrAppToFind) And TipoUtente <> 0 And TipoUtente <> 3 Then
                MsgBox("Un'altra istanza di " + argStrAppToFind + " è già in esecuzione. Non puoi eseguire DUE istanze contemporaneamente.")
                hwnd = Process1.MainWindowHandle.ToInt32
                Exit For
            End If
        Next

        ' With no match the handle stays 0, and startup goes on normally.
        If hwnd = 0 Then Exit Sub

        ' OpenIcon restores a minimized window before SetForegroundWindow brings it forward, then
        ' End closes this copy.
        OpenIcon(hwnd)
        SetForegroundWindow(hwnd)

        End
    End Sub

    ''' <summary>
    ''' Runs Sql through SqlClient and returns the first result table. It works only after
    ''' Connettidb has built conDataTable, which it does only for mssql.
    ''' </summary>
    Public Function CreaDataTable(ByVal Sql As String) As System.Data.DataTable

        Dim DS = New DataSet
        Dim DA As New SqlDataAdapter(Sql, conDataTable)
        ' The mapping names the filled table RFTabella; the table is returned by index anyway.
        DA.TableMappings.Add("Table", "RFTabella")
        ' This 180-second timeout is separate from the ADO timeouts set on Db.
        DA.SelectCommand.CommandTimeout = 180
        DA.Fill(DS)
        CreaDataTable = DS.Tables(0)

    End Function

End Module
