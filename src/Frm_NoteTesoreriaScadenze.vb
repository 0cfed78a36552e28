' Edits the treasury note held in the shared NoteTesoreriaTesto, NoteTesoreriaTipologia and
' NoteTesoreriaRamo values. On load it fills the tipologia list from SC_TipologiaPolizze and
' selects the stored code. It then fills the ramo list from SC_RamiAssicurazioni for the chosen
' tipologia and selects the stored ramo. Changing the tipologia reloads the ramo list, and
' Registra writes the three values back.
Imports System.Data.SqlClient
Imports ADODB
Public Class Frm_NoteTesoreriaScadenze

    Private Sub CmdRegistra_Click(sender As Object, e As EventArgs) Handles CmdRegistra.Click
        NoteTesoreriaTesto = Me.TextBoxNote.Text
        ' Keeps only the first character of the "Codice - Descrizione" entry, none when no
        ' tipologia is chosen.
        NoteTesoreriaTipologia = Strings.Left(Me.ComboBox2.Text, 1)
        NoteTesoreriaRamo = Me.ComboBox1.Text
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing, so the shared values keep what they held before the form opened.
    ''' </summary>
    Private Sub CmdRinuncia_Click(sender As Object, e As EventArgs) Handles CmdRinuncia.Click
        Me.Close()
    End Sub

    Private Sub Frm_NoteTesoreriaScadenze_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Riga As Integer

        Me.TextBoxNote.Text = NoteTesoreriaTesto

        Dim Tabella As New ADODB.Recordset

        ' Starting at -1 makes Riga the zero-based index of the item just added, so the first row
        ' selects index 0.
        Riga = -1
        Tabella.Open("Select * from SC_TipologiaPolizze order By Sequenza", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not Tabella.EOF

            Riga = Riga + 1
            Me.ComboBox2.Items.Add(Tabella.Fields("Codice").Value & " - " & Tabella.Fields("Descrizione").Value)
            If NoteTesoreriaTipologia <> "" Then
                If Tabella.Fields("Codice").Value = NoteTesoreriaTipologia Then
                    Me.ComboBox2.SelectedIndex = Riga
                End If
            End If
            Tabella.MoveNext()
        Loop
        Tabella.Close()

        ' The ramo list stays disabled unless a tipologia ended up selected.
        Me.ComboBox1.Enabled = False
        Riga = 0
        If ComboBox2.Text <> "" Then
            ' Setting ComboBox2.SelectedIndex above already ran ComboBox2_SelectedIndexChanged,
            ' which filled this list, so it is cleared before reloading.
            Me.ComboBox1.Items.Clear()
            ' Filters on the first character of the "Codice - Descrizione" text, doubling any
            ' quote.
            Tabella.Open("Select * from SC_RamiAssicurazioni where Tipologia = '" & Replace(Me.ComboBox2.Text.Substring(0, 1), "'", "''") & "' order By Ramo", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While Not Tabella.EOF

                Riga = Riga + 1
                Me.ComboBox1.Items.Add(Tabella.Fields("Ramo").Value)
                If NoteTesoreriaTipologia <> "" Then
                    If Tabella.Fields("Ramo").Value = NoteTesoreriaRamo Then
                        ' Riga starts at 0 here, so the third row gives Riga 3 and index 2.
                        Me.ComboBox1.SelectedIndex = Riga - 1
                    End If
                End If
                Tabella.MoveNext()
            Loop
            Tabella.Close()
            Me.ComboBox1.Enabled = True
        End If
    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim Riga As Integer

        Riga = -1
        Dim Tabella As New ADODB.Recordset
        If ComboBox2.Text <> "" Then
            Me.ComboBox1.Items.Clear()
            Tabella.Open("Select * from SC_RamiAssicurazioni where Tipologia = '" & Replace(Me.ComboBox2.Text.Substring(0, 1), "'", "''") & "' order By Ramo", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While Not Tabella.EOF

                Riga = Riga + 1
                Me.ComboBox1.Items.Add(Tabella.Fields("Ramo").Value)
                ' The stored ramo is selected again only if it appears under the newly chosen
                ' tipologia.
                If NoteTesoreriaTipologia <> "" Then
                    If Tabella.Fields("Ramo").Value = NoteTesoreriaRamo Then
                        Me.ComboBox1.SelectedIndex = Riga
                    End If
                End If
                Tabella.MoveNext()
            Loop
            Tabella.Close()
        End If
        Me.ComboBox1.Enabled = True

    End Sub
End Class
