' Builds one SQL Server query that gathers every cash-flow movement for a single row of the
' cash-flow grid and shows it in ListView1. It combines, with UNION ALL, several sources for the
' current year: posted and fictitious journal entries, month-end entries, open items, adjusted
' budget rows, advances and VAT. Each source gets a Tipo label. Past months come from actual
' postings up to UltimoMeseAct, and later months come from forecast sources. All branches share
' the same Riga, FixDate snapshot, company and job filters, and write into the form-level Sql,
' RSElenco and QryElenco.
Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Table prefix used only by the Acconti branch, which reads AA_Acconti instead of a table
    ''' under the per-file PFile prefix.
    ''' </summary>
    ReadOnly PFileAA As String = "AA_"

    Private Sub VisualizzaAnaliticaTotali(Riga As Integer, Azienda As String, Commessa1 As String, Commessa2 As String, Commessa3 As String)
        Dim Mese As Integer
        Dim NuovaData As String

        ' Mese starts at the last month that has actual postings. It is moved forward below to
        ' split the months read from actuals from the months read from forecasts.
        Mese = UltimoMeseAct

        ' With plain equality these placeholders stop empty second and third job codes from
        ' matching rows whose Commessa is empty. The OR test then depends on Commessa1 alone.
        If Commessa2 = "" Then Commessa2 = "%%%%%"
        If Commessa3 = "" Then Commessa3 = "%%%%%"
        ' Single quotes are doubled so the text can sit inside the quoted SQL literals built
        ' below.
        Azienda = Replace(Azienda, "'", "''")
        Commessa1 = Replace(Commessa1, "'", "''")
        Commessa2 = Replace(Commessa2, "'", "''")
        Commessa3 = Replace(Commessa3, "'", "''")
        Dim Anno As Integer = AnnoCorrente
        ' Label4 holds the snapshot timestamp as text. The Mid calls assume the layout dd/mm/yyyy
        ' hh:mm:ss, which is reordered to yyyy-mm-dd hh:mm:ss for CONVERT with style 102.
        Dim dataString As Object = Label4.Text
        NuovaData = "CONVERT(DATETIME, '" & Mid(dataString, 7, 4) & "-" & Mid(dataString, 4, 2) & "-" & Mid(dataString, 1, 2) & " " & Mid(dataString, 12, 8) & "', 102)"

        ' Every SELECT in the union must return these 14 columns in this order. Column names come
        ' from this first SELECT, and Tipo tells the list which source each row came from.
        Sql = "SELECT Azienda, Commessa, " & PFile & "Actual.PdC, DescrizioneConto, Descri, PercIVA, Importo, Importo, IdMov, CliFor, RagSoCliFor, Null as Scadenza, DataReg, 'Primanota' as Tipo "
        ' Posted journal entries from January through the last actual month, for this grid row
        ' only.
        Sql = Sql & "FROM " & PFile & "Actual Left Join AA_PdC on " & PFile & "Actual.PdC = AA_PdC.PdC Where Riga = " & Riga & " and AnnoFin = " & Anno & " and MeseFin <= " & Mese
        Sql = Sql & " and FixDate = " & NuovaData
        ' A named company filters on equality. Otherwise all companies except those listed in
        ' EscludiAziende are included. The same pair of conditions is repeated for every source.
        If Azienda <> "" Then
            Sql = Sql & " and " & PFile & "Actual.Azienda = '" & Azienda & "' "
        Else
            Sql = Sql & " and " & PFile & "Actual.Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            Sql = Sql & " and (" & PFile & "Actual.Commessa = '" & Commessa1 & "' or " & PFile & "Actual.Commessa = '" & Commessa2 & "' or " & PFile & "Actual.Commessa = '" & Commessa3 & "')"
        End If
        Sql = Sql & "UNION ALL "
        ' Fictitious journal entries use the same period and filters as the real ones. They have
        ' no account description and no customer or supplier name.
        Sql = Sql & "SELECT Azienda, Commessa, " & PFile & "Actual_Fittizie.PdC, '' as DescrizioneConto, Descri, PercIVA, Importo, Importo, IdMov, CliFor, '' as RagSoCliFor, Null as Scadenza, DataReg, 'Primanota fittizia' as Tipo "
        Sql = Sql & "FROM " & PFile & "Actual_Fittizie Left Join AA_PdC on " & PFile & "Actual_Fittizie.PdC = AA_PdC.PdC Where Riga = " & Riga & " and AnnoFin = " & Anno & " and MeseFin <= " & Mese
        Sql = Sql & " and FixDate = " & NuovaData
        If Azienda <> "" Then
            Sql = Sql & " and " & PFile & "Actual_Fittizie.Azienda = '" & Azienda & "' "
        Else
            Sql = Sql & " and " & PFile & "Actual_Fittizie.Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            Sql = Sql & " and (" & PFile & "Actual_Fittizie.Commessa = '" & Commessa1 & "' or " & PFile & "Actual_Fittizie.Commessa = '" & Commessa2 & "' or " & PFile & "Actual_Fittizie.Commessa = '" & Commessa3 & "')"
        End If

        ' If actuals stop before the current month, the current month is filled from month-end
        ' entries and postings of that exact month. Otherwise the month after the last actual one
        ' is filled from forecast sources.
        If Not UltimoMeseAct = MeseCorrente Then

            Mese = MeseCorrente

            Sql = Sql & "UNION ALL "
            Sql = Sql & "SELECT Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Importo, '' as IdMov, CliFor, RagSoCliFor, Null as Scadenza, Null as DataReg, 'Reg.fineMese' as Tipo "
            ' PrevistoSaldo is read as text with the year in the first four characters and the
            ' month in the last two.
            Sql = Sql & "FROM " & PFile & "RegFineMese Where Riga = " & Riga & " and Left(PrevistoSaldo,4) = " & Anno & " and Right(PrevistoSaldo,2) = " & Mese & " and FixDate = " & NuovaData
            If Azienda <> "" Then
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
            End If
            Sql = Sql & "UNION ALL "
            ' Postings for exactly the current month. The id column here is IdRec, whereas the
            ' other journal branch uses IdMov.
            Sql = Sql & "SELECT Azienda, Commessa, " & PFile & "Actual.PdC, DescrizioneConto, Descri, PercIVA, Importo, Importo, IdRec, CliFor, RagSoCliFor, Null as Scadenza, DataReg, 'Primanota' as Tipo "
            Sql = Sql & "FROM " & PFile & "Actual Left Join AA_PdC on " & PFile & "Actual.PdC = AA_PdC.PdC Where Riga = " & Riga & " and AnnoFin = " & Anno & " and MeseFin = " & Mese
            Sql = Sql & " and FixDate = " & NuovaData
            If Azienda <> "" Then
                Sql = Sql & " and " & PFile & "Actual.Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and " & PFile & "Actual.Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (" & PFile & "Actual.Commessa = '" & Commessa1 & "' or " & PFile & "Actual.Commessa = '" & Commessa2 & "' or " & PFile & "Actual.Commessa = '" & Commessa3 & "')"
            End If
        Else
            ' Example: with UltimoMeseAct = MeseCorrente = 5, actuals cover months 1 to 5. This
            ' branch adds the forecast for month 6, and the forward section below starts at month
            ' 7.
            Mese = Mese + 1
            Sql = Sql & " UNION ALL "
            ' Open items falling due in that single month. Rows with Bloccata = 1 are left out.
            Sql = Sql & "SELECT Azienda, Commessa, '' as Pdc, '' as DescrizioneConto, Note as Descri, 0 as PercIVA, Importo, Cast(Importo as Decimal(15,2)) as ImportoTot, IdPartite, '' as CliFor, RagSoCliFor, Scadenza, DtaDocumento, 'Partite' as Tipo "
            Sql = Sql & "FROM " & PFile & "Partite "
            Sql = Sql & "WHERE Year(Scadenza) = " & Anno & " AND Month(Scadenza) = " & Mese & "  and Bloccata <> 1 and Riga = " & Riga & " and FixDate = " & NuovaData
            If Azienda <> "" Then
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')  "
            End If
            Sql = Sql & " UNION ALL "
            Sql = Sql & "SELECT Azienda, Commessa, '' as Pdc, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Cast(Importo as Decimal(15,2)) as ImportoTot, IdPartita, '' as CliFor, RagSoCliFor, Null as Scadenza, Null as DtaDocumento, 'Reg.fine mese' as Tipo "
            Sql = Sql & "FROM " & PFile & "RegFineMese "
            ' Month-end entries are taken for every month up to Mese, not only for Mese itself.
            Sql = Sql & "WHERE Left(PrevistoSaldo,4) = " & Anno & " and Right(PrevistoSaldo,2) <= " & Mese & " and Riga = " & Riga & " and FixDate = " & NuovaData
            If Azienda <> "" Then
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')  "
            End If

            Sql = Sql & "UNION ALL "
            ' Adjusted budget rows up to Mese. Descri packs year and month as AnnoFin*100+MeseFin.
            ' ImportoTot adds VAT, so NuovoImporto 100 with PercIVA 22 gives 122.00. Rows with
            ' NuovoImporto zero are skipped.
            Sql = Sql & "SELECT " & PFile & "BCORettificato_New.Azienda, " & PFile & "BCORettificato_New.Commessa, " & PFile & "BCORettificato_New.Pdc, DescrizioneConto, Cast((AnnoFin*100+MeseFin) as varchar(10)) as Descri, PercIVA, NuovoImporto as Importo, Cast((NuovoImporto * (1+PercIVA/100)) as Decimal(15,2)) as ImportoTot, " & PFile & "BCORettificato_New.IdMov, '' as CliFor, '' as RagSoCliFor, NULL as Scadenza, NULL as DtaDocumento, 'BCORettificato' as Tipo "
            Sql = Sql & "FROM " & PFile & "BCORettificato_New LEFT JOIN AA_PdC on " & PFile & "BCORettificato_New.PdC = AA_PdC.PdC "
            Sql = Sql & "WHERE AnnoFin = " & Anno & " AND MeseFin <= " & Mese
            Sql = Sql & " and Riga = " & Riga & " and FixDate = " & NuovaData & " and NuovoImporto <> 0 "
            If Azienda <> "" Then
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
            End If
        End If
        ' The forward section starts one month past the last month covered above. With
        ' UltimoMeseAct 3 and MeseCorrente 5, it starts at month 6.
        Mese = Mese + 1
        Sql = Sql & "UNION ALL "
        ' This opens a derived table that wraps all remaining forward-looking branches. The
        ' closing parenthesis and its alias are added just before the query is run.
        Sql = Sql & "Select * from (SELECT " & PFile & "BCORettificato_New.Azienda, " & PFile & "BCORettificato_New.Commessa, " & PFile & "BCORettificato_New.Pdc, DescrizioneConto, Cast((AnnoFin*100+MeseFin) as varchar(10)) as Descri, PercIVA, NuovoImporto as Importo, Cast((NuovoImporto * (1+PercIVA/100)) as Decimal(15,2)) as ImportoTot, " & PFile & "BCORettificato_New.IdMov, '' as CliFor, '' as RagSoCliFor, NULL as Scadenza, NULL as DtaDocumento, 'BCORettificato' as Tipo "
        Sql = Sql & "FROM " & PFile & "BCORettificato_New LEFT JOIN AA_PdC on " & PFile & "BCORettificato_New.PdC = AA_PdC.PdC "
        Sql = Sql & "WHERE AnnoFin = " & Anno & " AND MeseFin >= " & Mese
        Sql = Sql & " and Riga = " & Riga & " and FixDate = " & NuovaData & " and NuovoImporto <> 0 "
        If Azienda <> "" Then
            Sql = Sql & " and Azienda = '" & Azienda & "' "
        Else
            Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
        End If

        ' The month-end branch is added only if the RegFineMese table has any rows at all. Both
        ' paths close RSElenco so it can be reopened for the final query.
        RSElenco.Open("Select Count(*) as N from " & PFile & "RegFineMese", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RSElenco.Fields("N").Value <> 0 Then
            RSElenco.Close()
            Sql = Sql & " UNION ALL "
            Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Importo, 0 as IdPartite, '' as CliFor, RagSoCliFor, Null as Scadenza, Null as DtaDocumento, 'Reg.fine mese' as Tipo "
            Sql = Sql & "FROM " & PFile & "RegFineMese Where Riga = " & Riga & " and Left(PrevistoSaldo,4) = " & Anno & " and Right(PrevistoSaldo,2) >= " & Mese & " and FixDate = " & NuovaData
            If Azienda <> "" Then
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
            End If
        Else
            RSElenco.Close()
        End If

        ' Unblocked open items due in Mese or any later month of the same year.
        Sql = Sql & " UNION ALL "
        Sql = Sql & "SELECT Azienda, Commessa, '' as Pdc, '' as DescrizioneConto, Note as Descri, 0 as PercIVA, Importo, Cast(Importo as Decimal(15,2)) as ImportoTot, IdPartite, '' as CliFor, RagSoCliFor, Scadenza, DtaDocumento, 'Partite' as Tipo "
        Sql = Sql & "FROM " & PFile & "Partite "
        Sql = Sql & "WHERE Year(Scadenza) = " & Anno & " AND Month(Scadenza) >= " & Mese & " and Riga = " & Riga & " and Bloccata <> 1 and FixDate = " & NuovaData
        If Azienda <> "" Then
            Sql = Sql & " and Azienda = '" & Azienda & "' "
        Else
            Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')  "
        End If

        Sql = Sql & " UNION ALL "
        ' Advances use PrevistoSaldo cast to text, with the year in the first four characters and
        ' the month in the last two. This branch has no FixDate condition, and its column names
        ' carry the dbo schema and the AA_ prefix.
        Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Importo as ImportoTot, 0 as IdPartite, '' as CliFor, '' as RagSoCliFor, NULL as Scadenza, NULL as DtaDocumento, 'Acconti' as Tipo "
        Sql = Sql & "FROM " & PFileAA & "Acconti where Left(Cast(PrevistoSaldo as varchar),4) = " & Anno & " AND  Right(Cast(PrevistoSaldo as varchar),2) >= " & Mese & " AND Riga = " & Riga
        If Azienda <> "" Then
            Sql = Sql & " and dbo." & PFileAA & "Acconti.Azienda = '" & Azienda & "' "
        Else
            Sql = Sql & " and dbo." & PFileAA & "Acconti.Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            Sql = Sql & " and (dbo." & PFileAA & "Acconti.Commessa = '" & Commessa1 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa2 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa3 & "') "
        End If
        Sql = Sql & " UNION ALL "
        ' VAT amounts for the remaining months. The IVA column fills both Importo and ImportoTot.
        Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, IVA as Importo, IVA as ImportoTot, 0 as IdPartite, '' as CliFor, '' as RagSoCliFor, NULL as Scadenza, NULL as DtaDocumento, 'IVA' as Tipo "
        Sql = Sql & "FROM " & PFile & "IVA where AnnoFin = " & Anno & " AND  MeseFin >= " & Mese & " AND Riga = " & Riga & " and FixDate = " & NuovaData
        If Azienda <> "" Then
            Sql = Sql & " and Azienda = '" & Azienda & "' "
        Else
            Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
        End If

        ' Closes the derived table opened with the forward-looking BCORettificato branch.
        Sql = Sql & ") as TblXXX"
        ' The final query text is kept in QryElenco.
        QryElenco = Sql
        RSElenco.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' RSElenco must be open while riempio_elenco runs. It is closed only after the list has
        ' been filled.
        riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, True)
        RSElenco.Close()
    End Sub
End Class
