Imports System.Drawing.Printing

Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows in ListView1 the entries behind cash-flow row Riga for month column Colonna. Columns
    ''' 1-12 are the months of AnnoCorrente, 13 onward the next year, and 26 reads AA_BudgetAFinire.
    ''' Colonna is compared with UltimoMeseAct to choose which of Actual, Actual_Fittizie,
    ''' RegFineMese, BCORettificato_New, Partite, Acconti and IVA are joined by UNION ALL. Each
    ''' query is limited to Riga, to Azienda or the companies outside EscludiAziende, and, when
    ''' Commessa1 is given, to up to three commesse. The text is stored in QryElenco, opened in
    ''' RSElenco and then riempio_elenco is called.
    ''' </summary>
    Private Sub VisualizzaAnalitica(ByVal Riga As Integer, ByVal Colonna As Integer, ByVal Azienda As String, ByVal Commessa1 As String, ByVal Commessa2 As String, ByVal Commessa3 As String)

        Dim AnnoRif, MeseRif As Integer

        Dim Data As Object
        Dim DataAppoggio = ""

        ' Commessa2 and Commessa3 are compared with = in the three-way OR below. When empty, they
        ' are given a value that only a commessa stored as that exact text would equal, so in
        ' effect the filter reduces to Commessa1. None of the three is used when Commessa1 is
        ' empty.
        If Commessa2 = "" Then Commessa2 = "%%%%%"
        If Commessa3 = "" Then Commessa3 = "%%%%%"

        ' All four values are pasted into the SQL as quoted literals, so each single quote is
        ' doubled: A'B becomes 'A''B' in the statement. The %%%%% value has no quotes and stays as
        ' it is.
        Azienda = Replace(Azienda, "'", "''")
        Commessa1 = Replace(Commessa1, "'", "''")
        Commessa2 = Replace(Commessa2, "'", "''")
        Commessa3 = Replace(Commessa3, "'", "''")

        'Anno e mese DEFINITIVO
        If Colonna <= 12 Then
            ' Columns 1-12 are the months of AnnoCorrente.
            AnnoRif = AnnoCorrente
            MeseRif = Colonna
        Else
            AnnoRif = AnnoCorrente + 1
            ' From column 13 the month restarts: Colonna 14 gives AnnoRif = AnnoCorrente + 1 and
            ' MeseRif = 2.
            MeseRif = Colonna - 12
        End If

        Data = Label4.Text
        ' Label4.Text is read by position as dd/mm/yyyy hh:mm:ss. Characters 7-10 give the year,
        ' 4-5 the month, 1-2 the day and 12-19 the time, rebuilt as yyyy-mm-dd hh:mm:ss inside a
        ' CONVERT with style 102. The parts that filter on FixDate compare it with this
        ' expression, so they read only the snapshot shown in Label4; the Acconti and
        ' AA_BudgetAFinire parts have no such condition.
        DataAppoggio = "CONVERT(DATETIME, '" & Mid(Data, 7, 4) & "-" & Mid(Data, 4, 2) & "-" & Mid(Data, 1, 2) & " " & Mid(Data, 12, 8) & "', 102)"

        'Mesi con primanota - e reg.fine mese
        If Colonna <= UltimoMeseAct Then

            ' For months already covered by actual data, the list is the union of Actual,
            ' Actual_Fittizie and RegFineMese rows, each labelled through Tipo. There is no
            ' enclosing SELECT, so each part repeats the company and commessa filters, and rows
            ' with a zero Importo are listed too. The result takes its column names from this
            ' first SELECT, and the other parts line up by position, so each must keep these 16
            ' columns in this order.
            Sql = "SELECT Azienda, Commessa, " & PFile & "Actual.PdC, DescrizioneConto, Descri, PercIVA, Importo, DataReg, CliFor, RagSoCliFor, Gruppo, Riga, IdRec, IdMov, RigaMov, 'Primanota' as Tipo "
            Sql = Sql & "FROM " & PFile & "Actual Left Join AA_PdC on " & PFile & "Actual.PdC = AA_PdC.PdC "
            Sql = Sql & "Where Riga = " & Riga & " and AnnoFin = " & AnnoRif & " and MeseFin = " & MeseRif
            Sql = Sql & " and FixDate = " & DataAppoggio
            ' An Azienda restricts the rows to that company; without one, every company outside
            ' EscludiAziende is kept. EscludiAziende is pasted inside NOT IN (...) as it stands,
            ' so it must already be valid SQL list text such as 'A','B'.
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and " & PFile & "Actual.Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and " & PFile & "Actual.Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                ' The three equalities are wrapped in parentheses, so the OR does not change the
                ' meaning of the conditions joined with AND before it.
                Sql = Sql & " and (" & PFile & "Actual.Commessa = '" & Commessa1 & "' or " & PFile & "Actual.Commessa = '" & Commessa2 & "' or " & PFile & "Actual.Commessa = '" & Commessa3 & "')"
            End If

            ' UNION ALL keeps duplicates, so an entry found twice in the sources is listed twice.
            ' No space comes before it because the text before it always ends with a closing
            ' parenthesis or a space.
            Sql = Sql & "UNION ALL "

            ' Rows from Actual_Fittizie are labelled Primanota fittizia and get an empty
            ' DescrizioneConto even though AA_PdC is joined.
            Sql = Sql & "SELECT Azienda, Commessa, " & PFile & "Actual_Fittizie.PdC, '' as DescrizioneConto, Descri, PercIVA, Importo, DataReg, CliFor, RagSoCliFor, Gruppo, Riga, IdRec, IdMov, Riga, 'Primanota fittizia' as Tipo "
            Sql = Sql & "FROM " & PFile & "Actual_Fittizie Left Join AA_PdC on " & PFile & "Actual_Fittizie.PdC = AA_PdC.PdC "
            Sql = Sql & "Where Riga = " & Riga & " and AnnoFin = " & AnnoRif & " and MeseFin = " & MeseRif
            Sql = Sql & " and FixDate = " & DataAppoggio
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and " & PFile & "Actual_Fittizie.Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and " & PFile & "Actual_Fittizie.Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (" & PFile & "Actual_Fittizie.Commessa = '" & Commessa1 & "' or " & PFile & "Actual_Fittizie.Commessa = '" & Commessa2 & "' or " & PFile & "Actual_Fittizie.Commessa = '" & Commessa3 & "')"
            End If

            Sql = Sql & "UNION ALL "

            Sql = Sql & "Select 	Azienda, Commessa, '' AS PdC, '' AS DescrizioneConto, '' AS Descri, 0 AS PercIVA, Importo, Null as DtaReg, '' AS CliFor, RagSoCliFor, Gruppo, Riga, '' as IdRec, '' as IdMov, '' as RigaMov, 'Reg.fine mese' AS Tipo "
            Sql = Sql & "FROM " & PFile & "RegFineMese "
            ' RegFineMese has no AnnoFin/MeseFin, so its month comes from PrevistoSaldo: the first
            ' four characters must be the year and the last two the month. Right(...,2) yields
            ' text such as '03', which SQL Server converts to a number when compared with MeseRif,
            ' so '03' = 3 holds.
            Sql = Sql & "Where Riga = " & Riga & " and Left(PrevistoSaldo,4) = " & AnnoRif & " and Right(PrevistoSaldo,2) = " & MeseRif
            Sql = Sql & " and FixDate = " & DataAppoggio
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
            End If

        ElseIf Colonna = UltimoMeseAct + 1 Then
            'Mese immediatamente successivo all'ultimo mese con dati reali (reg.fine mese, o primanota)

            If UltimoMeseAct = 0 Then
                ' No month has actual data yet, so the clicked column is January. RegFineMese and
                ' Actual rows are wrapped in the derived table Tbl so zero amounts are dropped
                ' once for both parts. Because RegFineMese comes first here, the date column of
                ' the result is named DtaReg rather than DataReg.
                Sql = "Select * from (Select 	Azienda, Commessa, '' AS PdC, '' AS DescrizioneConto, '' AS Descri, 0 AS PercIVA, Importo, Null as DtaReg, '' AS CliFor, RagSoCliFor, Gruppo, Riga, '' as IdRec, '' as IdMov, '' as RigaMov, 'Reg.fine mese' AS Tipo "
                Sql = Sql & "FROM " & PFile & "RegFineMese "
                Sql = Sql & "Where Riga = " & Riga & " and Left(PrevistoSaldo,4) = " & AnnoRif & " and Right(PrevistoSaldo,2) = " & MeseRif
                Sql = Sql & " and FixDate = " & DataAppoggio
                If Azienda <> "" Then
                    'Se passo l'azienda filtro solo per quella azienda
                    Sql = Sql & " and Azienda = '" & Azienda & "' "
                Else
                    Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
                End If

                Sql = Sql & "UNION ALL "

                Sql = Sql & "SELECT Azienda, Commessa, " & PFile & "Actual.PdC, DescrizioneConto, Descri, PercIVA, Importo, DataReg, CliFor, RagSoCliFor, Gruppo, Riga, IdRec, IdMov, RigaMov, 'Primanota' as Tipo "
                Sql = Sql & "FROM " & PFile & "Actual Left Join AA_PdC on " & PFile & "Actual.PdC = AA_PdC.PdC "
                Sql = Sql & "Where Riga = " & Riga & " and AnnoFin = " & AnnoRif & " and MeseFin = " & MeseRif
                Sql = Sql & " and FixDate = " & DataAppoggio
                If Azienda <> "" Then
                    'Se passo l'azienda filtro solo per quella azienda
                    Sql = Sql & " and " & PFile & "Actual.Azienda = '" & Azienda & "' "
                Else
                    Sql = Sql & " and " & PFile & "Actual.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    Sql = Sql & " and (" & PFile & "Actual.Commessa = '" & Commessa1 & "' or " & PFile & "Actual.Commessa = '" & Commessa2 & "' or " & PFile & "Actual.Commessa = '" & Commessa3 & "')"
                End If

                ' Closing Tbl: Importo <> 0 and the company and commessa filters apply to the rows
                ' of both parts together.
                Sql = Sql & ") as Tbl Where Importo <> 0 "
                If Azienda <> "" Then
                    'Se passo l'azienda filtro solo per quella azienda
                    Sql = Sql & " and Tbl.Azienda = '" & Azienda & "' "
                Else
                    Sql = Sql & " and Tbl.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    Sql = Sql & " and (Tbl.Commessa = '" & Commessa1 & "' or Tbl.Commessa = '" & Commessa2 & "' or Tbl.Commessa = '" & Commessa3 & "')"
                End If
            ElseIf UltimoMeseAct = MeseCorrente Then
                'Siamo nell'ultimo mese. Prendo:
                '1) Interessi attivi su dep cauzionale + altre voci che ci sono
                '2) Partite aperte
                'Prendo anche: interessi passivi su c.c. e vari che non avrei presi altrimenti

                'BCoRett per 1)
                Sql = "Select * from (SELECT " & PFile & "BCORettificato_New.Azienda, " & PFile & "BCORettificato_New.Commessa, " & PFile & "BCORettificato_New.Pdc, " &
                           "DescrizioneConto, " &
                           "'' as Descri, " &
                           "PercIVA, " &
                           "NuovoImporto as Importo, " &
                           "Cast((NuovoImporto * (1+PercIVA/100)) as Decimal(15,2)) as ImportoTot, " &
                           "" & PFile & "BCORettificato_New.NProg as NRec, " &
                           "'' as CliFor, " &
                           "'' as RagSoCliFor, " &
                           "NULL as DtaDocumento, " &
                           "'' as a, " &
                           "'' as b, " &
                           "'' as c, " &
                           "'BCORettificato' as Tipo "
                ' The last actual month is the current one. The derived table unions
                ' BCORettificato_New, Acconti, Partite and RegFineMese rows in the 16 columns
                ' named by this first SELECT, where a, b and c are empty text. ImportoTot is
                ' NuovoImporto increased by PercIVA percent and cast to Decimal(15,2).
                Sql = Sql & "FROM " & PFile & "BCORettificato_New LEFT JOIN AA_PdC on " & PFile & "BCORettificato_New.PdC = AA_PdC.PdC "
                ' MeseFin <= MeseRif gathers every BCORettificato_New month of AnnoRif up to the
                ' clicked one; MeseRif 5 takes months 1 to 5. This part has no company or commessa
                ' filter of its own and gets them, with the zero check, from the outer Tbl
                ' conditions.
                Sql = Sql & " WHERE NuovoImporto <> 0 and AnnoFin = " & AnnoRif & " AND MeseFin <= " & MeseRif & " and Riga = " & Riga & " and FixDate = " & DataAppoggio

                Sql = Sql & " UNION ALL "
                'Recupero gli acconti anticipatamente in modo da eliminare l'IVA
                Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Importo as ImportoTot, 0 as IdPartite, '' as CliFor, '' as RagSoCliFo, NULL as DtaDocumento, '' as a, '' as b, '' as c, 'Acconti' as Tipo "
                ' Acconti are read from the PFileAA table rather than PFile, and without a FixDate
                ' condition, so they do not depend on the snapshot in Label4. PrevistoSaldo is
                ' cast to varchar before Left/Right. The month compared, UltimoMeseAct + 1, equals
                ' Colonna in this branch.
                Sql = Sql & "FROM " & PFileAA & "Acconti where Left(Cast(PrevistoSaldo as varchar),4) = " & AnnoRif & " AND  Right(Cast(PrevistoSaldo as varchar),2) = " & UltimoMeseAct + 1 & " AND Riga = " & Riga
                If Azienda <> "" Then
                    'Se passo l'azienda filtro solo per quella azienda
                    Sql = Sql & " and dbo. " & PFileAA & "Acconti.Azienda = '" & Azienda & "' "
                Else
                    Sql = Sql & " and dbo." & PFileAA & "Acconti.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    Sql = Sql & " and (dbo." & PFileAA & "Acconti.Commessa = '" & Commessa1 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa2 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa3 & "') "
                End If

                ' Partite are left out only when Colonna is 1 and UltimoMeseAct is 0.
                If Colonna <> 1 Or (Colonna = 1 And UltimoMeseAct <> 0) Then
                    'Se sono a gennaio che non ci sono dati reali, non devo aggiungere le scadenze di gennaio..sono quelle regfine mese..le prendo precedentemente
                    Sql = Sql & " UNION ALL "

                    'Partite dell'ultimo mese
                    Sql = Sql & "SELECT Azienda, Commessa, '' as Pdc, '' as DescrizioneConto, Note as Descri, 0 as PercIVA, Importo, Cast(Importo as Decimal(15,2)) as ImportoTot, IdPartite, CliFor, RagSoCliFor, " &
                                         "DtaDocumento, " &
                                          "'' as a, " &
                                          "'' as b, " &
                                          "'' as c, " &
                                          "'Partite' as Tipo "
                    Sql = Sql & "FROM " & PFile & "Partite "
                    ' Partite are chosen by the year and month of their due date Scadenza.
                    ' Bloccata <> 1 also drops rows whose Bloccata is NULL, because a comparison
                    ' with NULL is never true.
                    Sql = Sql & "WHERE Year(Scadenza) = " & AnnoRif & " AND Month(Scadenza) = " & MeseRif & "  and Bloccata <> 1 and Riga = " & Riga & " and FixDate = " & DataAppoggio
                End If

                Sql = Sql & " UNION ALL "

                'Reg.fine mese (risconti + impegnato escluse partite)
                Sql = Sql & "SELECT Azienda, Commessa, '' as Pdc, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Cast(Importo as Decimal(15,2)) as ImportoTot, IdPartita, '' as CliFor, RagSoCliFor, " &
                                        "Null as DtaDocumento, " &
                                         "'' as a, " &
                                         "'' as b, " &
                                         "'' as c, " &
                                         "'Reg.fine mese' as Tipo "
                Sql = Sql & "FROM " & PFile & "RegFineMese "
                ' This RegFineMese part, like the BCORettificato_New and Partite parts, relies on
                ' the outer Tbl conditions for company, commessa and zero amounts; only the
                ' Acconti part applies them itself.
                Sql = Sql & "WHERE Left(PrevistoSaldo,4) = " & AnnoRif & " and Right(PrevistoSaldo,2) = " & MeseRif & " and Riga = " & Riga & " and FixDate = " & DataAppoggio
                Sql = Sql & ") as Tbl Where Importo <> 0 "
                If Azienda <> "" Then
                    'Se passo l'azienda filtro solo per quella azienda
                    Sql = Sql & " and Tbl.Azienda = '" & Azienda & "' "
                Else
                    Sql = Sql & " and Tbl.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    Sql = Sql & " and (Tbl.Commessa = '" & Commessa1 & "' or Tbl.Commessa = '" & Commessa2 & "' or Tbl.Commessa = '" & Commessa3 & "')"
                End If
            Else
                '1) Richiamo i dati del primanota,reg.fine mese.
                Sql = "Select * from (Select Azienda, Commessa, " & PFile & "Actual.PdC, DescrizioneConto, Descri, PercIVA, Importo, DataReg, CliFor, RagSoCliFor, Gruppo, Riga, IdRec, IdMov, RigaMov, 'Primanota' as Tipo "
                ' The clicked column follows the last actual month, which here is neither 0 nor
                ' MeseCorrente. Tbl unions Actual rows, RegFineMese rows when that table has any,
                ' and Acconti.
                Sql = Sql & "FROM " & PFile & "Actual Left Join AA_PdC on " & PFile & "Actual.PdC = AA_PdC.PdC "
                Sql = Sql & "Where Riga = " & Riga & " and AnnoFin = " & AnnoRif & " and MeseFin = " & MeseRif
                Sql = Sql & " and FixDate = " & DataAppoggio
                If Azienda <> "" Then
                    'Se passo l'azienda filtro solo per quella azienda
                    Sql = Sql & " and " & PFile & "Actual.Azienda = '" & Azienda & "' "
                Else
                    Sql = Sql & " and " & PFile & "Actual.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    Sql = Sql & " and (" & PFile & "Actual.Commessa = '" & Commessa1 & "' or " & PFile & "Actual.Commessa = '" & Commessa2 & "' or " & PFile & "Actual.Commessa = '" & Commessa3 & "') "
                End If

                ' The count covers the whole RegFineMese table, with no Riga, month or FixDate
                ' condition, and only decides whether the part is added. RSElenco is closed on
                ' both paths because it is opened again for the final query, and ADO raises an
                ' error when Open is called on a Recordset that is already open.
                RSElenco.Open("Select Count(*) as N from " & PFile & "RegFineMese", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If RSElenco.Fields("N").Value <> 0 Then
                    RSElenco.Close()
                    Sql = Sql & "UNION ALL "

                    'Reg.fine mese
                    Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Null as DataReg, '' as CliFor, RagSoCliFor, '' as Gruppo, '' as Riga, '' as IdRec, '' as b, '' as RigaMov, 'Reg.fine mese' as Tipo "
                    ' This part returns empty text for Gruppo and Riga, while its WHERE still
                    ' selects rows by Riga.
                    Sql = Sql & "FROM " & PFile & "RegFineMese Where Riga = " & Riga & " and Left(PrevistoSaldo,4) = " & AnnoRif & " and Right(PrevistoSaldo,2) = " & MeseRif
                    Sql = Sql & " and FixDate = " & DataAppoggio
                    If Azienda <> "" Then
                        'Se passo l'azienda filtro solo per quella azienda
                        Sql = Sql & " and Azienda = '" & Azienda & "' "
                    Else
                        Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
                    End If
                    If Commessa1 <> "" Then
                        Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
                    End If
                Else
                    ' With an empty RegFineMese, the union goes from Actual straight to Acconti.
                    RSElenco.Close()
                End If

                Sql = Sql & " UNION ALL "
                'aggiungo gli acconti con scadenza nel mese dopo l'ultimo mese consolidato
                Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Null as DataReg, '' as CliFor, '' as RagSoCliFo, '' as Gruppo, '' as Riga, '' as IdRec, '' as b, '' as RigaMov, 'Acconti' as Tipo "
                ' Acconti for the month after the last actual one, which is the clicked column, as
                ' in the previous case.
                Sql = Sql & "FROM " & PFileAA & "Acconti where Left(Cast(PrevistoSaldo as varchar),4) = " & AnnoRif & " AND  Right(Cast(PrevistoSaldo as varchar),2) = " & UltimoMeseAct + 1 & " AND Riga = " & Riga
                If Azienda <> "" Then
                    'Se passo l'azienda filtro solo per quella azienda
                    Sql = Sql & " And dbo." & PFileAA & "Acconti.Azienda = '" & Azienda & "' "
                Else
                    Sql = Sql & " and dbo." & PFileAA & "Acconti.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    Sql = Sql & " and (dbo." & PFileAA & "Acconti.Commessa = '" & Commessa1 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa2 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa3 & "') "
                End If

                ' Zero amounts are dropped, and the company and commessa filters are applied again
                ' over every part of Tbl.
                Sql = Sql & ") as Tbl Where Importo <> 0 "
                If Azienda <> "" Then
                    'Se passo l'azienda filtro solo per quella azienda
                    Sql = Sql & " and Tbl.Azienda = '" & Azienda & "' "
                Else
                    Sql = Sql & " and Tbl.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    Sql = Sql & " and (Tbl.Commessa = '" & Commessa1 & "' or Tbl.Commessa = '" & Commessa2 & "' or Tbl.Commessa = '" & Commessa3 & "')"
                End If

            End If
            '--------------------------------------------------------------------------------------------------------------------------------
        ElseIf Colonna <= 12 Then   'Da Feb a Dic anno attuale

            ' Later months of AnnoCorrente use a forecast built from BCORettificato_New for
            ' exactly this month, RegFineMese when that table has rows, Partite, Acconti and IVA.
            ' These parts share 14 columns, ending with Scadenza, DtaDocumento and Tipo, and each
            ' must keep that count and order.
            Sql = "Select * from (SELECT " & PFile & "BCORettificato_New.Azienda, " & PFile & "BCORettificato_New.Commessa, " & PFile & "BCORettificato_New.Pdc, " &
                       "DescrizioneConto, " &
                       "'' as Descri, " &
                       "PercIVA, " &
                       "NuovoImporto as Importo, " &
                       "Cast((NuovoImporto * (1+PercIVA/100)) as Decimal(15,2)) as ImportoTot, " &
                       "" & PFile & "BCORettificato_New.IdMov, " &
                       "'' as CliFor, " &
                       "'' as RagSoCliFor, " &
                       "NULL as Scadenza, " &
                       "NULL as DtaDocumento, " &
                       "'BCORettificato' as Tipo "
            Sql = Sql & "FROM " & PFile & "BCORettificato_New LEFT JOIN AA_PdC on " & PFile & "BCORettificato_New.PdC = AA_PdC.PdC "
            ' MeseFin = MeseRif takes only this month, unlike the <= used in the current-month
            ' case. Each part below carries its own company and commessa filters, because TblXXX
            ' adds none.
            Sql = Sql & "WHERE AnnoFin = " & AnnoRif & " AND MeseFin = " & MeseRif
            Sql = Sql & " and Riga = " & Riga & " and FixDate = " & DataAppoggio
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
            End If

            RSElenco.Open("Select Count(*) as N from " & PFile & "RegFineMese", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            If RSElenco.Fields("N").Value <> 0 Then
                RSElenco.Close()
                Sql = Sql & " UNION ALL "

                'Dalla RegFineMese prendo le scadenze dei risconti e dell'impegnato ESCLUSE quelle da partite
                Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Importo, 0 as IdPartite, '' as CliFor, RagSoCliFor, " &
                                     "Null as Scadenza, " &
                                     "Null as DtaDocumento, " &
                                     "'Reg.fine mese' as Tipo "
                Sql = Sql & "FROM " & PFile & "RegFineMese "
                ' Month-end entries are matched through PrevistoSaldo, as in the other branches.
                Sql = Sql & "Where Riga = " & Riga & " and Left(PrevistoSaldo,4) = " & AnnoRif & " and Right(PrevistoSaldo,2) = " & MeseRif
                Sql = Sql & " and FixDate = " & DataAppoggio
                If Azienda <> "" Then
                    'Se passo l'azienda filtro solo per quella azienda
                    Sql = Sql & " and Azienda = '" & Azienda & "' "
                Else
                    Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
                End If
            Else
                ' With an empty RegFineMese, the union goes straight on to Partite.
                RSElenco.Close()
            End If

            Sql = Sql & " UNION ALL "

            'Dalla tabella partite
            Sql = Sql & "SELECT Azienda, Commessa, '' as Pdc, '' as DescrizioneConto, Note as Descri, 0 as PercIVA, Importo, Cast(Importo as Decimal(15,2)) as ImportoTot, IdPartite, CliFor, RagSoCliFor, " &
                                     "Scadenza, " &
                                     "DtaDocumento, " &
                                      "'Partite' as Tipo "
            Sql = Sql & "FROM " & PFile & "Partite "
            ' Due items of this month, with blocked ones excluded as in the current-month case.
            Sql = Sql & "WHERE Year(Scadenza) = " & AnnoRif & " AND Month(Scadenza) = " & MeseRif & " and Riga = " & Riga & " and Bloccata <> 1 and FixDate = " & DataAppoggio
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')  "
            End If

            Sql = Sql & " UNION ALL "
            'Recupero gli acconti anticipatamente in modo da eliminare l'IVA
            Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Importo as ImportoTot, 0 as IdPartite, '' as CliFor, '' as RagSoCliFor, NULL as Scadenza, NULL as DtaDocumento, 'Acconti' as Tipo "
            ' Acconti for MeseRif itself, again without a FixDate condition.
            Sql = Sql & "FROM " & PFileAA & "Acconti where Left(Cast(PrevistoSaldo as varchar),4) = " & AnnoRif & " AND  Right(Cast(PrevistoSaldo as varchar),2) = " & MeseRif & " AND Riga = " & Riga
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and dbo." & PFileAA & "Acconti.Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and dbo." & PFileAA & "Acconti.Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (dbo." & PFileAA & "Acconti.Commessa = '" & Commessa1 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa2 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa3 & "') "
            End If

            Sql = Sql & " UNION ALL "
            'Recupero i dati dalla tabella IVA (IVA della primanota)
            Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, IVA as Importo, IVA as ImportoTot, 0 as IdPartite, '' as CliFor, '' as RagSoCliFor, NULL as Scadenza, NULL as DtaDocumento, 'IVA' as Tipo "
            ' Every IVA row of the month is taken, whatever its sign; the next-year case keeps
            ' only negative IVA.
            Sql = Sql & "FROM " & PFile & "IVA where AnnoFin = " & AnnoRif & " AND  MeseFin = " & MeseRif & " AND Riga = " & Riga & " and FixDate = " & DataAppoggio
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
            End If
            ' TblXXX has no WHERE, so rows with a zero amount are listed in this case.
            Sql = Sql & ") as TblXXX"

            '--------------------------------------------------------------------------------------------------------------------------------
        ElseIf Colonna < 26 Then  'Anno successivo
            'Uso il raggruppamento dato da Sum(NuovoImporto) per avere un record per pdc al mese
            Sql = "Select * from (SELECT Azienda, Commessa, dbo." & PFile & "BCORettificato_New.Pdc, DescrizioneConto, '' as Descri, 0 as PercIVA, Sum(NuovoImporto) as Importo, Sum(NuovoImporto * (1 + PercIVA / 100)) as ImportoTot, 0 as NMov, '' as CliFor, '' as RagSoCliFor, " &
                       "NULL as Scadenza, " &
                       "NULL as DtaDocumento, " &
                       "'BCO Anno successivo' as Tipo "
            ' For columns 13 onward, BCORettificato_New is summed per company, commessa, account
            ' and description, giving one row per account per month. ImportoTot sums NuovoImporto
            ' plus VAT, and NMov is a constant 0 because the rows are totals.
            Sql = Sql & "FROM dbo." & PFile & "BCORettificato_New LEFT JOIN AA_PdC on dbo." & PFile & "BCORettificato_New.PdC = AA_PdC.PdC "
            Sql = Sql & "WHERE AnnoFin = " & AnnoRif & " AND MeseFin = " & MeseRif
            ' Every column of the SELECT that is not summed must appear in this GROUP BY, so
            ' adding one to the SELECT means adding it here too.
            Sql = Sql & " and Riga = " & Riga & " and FixDate = " & DataAppoggio &
                            " GROUP BY Azienda, Commessa, dbo." & PFile & "BCORettificato_New.Pdc, DescrizioneConto "

            Sql = Sql & "UNION ALL "

            'Dalla tabella partite
            Sql = Sql & "SELECT Azienda, Commessa, '' as Pdc, '' as DescrizioneConto, Note as Descri, 0 as PercIVA, Importo, Cast(Importo as Decimal(15,2)) as ImportoTot, IdPartite, CliFor, RagSoCliFor, " &
                                     "Scadenza, " &
                                     "DtaDocumento, " &
                                      "'Partite' as Tipo "
            Sql = Sql & "FROM " & PFile & "Partite "
            ' Partite are chosen by the year and month of Scadenza, excluding blocked ones.
            Sql = Sql & "WHERE Year(Scadenza) = " & AnnoRif & " AND Month(Scadenza) = " & MeseRif
            Sql = Sql & " and Riga = " & Riga & " and Bloccata <> 1 and FixDate = " & DataAppoggio
            ' This WHERE closes Tbl and covers only the BCORettificato_New and Partite parts. The
            ' IVA and RegFineMese selects appended after it are further top-level UNION ALL
            ' members, so each carries its own company, commessa and amount conditions.
            Sql = Sql & ") as Tbl Where Importo <> 0"
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and Tbl.Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Tbl.Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Tbl.Commessa = '" & Commessa1 & "' or Tbl.Commessa = '" & Commessa2 & "' or Tbl.Commessa = '" & Commessa3 & "') "
            End If

            Sql = Sql & "UNION ALL "

            'Recupero i dati dalla tabella IVA (IVA della primanota)
            Sql = Sql & "Select Azienda, Commessa, '' as PdC, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, IVA as Importo, IVA as ImportoTot, 0 as IdPartite, '' as CliFor, '' as RagSoCliFor, NULL as Scadenza, NULL as DtaDocumento, 'IVA' as Tipo FROM "
            ' Only negative IVA is taken for next-year months, which also leaves out zero values.
            Sql = Sql & PFile & "IVA where AnnoFin = " & AnnoRif & " AND  MeseFin = " & MeseRif & " AND Riga = " & Riga & " and FixDate = " & DataAppoggio & " and IVA < 0 "
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "') "
            End If

            Sql = Sql & " UNION ALL "
            Sql = Sql & "SELECT Azienda, Commessa, '' as Pdc, '' as DescrizioneConto, '' as Descri, 0 as PercIVA, Importo, Cast(Importo as Decimal(15,2)) as ImportoTot, IdPartita, '' as CliFor, RagSoCliFor, " &
                                     "Null as Scadenza, " &
                                     "Null as DtaDocumento, " &
                                     "'Reg.fine mese' as Tipo "
            Sql = Sql & "FROM " & PFile & "RegFineMese "
            Sql = Sql & "WHERE Left(PrevistoSaldo,4) = " & AnnoRif & " and Right(PrevistoSaldo,2) = " & MeseRif & " and Riga = " & Riga & " and FixDate = " & DataAppoggio
            '--------------------------------------------------------------------------------------------------------------------------------
            Sql = Sql & " and Importo <> 0 "
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')"
            End If
        ElseIf Colonna = 26 Then
            ' Column 26 lists AA_BudgetAFinire rows with all their columns, filtered only by Riga,
            ' company and commessa; no year, month or FixDate condition applies.
            Sql = "Select * from AA_BudgetAFinire where Riga = " & Riga
            If Azienda <> "" Then
                'Se passo l'azienda filtro solo per quella azienda
                Sql = Sql & " and Azienda = '" & Azienda & "' "
            Else
                Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                Sql = Sql & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')"
            End If
        End If

        ' The text of the chosen query is kept in QryElenco as well as being run.
        QryElenco = Sql

        ' RSElenco must be closed at this point; the count checks in the branches above close it
        ' on both outcomes.
        RSElenco.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        ' RSElenco stays open while riempio_elenco runs and is closed only after it returns.
        riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, True)

        ' Closing it lets the next call open RSElenco again.
        RSElenco.Close()

    End Sub


End Class
