' Fills a WinForms ListView from query results held in module-wide state, either the recordset
' RSElenco (read forward with EOF and MoveNext) or a DataTable built from QryElenco. Each fill
' clears the list, adds a placeholder column 0, one column per field and trailing spacer columns,
' then adds one row per record, each value going into a sub-item. During the fill the wait form
' Frm_Attesa shows a running row count. Adatta_ListView then autosizes the columns through
' SendMessage, re-enables the list and, for a form named FRMELENCO, resizes that form.
' Colora_ListView stripes alternate rows, and Adatta_ListView reads RSElenco's field count
' whichever fill routine called it.
Imports System.Runtime.InteropServices
Imports ADODB
Imports ADODB.DataTypeEnum
Imports System.Data.SqlClient
Module Mod_ListView

    ''' <summary>
    ''' LVM_SETCOLUMNWIDTH is list-view message base &amp;H1000 plus 30, that is &amp;H101E;
    ''' LVSCW_AUTOSIZE_USEHEADER (-2) makes the control size a column to fit both its header text
    ''' and its contents.
    ''' </summary>
    Public Const LVM_FIRST As Long = &H1000
    Public Const LVM_SETCOLUMNWIDTH As Long = LVM_FIRST + 30
    Public Const LVSCW_AUTOSIZE_USEHEADER = -2


    ''' <summary>
    ''' ANSI SendMessage from user32; here wParam carries the column index and lParam the width or
    ''' autosize code.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Rebuilds griglia from RSElenco, which must already be open on its first record and is left
    ''' at EOF. The list is hidden and disabled while rows are added, then Adatta_ListView
    ''' re-enables it and sizes the columns and form.
    ''' </summary>
    Public Sub riempio_elenco(ByVal Frm As System.Windows.Forms.Form, ByVal campo As String, ByVal griglia As System.Windows.Forms.ListView, ByVal titolo As String, ByVal larg As Long, ByVal alt As Long, ByVal checkbox As Boolean, Optional ByVal ProgressBar As ProgressBar = Nothing, Optional ByVal FontSize As Integer = 0, Optional ByVal Migliaia As Boolean = False)
        '*** QRYELENCO deve essere valorizzata

        Frm_Attesa.Show()
        ' Lets the wait form paint before the fill keeps the UI thread busy.
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        ' The Excel hint is appended only when QryElenco is non-empty, and the title is applied
        ' only to a form whose name is FRMELENCO in any letter case.
        If QryElenco <> "" Then
            titolo = titolo & " - F5: Esporta a Excel"
        End If

        If UCase(Frm.Name) = "FRMELENCO" Then Frm.Text = titolo

        Dim contaBarra As Long = 0

        ' Stays disabled until Adatta_ListView sets Enabled back to True.
        griglia.Enabled = False
        griglia.Items.Clear()
        griglia.Columns.Clear()
        griglia.Sorting = False
        griglia.CheckBoxes = checkbox

        If FontSize = 0 Then FontSize = CInt(griglia.Font.Size)

        Dim App As System.Windows.Forms.ListView

        With griglia
            App = griglia
            App.Visible = False
            If checkbox = True Then
                ' Column 0 is a placeholder whose item text is always empty: 22 pixels wide to
                ' hold the check box, otherwise 0 so it is invisible. Field data therefore starts
                ' at sub-item 1.
                App.Columns.Add("", 22, HorizontalAlignment.Center)
            Else
                App.Columns.Add("", 0, HorizontalAlignment.Center)
            End If
            Dim Allinea

            For i = 0 To RSElenco.Fields.Count - 1
                Allinea = HorizontalAlignment.Left
                ' Only these four ADO numeric types are right-aligned; every other type, including
                ' dates, stays left-aligned.
                If RSElenco.Fields(i).Type = adDouble Or RSElenco.Fields(i).Type = adNumeric Or RSElenco.Fields(i).Type = adInteger Or RSElenco.Fields(i).Type = adSmallInt Then Allinea = HorizontalAlignment.Right
                ' Stored at i + 1 so the index matches the ListView column, which is shifted by
                ' the placeholder column.
                tipoColonnaListView(i + 1) = RSElenco.Fields(i).Type
                App.Columns.Add(RSElenco.Fields(i).Name, 100, Allinea)
            Next i

            'colonna di spacer'
            App.Columns.Add(" ", 1000, HorizontalAlignment.Center)

            Dim cont As Integer = 0
            Dim colonne As Integer = RSElenco.Fields.Count
            Dim Riga As System.Windows.Forms.ListViewItem = Nothing
            Dim sValore As String
            ' Each field's type is read once here, so the row loop below does not query it per
            ' cell.
            Dim tipores(colonne - 1) As Integer
            For i = 0 To colonne - 1
                tipores(i) = RSElenco.Fields(i).Type
            Next
            Do Until RSElenco.EOF
                cont = cont + 1
                ' True only for multiples of 5, so the label repaints every fifth row: cont = 10
                ' gives Int(2) * 5 = 10, while cont = 7 gives Int(1.4) * 5 = 5.
                If Int(cont / 5) * 5 = cont Then
                    Frm_Attesa.Label1.Text = cont
                    Application.DoEvents()
                End If

                'crea riga'
                Riga = App.Items.Add("", -1)

                For i = 0 To colonne - 1

                    'precarica colonne da visualizzare'
                    If IsDBNull(RSElenco.Fields(i).Value) Then
                        ' A database null is shown as a single space.
                        sValore = " "
                    Else
                        'riempie colonna '
                        Select Case tipores(i)
                            ' Only adNumeric gets number formatting. With Migliaia set, 1234.5
                            ' becomes 1,234.50 (separators follow the current culture); otherwise
                            ' the empty format gives the general form.
                            Case adNumeric
                                If Migliaia = False Then
                                    sValore = Strings.Format(RSElenco.Fields(i).Value, "")
                                Else
                                    sValore = Strings.Format(RSElenco.Fields(i).Value, "#,##0.00")
                                End If
                            Case Else
                                ' Trim converts the value to a String and drops leading and
                                ' trailing blanks.
                                sValore = Trim(RSElenco.Fields(i).Value)
                        End Select
                    End If

                    'inserisce colonna'
                    Riga.SubItems.Add(sValore)

                Next i

                ' Value grows by one per row, so the caller must set the bar's Maximum to at least
                ' the row count, or setting Value throws.
                If Not ProgressBar Is Nothing Then
                    contaBarra = contaBarra + 1
                    ProgressBar.Value = contaBarra
                    Application.DoEvents()
                End If

                RSElenco.MoveNext()

            Loop

            ' After the loop Riga is the last row added, so only that row can be tinted here, and
            ' Colora_ListView then assigns a color to every row.
            If cont > 1 Then
                Try
                    'colora di grigio i pari'
                    If cont Mod 2 = 0 Then Riga.BackColor = Color.AntiqueWhite
                Catch ex As Exception

                End Try
            End If

            Colora_ListView(griglia)

            ' Shows the exact final count, since the loop only updates the label every fifth row.
            Frm_Attesa.Label1.Text = cont
            Application.DoEvents()

            'colonna di spacer'
            App.Columns.Add(" ", 100, HorizontalAlignment.Center)

            ' Must come after the second spacer, because Adatta_ListView autosizes up to two
            ' columns before the end.
            Adatta_ListView(griglia, Frm)

            ' Details view is switched on only after all columns and rows exist.
            App.View = System.Windows.Forms.View.Details
            App.Visible = True
            ' Mono shows no headers for columns added while the list was hidden until the style changes.
            Dim Stile As ColumnHeaderStyle = App.HeaderStyle
            App.HeaderStyle = ColumnHeaderStyle.None
            App.HeaderStyle = Stile

            App = Nothing


        End With
        griglia.Focus()

        Cursor.Current = Cursors.Default
        ' The wait form is hidden and then closed, so the next fill opens it again with Show.
        Frm_Attesa.Hide()
        Frm_Attesa.Close()

    End Sub

    ''' <summary>
    ''' Same layout as riempio_elenco, but rows come from a DataTable built by
    ''' DBase.CreaDataTable(QryElenco), and column types are checked by their .NET type name.
    ''' </summary>
    Public Sub riempio_elenco_Tbl(ByVal Frm As System.Windows.Forms.Form, ByVal campo As String, ByVal griglia As System.Windows.Forms.ListView, ByVal titolo As String, ByVal larg As Long, ByVal alt As Long, ByVal checkbox As Boolean, Optional ByVal ProgressBar As ProgressBar = Nothing, Optional ByVal FontSize As Integer = 0, Optional ByVal Migliaia As Boolean = False)
        '*** QRYELENCO deve essere valorizzata

        Dim dt As DataTable = DBase.CreaDataTable(QryElenco)

        Frm_Attesa.Show()
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        If QryElenco <> "" Then
            titolo = titolo & " - F5: Esporta a Excel"
        End If

        If UCase(Frm.Name) = "FRMELENCO" Then Frm.Text = titolo

        Dim contaBarra As Long = 0

        griglia.Enabled = False
        griglia.Items.Clear()
        griglia.Columns.Clear()
        griglia.Sorting = False
        griglia.CheckBoxes = checkbox

        If FontSize = 0 Then FontSize = CInt(griglia.Font.Size)

        Dim App As System.Windows.Forms.ListView

        With griglia
            App = griglia
            App.Visible = False
            If checkbox = True Then
                App.Columns.Add("", 22, HorizontalAlignment.Center)
            Else
                App.Columns.Add("", 0, HorizontalAlignment.Center)
            End If
            Dim Allinea

            For i = 0 To dt.Columns.Count - 1
                Allinea = HorizontalAlignment.Left
                ' Compares .NET type names such as Double; the list stays left-aligned for any
                ' name not in this set.
                If dt.Columns(i).DataType.Name = "Double" Or dt.Columns(i).DataType.Name = "Numeric" Or dt.Columns(i).DataType.Name = "Integer" Or dt.Columns(i).DataType.Name = "SmallInt" Then Allinea = HorizontalAlignment.Right
                App.Columns.Add(dt.Columns(i).ColumnName, 100, Allinea)
            Next i

            'colonna di spacer'
            App.Columns.Add(" ", 1000, HorizontalAlignment.Center)

            Dim cont As Integer = 0
            Dim colonne As Integer = dt.Columns.Count
            Dim Riga As System.Windows.Forms.ListViewItem = Nothing
            Dim sValore As String
            Dim tipores(colonne - 1) As String
            For i = 0 To colonne - 1
                tipores(i) = dt.Columns(i).DataType.Name
            Next

            ' cont here is the zero-based row index, so the label updates at rows 0, 5, 10 and so
            ' on, and after the loop cont equals Rows.Count.
            For cont = 0 To dt.Rows.Count - 1

                If Int(cont / 5) * 5 = cont Then
                    Frm_Attesa.Label1.Text = cont
                    Application.DoEvents()
                End If

                'crea riga'
                Riga = App.Items.Add("", -1)

                For i = 0 To colonne - 1

                    'precarica colonne da visualizzare'
                    If IsDBNull(dt.Rows(cont)(i).ToString) Then
                        sValore = " "
                    Else
                        'riempie colonna '
                        Select Case tipores(i)
                            ' Only columns whose .NET type is Double get the Migliaia choice,
                            ' applied to the cell's text.
                            Case "Double"
                                If Migliaia = False Then
                                    sValore = Strings.Format(dt.Rows(cont)(i).ToString, "")
                                Else
                                    sValore = Strings.Format(dt.Rows(cont)(i).ToString, "#,##0.00")
                                End If
                            Case Else
                                sValore = Trim(dt.Rows(cont)(i).ToString)
                        End Select
                    End If

                    'inserisce colonna'
                    Riga.SubItems.Add(sValore)

                Next i

                If Not ProgressBar Is Nothing Then
                    contaBarra = contaBarra + 1
                    ProgressBar.Value = contaBarra
                    Application.DoEvents()
                End If
            Next cont

            ' cont is the row count here, so the test depends on whether that count is even.
            If cont > 1 Then
                Try
                    'colora di grigio i pari'
                    If cont Mod 2 = 0 Then Riga.BackColor = Color.AntiqueWhite
                Catch ex As Exception

                End Try
            End If

            Colora_ListView(griglia)

            Frm_Attesa.Label1.Text = cont
            Application.DoEvents()

            'colonna di spacer'
            App.Columns.Add(" ", 100, HorizontalAlignment.Center)

            ' Adatta_ListView takes its loop bound from RSElenco.Fields.Count, so RSElenco must
            ' still hold a recordset with no more fields than this table when this variant runs.
            Adatta_ListView(griglia, Frm)

            App.View = System.Windows.Forms.View.Details
            App.Visible = True

            App = Nothing


        End With
        griglia.Focus()

        Cursor.Current = Cursors.Default
        Frm_Attesa.Hide()
        Frm_Attesa.Close()

    End Sub

    ''' <summary>
    ''' Fills griglia from RSElenco while the list stays visible, with Details view set first. The
    ''' label updates on every row, each row's field type is read per cell, and no striping is
    ''' applied.
    ''' </summary>
    Public Sub riempio_elenco_fisso_X(ByVal Frm As System.Windows.Forms.Form, ByVal campo As String, ByVal griglia As System.Windows.Forms.ListView, ByVal titolo As String, ByVal larg As Long, ByVal alt As Long, ByVal checkbox As Boolean, Optional ByVal ProgressBar As ProgressBar = Nothing, Optional ByVal FontSize As Integer = 0, Optional ByVal Migliaia As Boolean = False)
        'larg e alt sono la larghezza e l'altezza della form abbinata alla griglia'
        'QRYELENCO deve essere valorizzata 

        Frm_Attesa.Show()
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        If QryElenco <> "" Then
            titolo = titolo & " - F5: Esporta a Excel"
        End If


        If UCase(Frm.Name) = "FRMELENCO" Then Frm.Text = titolo

        Dim contaBarra As Long = 0


        griglia.Enabled = False
        griglia.Items.Clear()
        griglia.Columns.Clear()
        griglia.Sorting = False
        griglia.CheckBoxes = checkbox

        If FontSize = 0 Then FontSize = griglia.Font.Size

        With griglia
            .View = View.Details

            If checkbox = True Then
                .Columns.Add("", 22, HorizontalAlignment.Center)
            Else
                .Columns.Add("", 0, HorizontalAlignment.Center)
            End If
            Dim Allinea

            For i = 0 To RSElenco.Fields.Count - 1
                Allinea = HorizontalAlignment.Left
                If RSElenco.Fields(i).Type = adDouble Or RSElenco.Fields(i).Type = adNumeric Or RSElenco.Fields(i).Type = adInteger Or RSElenco.Fields(i).Type = adSmallInt Then Allinea = HorizontalAlignment.Right
                tipoColonnaListView(i + 1) = RSElenco.Fields(i).Type
                .Columns.Add(RSElenco.Fields(i).Name, 100, Allinea)
            Next i

            'colonna di spacer'
            .Columns.Add(" ", 1000, HorizontalAlignment.Center)


            Dim cont As Integer = 0
            Dim Riga As System.Windows.Forms.ListViewItem = Nothing
            Dim sValore As String

            Do Until RSElenco.EOF

                cont = cont + 1


                ' Unlike the other variants, the label and DoEvents run on every row.
                Frm_Attesa.Label1.Text = cont
                Application.DoEvents()

                'crea riga'
                Riga = .Items.Add("", cont)

                For i = 0 To RSElenco.Fields.Count - 1
                    'precarica colonne da visualizzare'
                    If IsDBNull(RSElenco.Fields(i).Value) Then
                        sValore = " "
                    Else
                        'riempie colonna '
                        Select Case RSElenco.Fields(i).Type
                            Case adNumeric
                                If Migliaia = False Then
                                    sValore = Strings.Format(RSElenco.Fields(i).Value, "")
                                Else
                                    sValore = Strings.Format(RSElenco.Fields(i).Value, "#,##0.00")
                                End If
                            Case Else
                                sValore = Trim(RSElenco.Fields(i).Value)
                        End Select
                    End If

                    'inserisce colonna'
                    Riga.SubItems.Add(sValore)
                Next i


                ' The bar advances without DoEvents, so it repaints only when the label update
                ' above yields.
                If Not ProgressBar Is Nothing Then
                    contaBarra = contaBarra + 1
                    ProgressBar.Value = contaBarra
                End If

                RSElenco.MoveNext()

            Loop

            'colonna di spacer'
            .Columns.Add(" ", 100, HorizontalAlignment.Center)

            ' Columns are sized and the list re-enabled only after both spacers exist.
            Adatta_ListView(griglia, Frm)


        End With

        griglia.Focus()

        Cursor.Current = Cursors.Default
        Frm_Attesa.Hide()
        Frm_Attesa.Close()

    End Sub

    ''' <summary>
    ''' Same hidden-fill procedure as riempio_elenco, except rows get the running row number as
    ''' image index, no rows are striped and the header style is not toggled.
    ''' </summary>
    Public Sub riempio_elenco_Fisso(ByVal Frm As System.Windows.Forms.Form, ByVal campo As String, ByVal griglia As System.Windows.Forms.ListView, ByVal titolo As String, ByVal larg As Long, ByVal alt As Long, ByVal checkbox As Boolean, Optional ByVal ProgressBar As ProgressBar = Nothing, Optional ByVal FontSize As Integer = 0, Optional ByVal Migliaia As Boolean = False)
        'larg e alt sono la larghezza e l'altezza della form abbinata alla griglia'
        'QRYELENCO deve essere valorizzata 

        Frm_Attesa.Show()
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        If QryElenco <> "" Then
            titolo = titolo & " - F5: Esporta a Excel"
        End If

        If UCase(Frm.Name) = "FRMELENCO" Then Frm.Text = titolo

        Dim contaBarra As Long = 0

        griglia.Enabled = False
        griglia.Items.Clear()
        griglia.Columns.Clear()
        griglia.Sorting = False
        griglia.CheckBoxes = checkbox

        If FontSize = 0 Then FontSize = CInt(griglia.Font.Size)

        Dim App As System.Windows.Forms.ListView

        With griglia
            App = griglia
            App.Visible = False
            If checkbox = True Then
                App.Columns.Add("", 22, HorizontalAlignment.Center)
            Else
                App.Columns.Add("", 0, HorizontalAlignment.Center)
            End If
            Dim Allinea

            For i = 0 To RSElenco.Fields.Count - 1
                Allinea = HorizontalAlignment.Left
                If RSElenco.Fields(i).Type = adDouble Or RSElenco.Fields(i).Type = adNumeric Or RSElenco.Fields(i).Type = adInteger Or RSElenco.Fields(i).Type = adSmallInt Then Allinea = HorizontalAlignment.Right
                tipoColonnaListView(i + 1) = RSElenco.Fields(i).Type
                App.Columns.Add(RSElenco.Fields(i).Name, 100, Allinea)
            Next i

            'colonna di spacer'
            App.Columns.Add(" ", 1000, HorizontalAlignment.Center)

            Dim cont As Integer = 0
            Dim colonne As Integer = RSElenco.Fields.Count
            Dim Riga As System.Windows.Forms.ListViewItem
            Dim sValore As String
            'precarica il tipo per avere velocità'
            Dim tipores(colonne - 1) As Integer
            For i = 0 To colonne - 1
                tipores(i) = RSElenco.Fields(i).Type
            Next
            Do Until RSElenco.EOF

                cont = cont + 1

                If Int(cont / 5) * 5 = cont Then
                    Frm_Attesa.Label1.Text = cont
                    Application.DoEvents()
                End If

                'crea riga'
                Riga = App.Items.Add("", cont)

                For i = 0 To colonne - 1

                    'precarica colonne da visualizzare'
                    If IsDBNull(RSElenco.Fields(i).Value) Then
                        sValore = " "
                    Else
                        'riempie colonna '
                        Select Case tipores(i)
                            Case adNumeric
                                If Migliaia = False Then
                                    sValore = Strings.Format(RSElenco.Fields(i).Value, "")
                                Else
                                    sValore = Strings.Format(RSElenco.Fields(i).Value, "#,##0.00")
                                End If
                            Case Else
                                sValore = Trim(RSElenco.Fields(i).Value)
                        End Select
                    End If

                    'inserisce colonna'
                    Riga.SubItems.Add(sValore)
                Next i


                If Not ProgressBar Is Nothing Then
                    contaBarra = contaBarra + 1
                    ProgressBar.Value = contaBarra
                    Application.DoEvents()
                End If

                RSElenco.MoveNext()

            Loop

            ' Final exact count, since the loop updates only every fifth row.
            Frm_Attesa.Label1.Text = cont
            Application.DoEvents()

            'colonna di spacer'
            App.Columns.Add(" ", 100, HorizontalAlignment.Center)

            Adatta_ListView(griglia, Frm)

            App.View = System.Windows.Forms.View.Details
            App.Visible = True

            App = Nothing


        End With

        griglia.Focus()

        Cursor.Current = Cursors.Default
        Frm_Attesa.Hide()
        Frm_Attesa.Close()

    End Sub

    ''' <summary>
    ''' Zero-based odd rows get WhiteSmoke and even rows the list's own background, so rows 0, 1, 2
    ''' come out plain, grey, plain. Every row is reassigned, replacing any earlier color.
    ''' </summary>
    Public Sub Colora_ListView(ByVal griglia As ListView)
        Dim i As Integer
        For i = 0 To griglia.Items.Count - 1
            If i Mod 2 <> 0 Then
                griglia.Items.Item(i).BackColor = Color.WhiteSmoke
            Else
                griglia.Items.Item(i).BackColor = griglia.BackColor
            End If
        Next
    End Sub

    ''' <summary>
    ''' Autosizes the columns, re-enables the list and, for FRMELENCO, fits the form to the rows and
    ''' columns within the primary screen's working area. It must run after the fill has added both
    ''' trailing spacers.
    ''' </summary>
    Public Sub Adatta_ListView(ByVal griglia As ListView, ByVal frm As System.Windows.Forms.Form)
        Cursor.Current = Cursors.WaitCursor

        Dim i, apw As Integer

        ' The column count includes both trailing spacers. With 3 fields there are 6 columns
        ' (placeholder 0, fields 1 to 3, spacers 4 and 5), so columns 1 to 4 are autosized.
        For i = 1 To griglia.Columns.Count - 2
            ' Each column is sized to the wider of its header and its contents.
            Call SendMessage(griglia.Handle, LVM_SETCOLUMNWIDTH, i, LVSCW_AUTOSIZE_USEHEADER)
        Next i

        Cursor.Current = Cursors.Default

        ' Re-enables the list that the fill routines disabled.
        griglia.Enabled = True
        Dim larg As Integer = 0
        ' Runs from 0 to RSElenco.Fields.Count: the placeholder plus one column per field, never
        ' the spacers. With a 22-pixel check box column and fields autosized to 50, 60 and 70, the
        ' fields become 60, 70 and 80, and larg = 32 + 70 + 80 + 90 = 272.
        For i = 0 To RSElenco.Fields.Count
            If i <> 0 Then
                griglia.Columns(i).Width = griglia.Columns(i).Width + 10
            End If
            larg = larg + griglia.Columns(i).Width + 10
        Next i

        ' With the example above, the form width comes to 287.
        larg = larg + 15

        apw = 0
        ' Only a form named FRMELENCO, in any letter case, is resized.
        If UCase(frm.Name) = "FRMELENCO" Then

            ' 22 pixels per row plus 40: 30 rows give 30 * 22 + 40 = 700. apw is still 0 at this
            ' point.
            frm.Height = (griglia.Items.Count * 22) + apw + 40
            ' The height is capped at the working-area height minus 50, and the width then gets 16
            ' more pixels.
            If frm.Height > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - 50 Then
                frm.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - 50
                larg = larg + 16
            End If
            ' A width wider than the working area is replaced by the working-area width minus 80.
            If larg > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
                larg = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - 80
                apw = 20
            End If

            frm.Width = larg

        End If

    End Sub

End Module
