Imports ADODB

''' <summary>
''' Correction dialog, shown modally (Mago.ShowDialog() then Mago.Close()) in the mode set in
''' TipoCorrMAGO by the caller:
'''  1  FrmCheckScritture.ListView2, selected XX_Actual rows: Gruppo, Commessa, Riga of each.
'''  2  FrmCashFlow.ListView1, the selected "Primanota" row (XX_Actual): Gruppo, Commessa, Riga.
'''  3  FrmAcconti.ListView2, the selected AA_Acconti row: edit it.
'''  4  FrmAcconti.ListView1, the selected company: new AA_Acconti row.
'''  5  VoceElenco, the XX_PartiteAcconti row picked in FrmMDI "Verifica ACCONTI": new AA_Acconti
'''     row for that open item (IdPartita = IdPartite), so it leaves that list.
''' 13  FrmRegFineMese.ListView2, the selected AA_RegFineMese row: edit it.
''' 14  FrmRegFineMese.ListView1, the selected company: new AA_RegFineMese row.
''' The callers' lists are filled by riempio_elenco, whose column headers are the field names; the
''' values are read by those names. An edited row is found again by the key its caller deletes it
''' with (Azienda, Gruppo, Commessa, IdAcconto/Id, PrevistoSaldo). AA_Acconti/AA_RegFineMese
''' always get Gruppo, Commessa, Riga, PrevistoSaldo, Importo, IdPartita; CliFor, RagSoCliFor and
''' Note only when the table has them.
''' </summary>
Public Class Mago

    Private Lista As ListView                      ' the caller's list (modes 1, 2, 3, 13)
    Private Righe As New List(Of ListViewItem)     ' the rows being corrected (modes 1, 2)
    Private Chiave As New Dictionary(Of String, String)   ' the edited row's original key (modes 3, 13)
    Private Tabella As String = ""                 ' AA_Acconti or AA_RegFineMese (modes 3-5, 13, 14)
    Private ColonnaId As String = ""               ' IdAcconto or Id
    Private Colonne As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)   ' columns of Tabella
    Private Nuovo As Boolean = False               ' modes 4, 5, 14 insert a row

    Private Sub Mago_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Pronto As Boolean
        Try
            Select Case TipoCorrMAGO
                Case 1
                    Me.Text = "Correzione scritture di primanota"
                    Pronto = PreparaScritture(FrmCheckScritture.ListView2)
                Case 2
                    Me.Text = "Correzione scrittura di primanota"
                    Pronto = PreparaScritture(FrmCashFlow.ListView1)
                Case 3
                    Me.Text = "Modifica acconto"
                    Pronto = PreparaRiga(FrmAcconti.ListView2, "AA_Acconti", "IdAcconto")
                Case 4
                    Me.Text = "Nuovo acconto"
                    Pronto = PreparaNuovo(FrmAcconti.ListView1, "AA_Acconti", "IdAcconto")
                Case 5
                    Me.Text = "Acconto da partita aperta"
                    Pronto = PreparaDaPartita()
                Case 13
                    Me.Text = "Modifica registrazione di fine mese"
                    Pronto = PreparaRiga(FrmRegFineMese.ListView2, "AA_RegFineMese", "Id")
                Case 14
                    Me.Text = "Nuova registrazione di fine mese"
                    Pronto = PreparaNuovo(FrmRegFineMese.ListView1, "AA_RegFineMese", "Id")
                Case Else
                    MsgBox("Tipo di correzione non previsto (" & TipoCorrMAGO & ").", MsgBoxStyle.Exclamation, "Correzione")
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
            Pronto = False
        End Try

        If Not Pronto Then
            ' The form is already being shown modally: it closes once its message loop runs.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            Exit Sub
        End If
        Disponi()
    End Sub

#Region "Preparazione"

    ''' <summary>Modes 1 and 2: the selected XX_Actual rows of the caller's list.</summary>
    Private Function PreparaScritture(ByVal Lv As ListView) As Boolean
        Lista = Lv
        For Each Elemento As ListViewItem In Lv.SelectedItems
            Righe.Add(Elemento)
        Next
        If Righe.Count = 0 Then
            MsgBox("Selezionare le scritture da correggere.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        For Each Nome As String In New String() {"Azienda", "Gruppo", "Commessa", "Riga", "IdMov", "RigaMov"}
            If Colonna(Nome) < 0 Then
                MsgBox("Nell'elenco manca la colonna " & Nome & ".", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
        Next
        Dim Primo As ListViewItem = Righe(0)
        TxtAzienda.Text = Testo(Primo, "Azienda")
        TxtGruppo.Text = Testo(Primo, "Gruppo")
        TxtCommessa.Text = Testo(Primo, "Commessa")
        TxtRiga.Text = Testo(Primo, "Riga")
        If Righe.Count = 1 Then
            LblInfo.Text = Testo(Primo, "Descri") & vbCrLf & "Movimento " & Testo(Primo, "IdMov") & " riga " & Testo(Primo, "RigaMov") & " - importo " & Testo(Primo, "Importo")
        Else
            LblInfo.Text = Righe.Count & " scritture selezionate: i valori indicati sono assegnati a tutte."
        End If
        Return True
    End Function

    ''' <summary>Modes 3 and 13: the selected row of AA_Acconti / AA_RegFineMese.</summary>
    Private Function PreparaRiga(ByVal Lv As ListView, ByVal NomeTabella As String, ByVal Id As String) As Boolean
        Lista = Lv
        ImpostaTabella(NomeTabella, Id)
        If Lv.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la riga da modificare.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        Dim Elemento As ListViewItem = Lv.SelectedItems(0)
        For Each Nome As String In New String() {"Azienda", "Gruppo", "Commessa", Id, "PrevistoSaldo"}
            If Colonna(Nome) < 0 Then
                MsgBox("Nell'elenco manca la colonna " & Nome & ".", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
            Chiave(Nome) = Testo(Elemento, Nome)
        Next
        TxtAzienda.Text = Chiave("Azienda")
        TxtGruppo.Text = Chiave("Gruppo")
        TxtCommessa.Text = Chiave("Commessa")
        TxtPrevisto.Text = Chiave("PrevistoSaldo")
        TxtRiga.Text = Testo(Elemento, "Riga")
        TxtImporto.Text = Testo(Elemento, "Importo")
        TxtIdPartita.Text = Testo(Elemento, "IdPartita")
        TxtCliFor.Text = Testo(Elemento, "CliFor")
        TxtRagSoc.Text = Testo(Elemento, "RagSoCliFor")
        TxtNote.Text = Testo(Elemento, "Note")
        Return True
    End Function

    ''' <summary>Modes 4 and 14: a new row for the company selected in the caller's first list.</summary>
    Private Function PreparaNuovo(ByVal LvAziende As ListView, ByVal NomeTabella As String, ByVal Id As String) As Boolean
        ImpostaTabella(NomeTabella, Id)
        Nuovo = True
        If LvAziende.SelectedItems.Count = 0 Then
            MsgBox("Selezionare prima un'azienda.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        TxtAzienda.Text = Trim(LvAziende.SelectedItems(0).SubItems(1).Text)
        TxtPrevisto.Text = Format(Today, "yyyyMM")
        TxtRiga.Text = "0"
        TxtImporto.Text = "0"
        TxtIdPartita.Text = "0"
        Return True
    End Function

    ''' <summary>
    ''' Mode 5: the XX_PartiteAcconti row picked in the list, VoceElenco(0) = Azienda and
    ''' VoceElenco(1) = IdPartite (the table's first two columns), read again from the table.
    ''' </summary>
    Private Function PreparaDaPartita() As Boolean
        ImpostaTabella("AA_Acconti", "IdAcconto")
        Nuovo = True
        If Trim(VoceElenco(0)) = "" Or Not IsNumeric(Trim(VoceElenco(1))) Then
            MsgBox("Nessuna partita selezionata.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        Dim Rs As ADODB.Recordset = ApriConParametri("Select * from XX_PartiteAcconti where Azienda = ? and IdPartite = ?", Trim(VoceElenco(0)), CDbl(Trim(VoceElenco(1))))
        If Rs.EOF Then
            Rs.Close()
            MsgBox("La partita " & Trim(VoceElenco(1)) & " non è più presente.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        TxtAzienda.Text = Trim(CStr(ValoreCampo(Rs, "Azienda", "")))
        TxtGruppo.Text = Trim(CStr(ValoreCampo(Rs, "Gruppo", "")))
        TxtCommessa.Text = Trim(CStr(ValoreCampo(Rs, "Commessa", "")))
        TxtRiga.Text = CStr(ValoreCampo(Rs, "Riga", 0))
        TxtImporto.Text = Format(CDbl(ValoreCampo(Rs, "Importo", 0)), "0.00")
        TxtIdPartita.Text = CStr(ValoreCampo(Rs, "IdPartite", 0))
        TxtCliFor.Text = Trim(CStr(ValoreCampo(Rs, "CliFor", "")))
        TxtRagSoc.Text = Trim(CStr(ValoreCampo(Rs, "RagSoCliFor", "")))
        TxtNote.Text = Trim(CStr(ValoreCampo(Rs, "Note", "")))
        Dim Scadenza As Object = ValoreCampo(Rs, "Scadenza", Nothing)
        If Scadenza IsNot Nothing Then TxtPrevisto.Text = Format(CDate(Scadenza), "yyyyMM")
        LblInfo.Text = "Partita " & TxtIdPartita.Text & " - " & TxtCliFor.Text & " " & TxtRagSoc.Text & vbCrLf &
                       "Scadenza " & If(Scadenza Is Nothing, "-", Format(CDate(Scadenza), "dd/MM/yyyy")) & " - importo " & TxtImporto.Text
        Rs.Close()
        TxtIdPartita.ReadOnly = True
        Return True
    End Function

    ''' <summary>The table of modes 3-5, 13, 14 and the columns it has.</summary>
    Private Sub ImpostaTabella(ByVal NomeTabella As String, ByVal Id As String)
        Tabella = NomeTabella
        ColonnaId = Id
        Dim Rs As ADODB.Recordset = ApriConParametri("Select * from " & Tabella & " where 1 = 0")
        For I As Integer = 0 To Rs.Fields.Count - 1
            Colonne.Add(Rs.Fields(I).Name)
        Next
        Rs.Close()
    End Sub

#End Region

#Region "Registrazione"

    Private Sub CmdRegistra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRegistra.Click
        If Not CampiValidi() Then Exit Sub
        Dim Fatto As Boolean
        Try
            Db.BeginTrans()
            If Tabella = "" Then
                SalvaScritture()
            ElseIf Nuovo Then
                InserisciRiga()
            Else
                AggiornaRiga()
            End If
            Db.CommitTrans()
            Fatto = True
        Catch ex As Exception
            Try
                Db.RollbackTrans()
            Catch
            End Try
            MsgBox("Registrazione non eseguita: " & ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
        If Not Fatto Then Exit Sub

        If Tabella = "" Then
            ' The caller's list shows the new values at once (FrmCashFlow does not reload it).
            For Each Elemento As ListViewItem In Righe
                Elemento.SubItems(Colonna("Gruppo")).Text = Trim(TxtGruppo.Text)
                Elemento.SubItems(Colonna("Commessa")).Text = Trim(TxtCommessa.Text)
                Elemento.SubItems(Colonna("Riga")).Text = CStr(CInt(TxtRiga.Text))
            Next
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>Modes 1, 2: UPDATE XX_Actual for each row (and the bank movement for BC companies).</summary>
    Private Sub SalvaScritture()
        Dim Riga As Integer = CInt(TxtRiga.Text)
        Dim AziendeBC As New Dictionary(Of String, Boolean)
        For Each Elemento As ListViewItem In Righe
            Dim Azienda As String = Testo(Elemento, "Azienda")
            Dim Sql As String = "Update XX_Actual set Gruppo = ?, Commessa = ?, Riga = ? where Azienda = ?"
            Dim Valori As New List(Of Object)
            Valori.Add(Trim(TxtGruppo.Text))
            Valori.Add(Trim(TxtCommessa.Text))
            Valori.Add(Riga)
            Valori.Add(Azienda)
            ' The row as listed: its movement, line and bank record, and its present values.
            AggiungiChiave(Sql, Valori, "IdMov", Testo(Elemento, "IdMov"), True)
            AggiungiChiave(Sql, Valori, "RigaMov", Testo(Elemento, "RigaMov"), True)
            If Colonna("IdRec") >= 0 Then AggiungiChiave(Sql, Valori, "IdRec", Testo(Elemento, "IdRec"), True)
            AggiungiChiave(Sql, Valori, "Gruppo", Testo(Elemento, "Gruppo"), False)
            AggiungiChiave(Sql, Valori, "Commessa", Testo(Elemento, "Commessa"), False)
            AggiungiChiave(Sql, Valori, "Riga", Testo(Elemento, "Riga"), True)
            EseguiConParametri(Sql, Valori.ToArray())

            ' For BC companies the XX_Actual row copies a bank movement (IdRec = BC_MovimentiBanca.Id),
            ' which must keep the same Riga (as FrmCashFlow.ListView1_DoubleClick does).
            Dim IdRec As String = Testo(Elemento, "IdRec")
            If IsNumeric(IdRec) AndAlso Val(IdRec) <> 0 Then
                If Not AziendeBC.ContainsKey(Azienda) Then
                    Dim Rs As ADODB.Recordset = ApriConParametri("Select BC from AA_Aziende where Codice = ?", Azienda)
                    AziendeBC(Azienda) = (Not Rs.EOF) AndAlso Val(ValoreCampo(Rs, "BC", 0)) = 1
                    Rs.Close()
                End If
                If AziendeBC(Azienda) Then
                    EseguiConParametri("Update BC_MovimentiBanca set Riga = ? where Id = ?", Riga, CDbl(IdRec))
                End If
            End If
        Next
    End Sub

    ''' <summary>Modes 3, 13: UPDATE the row found by the callers' delete key.</summary>
    Private Sub AggiornaRiga()
        Dim Nomi As New List(Of String)
        Dim Valori As New List(Of Object)
        ValoriRiga(Nomi, Valori)
        Dim Sql As String = "Update " & Tabella & " set " & String.Join(" = ?, ", Nomi) & " = ? where Azienda = ?"
        Valori.Add(Chiave("Azienda"))
        AggiungiChiave(Sql, Valori, "Gruppo", Chiave("Gruppo"), False)
        AggiungiChiave(Sql, Valori, "Commessa", Chiave("Commessa"), False)
        AggiungiChiave(Sql, Valori, ColonnaId, Chiave(ColonnaId), True)
        AggiungiChiave(Sql, Valori, "PrevistoSaldo", Chiave("PrevistoSaldo"), True)
        If EseguiConParametri(Sql, Valori.ToArray()) = 0 Then
            Throw New ApplicationException("la riga non è più presente in " & Tabella & ".")
        End If
    End Sub

    ''' <summary>Modes 4, 5, 14: INSERT a row with the next IdAcconto / Id.</summary>
    Private Sub InserisciRiga()
        Dim Rs As ADODB.Recordset = ApriConParametri("Select Max(" & ColonnaId & ") as Ultimo from " & Tabella)
        Dim NuovoId As Integer = CInt(Val(ValoreCampo(Rs, "Ultimo", 0))) + 1
        Rs.Close()
        Dim Nomi As New List(Of String)
        Dim Valori As New List(Of Object)
        ValoriRiga(Nomi, Valori)
        Nomi.Add("Azienda") : Valori.Add(Trim(TxtAzienda.Text))
        Nomi.Add(ColonnaId) : Valori.Add(NuovoId)
        Dim Segni As String = String.Join(", ", Enumerable.Repeat("?", Valori.Count))
        EseguiConParametri("Insert into " & Tabella & " (" & String.Join(", ", Nomi) & ") Values (" & Segni & ")", Valori.ToArray())
    End Sub

    ''' <summary>The edited columns of AA_Acconti / AA_RegFineMese and their values.</summary>
    Private Sub ValoriRiga(ByVal Nomi As List(Of String), ByVal Valori As List(Of Object))
        Nomi.AddRange(New String() {"Gruppo", "Commessa", "Riga", "PrevistoSaldo", "Importo", "IdPartita"})
        Valori.AddRange(New Object() {Trim(TxtGruppo.Text), Trim(TxtCommessa.Text), CInt(TxtRiga.Text), CInt(TxtPrevisto.Text),
                                      LeggiImporto(TxtImporto.Text), CInt(Val(TxtIdPartita.Text))})
        If Colonne.Contains("CliFor") Then Nomi.Add("CliFor") : Valori.Add(Trim(TxtCliFor.Text))
        If Colonne.Contains("RagSoCliFor") Then Nomi.Add("RagSoCliFor") : Valori.Add(Trim(TxtRagSoc.Text))
        If Colonne.Contains("Note") Then Nomi.Add("Note") : Valori.Add(Trim(TxtNote.Text))
    End Sub

    ''' <summary>
    ''' Adds "and Colonna = ?" for a value read from a list. An empty value stands for NULL (shown
    ''' as a blank by riempio_elenco), or for '' in a text column.
    ''' </summary>
    Private Sub AggiungiChiave(ByRef Sql As String, ByVal Valori As List(Of Object), ByVal Nome As String, ByVal Valore As String, ByVal Numerico As Boolean)
        If Valore = "" Then
            If Numerico Then
                Sql = Sql & " and " & Nome & " Is Null"
            Else
                Sql = Sql & " and (" & Nome & " = '' or " & Nome & " Is Null)"
            End If
        Else
            Sql = Sql & " and " & Nome & " = ?"
            If Numerico Then Valori.Add(LeggiImporto(Valore)) Else Valori.Add(Valore)
        End If
    End Sub

    Private Function CampiValidi() As Boolean
        Dim Errore As String = ""
        If Not IsNumeric(TxtRiga.Text) OrElse Val(TxtRiga.Text) < 0 OrElse Val(TxtRiga.Text) <> Int(Val(TxtRiga.Text)) Then
            Errore = "La riga deve essere un numero intero."
        ElseIf Tabella = "" And (Trim(TxtGruppo.Text) = "" Or Val(TxtRiga.Text) = 0) Then
            Errore = "Indicare il gruppo e una riga diversa da zero."
        ElseIf Tabella <> "" AndAlso Not (Trim(TxtPrevisto.Text) Like "######" AndAlso Val(Mid(TxtPrevisto.Text, 5, 2)) >= 1 AndAlso Val(Mid(TxtPrevisto.Text, 5, 2)) <= 12) Then
            Errore = "Il previsto saldo va indicato come anno e mese (aaaamm)."
        ElseIf Tabella <> "" AndAlso Not IsNumeric(TxtImporto.Text) Then
            Errore = "L'importo non è un numero."
        ElseIf Tabella <> "" AndAlso Trim(TxtIdPartita.Text) <> "" AndAlso Not IsNumeric(TxtIdPartita.Text) Then
            Errore = "L'id della partita non è un numero."
        End If
        If Errore = "" Then Return True
        MsgBox(Errore, MsgBoxStyle.Exclamation, Me.Text)
        Return False
    End Function

    Private Sub CmdRinuncia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRinuncia.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

#Region "Utilità"

    ''' <summary>Index of the caller's list column headed Nome (the field name), or -1.</summary>
    Private Function Colonna(ByVal Nome As String) As Integer
        If Lista Is Nothing Then Return -1
        For I As Integer = 0 To Lista.Columns.Count - 1
            If String.Compare(Trim(Lista.Columns(I).Text), Nome, True) = 0 Then Return I
        Next
        Return -1
    End Function

    ''' <summary>The trimmed text of the row's cell under column Nome ("" if missing).</summary>
    Private Function Testo(ByVal Elemento As ListViewItem, ByVal Nome As String) As String
        Dim I As Integer = Colonna(Nome)
        If I < 0 OrElse I >= Elemento.SubItems.Count Then Return ""
        Return Trim(Elemento.SubItems(I).Text)
    End Function

    ''' <summary>A number typed or listed with either decimal separator.</summary>
    Private Function LeggiImporto(ByVal S As String) As Double
        Dim Separatore As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        S = Trim(S)
        If Separatore = "," And S.Contains(".") And Not S.Contains(",") Then S = S.Replace(".", ",")
        If Separatore = "." And S.Contains(",") And Not S.Contains(".") Then S = S.Replace(",", ".")
        Return CDbl(S)
    End Function

    ''' <summary>
    ''' Shows the fields of the mode, stacked under the information label, and sizes the form:
    ''' Gruppo, Commessa, Riga always; the forecast fields for AA_Acconti/AA_RegFineMese, with
    ''' CliFor, RagSoCliFor and Note when the table has them.
    ''' </summary>
    Private Sub Disponi()
        Dim Y As Integer = 12
        LblInfo.Visible = (LblInfo.Text <> "")
        If LblInfo.Text <> "" Then
            LblInfo.Top = Y
            Y = Y + LblInfo.Height + 8
        End If
        Dim Previsione As Boolean = (Tabella <> "")
        Dim Campi() As Control = {LblAzienda, TxtAzienda, LblGruppo, TxtGruppo, LblCommessa, TxtCommessa, LblRiga, TxtRiga,
                                  LblPrevisto, TxtPrevisto, LblImporto, TxtImporto, LblCliFor, TxtCliFor, LblRagSoc, TxtRagSoc,
                                  LblNote, TxtNote, LblIdPartita, TxtIdPartita}
        Dim Mostra() As Boolean = {True, True, True, True, Previsione, Previsione, Colonne.Contains("CliFor"),
                                   Colonne.Contains("RagSoCliFor"), Colonne.Contains("Note"), Previsione}
        Dim Ordine As Integer = 0
        For I As Integer = 0 To Mostra.Length - 1
            ' Control.Visible reads False until the form is shown, so the choice is kept here.
            Campi(2 * I).Visible = Mostra(I)
            Campi(2 * I + 1).Visible = Mostra(I)
            If Mostra(I) Then
                Campi(2 * I).Top = Y + 3
                Campi(2 * I + 1).Top = Y
                Campi(2 * I + 1).TabIndex = Ordine
                Ordine = Ordine + 1
                Y = Y + 28
            End If
        Next
        CmdRegistra.Top = Y + 10
        CmdRinuncia.Top = Y + 10
        CmdRegistra.TabIndex = Ordine
        CmdRinuncia.TabIndex = Ordine + 1
        Me.ClientSize = New Size(Me.ClientSize.Width, CmdRinuncia.Bottom + 12)
    End Sub

#End Region

End Class
