' Fills the cash-flow grid Grd1 for one company filter and up to three job codes, reading the
' snapshot whose FixDate matches the date and time shown in Label4. Each block builds an SQL
' string by concatenation and runs it on Db through the shared recordsets RecS, RecNV or RSElenco,
' and each recordset is closed before its next Open. Actual months come from a stored query. The
' month after the actuals and the remaining months come from unions of BCORettificato_New,
' Partite, RegFineMese, IVA and Acconti, and an optional pivot fills next-year columns 13 to 24.
' Bank balances, credit lines and running totals are then derived on the lower grid rows, with
' CalcolaTotali called earlier or later depending on whether UltimoMeseAct is 0.
Imports ADODB
Imports System.Math

Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Azienda filters on one exact company code or, when empty, on every company outside
    ''' EscludiAziende. An empty Commessa1 drops the job filter entirely, so Commessa2 and Commessa3
    ''' only matter when Commessa1 is set. Besides its arguments, the method reads the globals
    ''' AnnoCorrente, MeseCorrente, UltimoMeseAct, RigheGrd1, PFile and PFileAA.
    ''' </summary>
    Private Sub VisualizzaDettaglioInGriglia(ByVal Azienda As String, ByVal Commessa1 As String, ByVal Commessa2 As String, ByVal Commessa3 As String)
        Dim RecNV As ADODB.Recordset = New ADODB.Recordset
        Dim Riga As Integer
        Dim Colonna As Integer
        Dim ColTot As Integer
        Dim SqlStr As String
        Dim DataDB As String
        Dim AnnoFin As Integer
        Dim d As Object
        Dim AnnoC As String
        Dim AnnoC1 As String
        ' CalcImp receives the current month's RegFineMese total, which is added to the bank
        ' balance cell of column MeseCorrente.
        Dim CalcImp As Double
        Dim TotGenFeb As Double

        ' An empty second or third job code becomes %%%%%. The generated OR clauses then compare
        ' Commessa against that literal instead of an empty string.
        If Commessa2 = "" Then Commessa2 = "%%%%%"
        If Commessa3 = "" Then Commessa3 = "%%%%%"

        ' Quotes are doubled because each value is pasted inside '...' literals in the SQL text
        ' below. For example, AB'C becomes AB''C.
        Azienda = Replace(Azienda, "'", "''")
        Commessa1 = Replace(Commessa1, "'", "''")
        Commessa2 = Replace(Commessa2, "'", "''")
        Commessa3 = Replace(Commessa3, "'", "''")

        AnnoC = AnnoCorrente
        ' AnnoC1 is the next year as four digits: "2024" gives Val 2024 + 1 = 2025 and then
        ' "2025". It drives the next-year pivot written to columns 13 to 24.
        AnnoC1 = Format(Val(AnnoC) + 1, "0000")

        Riga = 0
        Colonna = 0

        ' ColTot bounds the later column loops: 12 month columns normally, or 24 when ColonneCF24
        ' also shows the next year.
        ColTot = 12
        If ColonneCF24 = True Then ColTot = 24

        With Grd1
            ' Clears the body rows and columns 1 to 25, plus rows 30 and 34 below the body, so
            ' values from a previous filter do not survive in cells that the queries leave
            ' untouched. Column 0, which holds the row labels set below, is not cleared.
            For Riga = 1 To 25 + RigheGrd1
                For Colonna = 1 To 25
                    .Cell(Riga, Colonna).Text = ""
                Next Colonna
            Next Riga
            For Colonna = 1 To 25
                .Cell(30 + RigheGrd1, Colonna).Text = ""
                .Cell(34 + RigheGrd1, Colonna).Text = ""
            Next Colonna
        End With

        d = Label4.Text
        ' Label4 is read as dd/mm/yyyy hh:mm:ss. Mid takes the year from position 7, the month
        ' from 4, the day from 1 and the time from 12, producing 'yyyy-mm-dd hh:mm:ss' for CONVERT
        ' style 102. DataDB is then used as the FixDate filter in most queries.
        DataDB = "CONVERT(DATETIME, '" & Replace(Mid(d, 7, 4) & "-" & Mid(d, 4, 2) & "-" & Mid(d, 1, 2) & " " & Mid(d, 12, 8), "'", "''") & "', 102)"

        ' The snapshot's AnnoFin only selects the row labels below. With no matching Actual row it
        ' falls back to 0, which picks the first pair of labels.
        SqlStr = "Select Top 1 AnnoFin from " & PFile & "Actual where FixDate = " & DataDB
        ' RecNV must be closed before it is reopened.
        RecNV.Open(SqlStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not RecNV.EOF Then
            AnnoFin = RecNV.Fields("AnnoFin").Value
        Else
            AnnoFin = 0
        End If
        RecNV.Close()

        ' For sites other than MILANO, rows 8 and 22 are relabelled depending on whether the
        ' snapshot year is before 2021.
        If Sede.ToUpper <> "MILANO" Then
            If AnnoFin < 2021 Then
                Grd1.Cell(8, 0).Text = "Anticipo fatture BNL"
                Grd1.Cell(22, 0).Text = "Equitalia"
            Else
                Grd1.Cell(8, 0).Text = "Erogazione banche"
                Grd1.Cell(22, 0).Text = "Rimborsi verso banche"
            End If
        End If

        ' The actual-months query is stored as text in AA_Queries row 7 and adapted by the Replace
        ' calls below. Fields("Query") is read with no EOF check, so that row must exist.
        RecNV.Open("Select * from AA_Queries where Id = 7", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        SqlStr = RecNV.Fields("Query").Value
        RecNV.Close()

        ' With a job code, the texts %%%%%1 to %%%%%3 receive the three codes. Without one, the
        ' whole AND clause is removed. Replace matches exactly, so the stored text must contain
        ' these strings character for character, spaces included.
        If Commessa1 <> "" Then
            SqlStr = Replace(SqlStr, "%%%%%1", Commessa1)
            SqlStr = Replace(SqlStr, "%%%%%2", Commessa2)
            SqlStr = Replace(SqlStr, "%%%%%3", Commessa3)
        Else
            SqlStr = Replace(SqlStr, "AND ( Commessa = '%%%%%1' OR Commessa = '%%%%%2' OR Commessa = '%%%%%3' )", "")
            SqlStr = Replace(SqlStr, "AND ( XX_RegFineMese.Commessa = '%%%%%1' OR XX_RegFineMese.Commessa = '%%%%%2' OR XX_RegFineMese.Commessa = '%%%%%3' )", "")
        End If

        ' The fixed CONVERT expression in the stored text is swapped for the selected snapshot's
        ' DataDB. This swap also needs the exact spelling and spacing shown.
        SqlStr = Replace(SqlStr, "CONVERT ( DATETIME, '2023-03-29 11:04:00', 102 )", DataDB)

        ' Every "XX_" in the stored query becomes the PFile table prefix. This runs after the
        ' filter removals above, which still look for the XX_ spelling.
        SqlStr = Replace(SqlStr, "XX_", PFile)
        ' AXXO, 1023 and 333 are swapped for the current year and month. Replace changes every
        ' occurrence, so these substrings must not appear anywhere else in the stored query.
        SqlStr = Replace(SqlStr, "AXXO", AnnoC)
        SqlStr = Replace(SqlStr, "1023", AnnoCorrente)
        SqlStr = Replace(SqlStr, "333", MeseCorrente)

        ' With a company, every quoted 'AB' becomes that code. Otherwise only the exact text
        ' Azienda = 'AB' is rewritten into a NOT IN test.
        If Azienda <> "" Then
            SqlStr = Replace(SqlStr, "'AB'", "'" & Azienda & "'")
        Else
            ' EscludiAziende is pasted as-is inside NOT IN (...), here and in every later query,
            ' so it must already be a comma-separated list of quoted codes.
            SqlStr = Replace(SqlStr, "Azienda = 'AB'", "Azienda not in (" & EscludiAziende & ")")
        End If

        ' Line breaks and tabs are flattened only after all the replacements. The multi-word
        ' patterns above must therefore match the text as stored, with its own line breaks, not
        ' the flattened text.
        SqlStr = Replace(SqlStr, vbCrLf, " ")
        SqlStr = Replace(SqlStr, vbTab, " ")

        ' Fields are read by position: Fields(Colonna) feeds grid column Colonna for months 1 to
        ' UltimoMeseAct. This requires the stored query to place January at index 1. Rows with
        ' Riga 0 have no grid row and are skipped.
        RecS.Open(SqlStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        While (Not RecS.EOF)
            Riga = RecS.Fields("Riga").Value
            If Riga <> 0 Then
                For Colonna = 1 To UltimoMeseAct
                    With Grd1.Cell(Riga, Colonna)
                        .Text = FormattaX(Grd1, RecS.Fields(Colonna).Value, Riga, Colonna)
                    End With
                Next Colonna
            End If
            RecS.MoveNext()
        End While
        RecS.Close()

        ' Builds the figure for the first month after the actuals, column UltimoMeseAct + 1. One
        ' of three layouts is chosen. When the last actual month is the current month, a union of
        ' BCORettificato_New, Partite, RegFineMese and Acconti is used. When there are no actuals,
        ' a separate query for the current month is used. Otherwise, RegFineMese rows are combined
        ' with Actual rows.
        SqlStr = "SELECT TblBudget.Riga, Sum(Importo) as Importo "
        SqlStr = SqlStr & "FROM ("

        SqlStr = SqlStr & "SELECT TmpTbl.Riga, '' as Gruppo, AnnoFin, MeseFin, SUM ( NuovoImporto * ( 1 + PercIVA / 100 )) AS Importo FROM "
        If UltimoMeseAct = MeseCorrente Or UltimoMeseAct = 0 Then
            ' Example: with MeseCorrente 5 and UltimoMeseAct 5, this branch fills column 6. Its
            ' RegFineMese part uses MeseCorrente + 1, which equals UltimoMeseAct + 1 only in this
            ' case. With UltimoMeseAct 0, control goes to the Else below.
            If UltimoMeseAct <> 0 Then
                SqlStr = SqlStr & "(SELECT dbo." & PFile & "BCORettificato_New.* FROM dbo." & PFile & "BCORettificato_New "
                SqlStr = SqlStr & "WHERE AnnoFin = " & AnnoCorrente & " and MeseFin <= " & UltimoMeseAct + 1 & " and FixDate = " & DataDB
                If Azienda <> "" Then
                    SqlStr = SqlStr & " and dbo." & PFile & "BCORettificato_New.Azienda = '" & Azienda & "' "
                Else
                    SqlStr = SqlStr & " and dbo." & PFile & "BCORettificato_New.Azienda not in (" & EscludiAziende & ")  "
                End If

                ' The job filter is appended only when Commessa1 is set. The same Azienda and
                ' Commessa pattern repeats for every source table below.
                If Commessa1 <> "" Then
                    SqlStr = SqlStr & " and (dbo." & PFile & "BCORettificato_New.Commessa = '" & Commessa1 & "' or dbo." & PFile & "BCORettificato_New.Commessa = '" & Commessa2 & "' or dbo." & PFile & "BCORettificato_New.Commessa = '" & Commessa3 & "')"
                End If

                SqlStr = SqlStr & ") AS TmpTbl GROUP BY TmpTbl.Riga, AnnoFin, MeseFin "
                ' Partite rows with Bloccata = 1 are left out, and their year and month are taken
                ' from Scadenza.
                SqlStr = SqlStr & " UNION ALL Select " & PFile & "Partite.Riga, " & PFile & "Partite.Gruppo, Year(Scadenza) as AnnoFin, Month(Scadenza) as MeseFin, Sum(Importo) as Importo From " & PFile & "Partite where Bloccata <> 1 and FixDate = " & DataDB
                If Azienda <> "" Then
                    SqlStr = SqlStr & " and dbo." & PFile & "Partite.Azienda = '" & Azienda & "' "
                Else
                    SqlStr = SqlStr & " and dbo." & PFile & "Partite.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    SqlStr = SqlStr & " and (dbo." & PFile & "Partite.Commessa = '" & Commessa1 & "' or dbo." & PFile & "Partite.Commessa = '" & Commessa2 & "' or dbo." & PFile & "Partite.Commessa = '" & Commessa3 & "')"
                End If
                SqlStr = SqlStr & " and Year(Scadenza) = " & AnnoCorrente & " and Month(Scadenza) = " & UltimoMeseAct + 1 & " Group by " & PFile & "Partite.Riga, " & PFile & "Partite.Gruppo, Year(Scadenza), Month(Scadenza) "

                ' PrevistoSaldo is split with Left 4 and Right 2 into year and month, so a value
                ' of form yyyymm yields yyyy and mm.
                SqlStr = SqlStr & "UNION ALL SELECT Riga, Left(PrevistoSaldo,4) as AnnoFin, Right(PrevistoSaldo,2) as MeseFin, 0 as PercIVA, Sum(Importo) as NuovoImporto FROM " & PFile & "RegFineMese "
                SqlStr = SqlStr & "WHERE Left(PrevistoSaldo,4) = " & AnnoCorrente & " and Right(PrevistoSaldo,2) = " & MeseCorrente + 1 & " and FixDate = " & DataDB
                If Azienda <> "" Then
                    SqlStr = SqlStr & " and " & PFile & "RegFineMese.Azienda = '" & Azienda & "' "
                Else
                    SqlStr = SqlStr & " and " & PFile & "RegFineMese.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    SqlStr = SqlStr & " and (" & PFile & "RegFineMese.Commessa = '" & Commessa1 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa2 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa3 & "')"
                End If
                SqlStr = SqlStr & " GROUP BY Riga, Left(PrevistoSaldo,4), Right(PrevistoSaldo,2) "

                ' Acconti is read from the PFileAA-prefixed table and is not filtered by FixDate,
                ' so every snapshot sees the same rows.
                SqlStr = SqlStr & " UNION ALL Select Riga, Gruppo, Left(Cast(PrevistoSaldo as varchar),4) as AnnoFin, Right(Cast(PrevistoSaldo as varchar),2) as MeseFin, Sum(Importo) as Importo FROM "
                SqlStr = SqlStr & PFileAA & "Acconti where Left(Cast(PrevistoSaldo as varchar),4) = " & AnnoCorrente & " and Right(Cast(PrevistoSaldo as varchar),2) =  " & UltimoMeseAct + 1
                If Azienda <> "" Then
                    SqlStr = SqlStr & " and dbo." & PFileAA & "Acconti.Azienda = '" & Azienda & "' "
                Else
                    SqlStr = SqlStr & " and dbo." & PFileAA & "Acconti.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    SqlStr = SqlStr & " and (dbo." & PFileAA & "Acconti.Commessa = '" & Commessa1 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa2 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa3 & "') "
                End If
                SqlStr = SqlStr & " Group By Riga, Gruppo, PrevistoSaldo "
            Else
                ' With no actuals, SqlStr is restarted, which discards the prefix built above, and
                ' the closing TblBudget wrapper is not appended later. Of the resulting columns
                ' Riga, AnnoFin, MeseFin, PercIVA and Importo, only Riga and Importo are read.
                SqlStr = "Select Riga, AnnoFin, MeseFin, PercIVA, Sum(Importo) as Importo From ("
                SqlStr = SqlStr & "Select Riga, Left(PrevistoSaldo,4) As AnnoFin, Right(PrevistoSaldo,2) As MeseFin, 0 As PercIVA, Sum(Importo) As Importo FROM " & PFile & "RegFineMese "
                SqlStr = SqlStr & "WHERE Left(PrevistoSaldo,4) = " & AnnoCorrente & " and Right(PrevistoSaldo,2) = " & MeseCorrente & " and FixDate = " & DataDB
                If Azienda <> "" Then
                    SqlStr = SqlStr & " and " & PFile & "RegFineMese.Azienda = '" & Azienda & "' "
                Else
                    SqlStr = SqlStr & " and " & PFile & "RegFineMese.Azienda not in (" & EscludiAziende & ") "
                End If
                If Commessa1 <> "" Then
                    SqlStr = SqlStr & " and (" & PFile & "RegFineMese.Commessa = '" & Commessa1 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa2 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa3 & "')"
                End If
                SqlStr = SqlStr & " GROUP BY Riga, Left(PrevistoSaldo,4), Right(PrevistoSaldo,2) "
                SqlStr = SqlStr & "UNION ALL "
                ' Current-month Actual totals are unioned with the RegFineMese entries, so column
                ' 1 shows both summed per row.
                SqlStr = SqlStr & "Select Riga, AnnoFin, MeseFin, 0 As IVA, SUM (Importo) As Importo FROM " & PFile & "Actual "
                SqlStr = SqlStr & "WHERE AnnoFin = " & AnnoCorrente & " and MeseFin = " & MeseCorrente & " and FixDate = " & DataDB
                If Azienda <> "" Then
                    SqlStr = SqlStr & " and " & PFile & "Actual.Azienda = '" & Azienda & "' "
                Else
                    SqlStr = SqlStr & " and " & PFile & "Actual.Azienda not in (" & EscludiAziende & ")  "
                End If
                If Commessa1 <> "" Then
                    SqlStr = SqlStr & " and (" & PFile & "Actual.Commessa = '" & Commessa1 & "' or " & PFile & "Actual.Commessa = '" & Commessa2 & "' or " & PFile & "Actual.Commessa = '" & Commessa3 & "')"
                End If
                SqlStr = SqlStr & " GROUP BY Riga, AnnoFin, MeseFin) as Tbl Group By Riga, AnnoFin, MeseFin, PercIVA"
            End If
        Else
            ' Reached when there are actuals but the last one is not the current month.
            ' RegFineMese entries for the month after the last actual are unioned with
            ' current-month Actual rows that have a non-zero Riga.
            SqlStr = SqlStr & "(SELECT Riga, Left(PrevistoSaldo, 4) As AnnoFin, Right(PrevistoSaldo, 2) As MeseFin, 0 As PercIVA, Importo As NuovoImporto FROM " & PFile & "RegFineMese "
            SqlStr = SqlStr & "WHERE Left(PrevistoSaldo, 4) = " & AnnoCorrente & " And Right(PrevistoSaldo, 2) = " & UltimoMeseAct + 1 & " And FixDate = " & DataDB
            If Azienda <> "" Then
                SqlStr = SqlStr & " And " & PFile & "RegFineMese.Azienda = '" & Azienda & "' "
            Else
                SqlStr = SqlStr & " and " & PFile & "RegFineMese.Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                SqlStr = SqlStr & " and (" & PFile & "RegFineMese.Commessa = '" & Commessa1 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa2 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa3 & "')"
            End If
            SqlStr = SqlStr & ") AS TmpTbl GROUP BY TmpTbl.Riga, AnnoFin, MeseFin "
            SqlStr = SqlStr & " UNION ALL SELECT Riga, Gruppo, AnnoFin, MeseFin, SUM (Importo) AS Importo "
            SqlStr = SqlStr & "FROM (Select * from dbo." & PFile & "Actual) as " & PFile & "BCO "
            SqlStr = SqlStr & "Where Riga <> 0 and MeseFin = " & MeseCorrente & " and FixDate = " & DataDB & " "

            If Azienda <> "" Then
                SqlStr = SqlStr & " and Azienda = '" & Azienda & "' "
            Else
                SqlStr = SqlStr & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                SqlStr = SqlStr & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')"
            End If
            SqlStr = SqlStr & "GROUP BY Riga, Gruppo, AnnoFin, MeseFin"
        End If

        ' The outer TblBudget wrapper opened at the start is closed only when UltimoMeseAct is not
        ' 0. This matches the no-actuals branch, which replaced SqlStr entirely.
        If Not UltimoMeseAct = 0 Then
            SqlStr = SqlStr & ") as TblBudget "
            SqlStr = SqlStr & "GROUP BY TblBudget.Riga "
        End If

        ' Each row's Importo goes to column UltimoMeseAct + 1, which is column 1 when there are no
        ' actuals.
        RecS.Open(SqlStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        While (Not RecS.EOF)
            Riga = RecS.Fields("Riga").Value
            If Riga <> 0 Then
                Grd1.Cell(Riga, UltimoMeseAct + 1).Text = FormattaX(Grd1, RecS.Fields("Importo").Value, Riga, UltimoMeseAct + 1)
            End If
            RecS.MoveNext()
        End While
        RecS.Close()

        ' Pivots every forecast source into twelve month columns for year AnnoC. Each SUM(CASE)
        ' keeps only rows whose AnnoFin*100+MeseFin equals the concatenated key. For example,
        ' AnnoC "2024" with "03" gives 202403, so AnnoFin 2024 and MeseFin 3 land in MAR_2024.
        SqlStr = "SELECT TblBudget.Riga, "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "01 THEN Importo ELSE 0 END) AS " & "GEN_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "02 THEN Importo ELSE 0 END) AS " & "FEB_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "03 THEN Importo ELSE 0 END) AS " & "MAR_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "04 THEN Importo ELSE 0 END) AS " & "APR_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "05 THEN Importo ELSE 0 END) AS " & "MAG_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "06 THEN Importo ELSE 0 END) AS " & "GIU_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "07 THEN Importo ELSE 0 END) AS " & "LUG_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "08 THEN Importo ELSE 0 END) AS " & "AGO_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "09 THEN Importo ELSE 0 END) AS " & "SET_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "10 THEN Importo ELSE 0 END) AS " & "OTT_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "11 THEN Importo ELSE 0 END) AS " & "NOV_" & AnnoC & ", "
        SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC & "12 THEN Importo ELSE 0 END) AS " & "DIC_" & AnnoC & " "

        SqlStr = SqlStr & "FROM ("
        SqlStr = SqlStr & "SELECT TmpTbl.Riga, '' as Gruppo, AnnoFin, MeseFin, SUM ( NuovoImporto * ( 1 + PercIVA / 100 )) AS Importo FROM "
        SqlStr = SqlStr & "(SELECT dbo." & PFile & "BCORettificato_New.* FROM dbo." & PFile & "BCORettificato_New "
        ' Budget lines with NuovoImporto 0 are skipped. There is no year filter because the CASE
        ' keys already select the year.
        SqlStr = SqlStr & "WHERE NuovoImporto <> 0  and FixDate = " & DataDB
        If Azienda <> "" Then
            SqlStr = SqlStr & " and dbo." & PFile & "BCORettificato_New.Azienda = '" & Azienda & "' "
        Else
            SqlStr = SqlStr & " and dbo." & PFile & "BCORettificato_New.Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            SqlStr = SqlStr & " and (dbo." & PFile & "BCORettificato_New.Commessa = '" & Commessa1 & "' or dbo." & PFile & "BCORettificato_New.Commessa = '" & Commessa2 & "' or dbo." & PFile & "BCORettificato_New.Commessa = '" & Commessa3 & "')"
        End If
        SqlStr = SqlStr & ") AS TmpTbl GROUP BY TmpTbl.Riga, AnnoFin, MeseFin "

        SqlStr = SqlStr & "UNION ALL Select " & PFile & "Partite.Riga, " & PFile & "Partite.Gruppo, Year(Scadenza) as AnnoFin, Month(Scadenza) as MeseFin, Sum(Importo) as Importo From " & PFile & "Partite where Bloccata <> 1 and FixDate = " & DataDB
        If Azienda <> "" Then
            SqlStr = SqlStr & " and dbo." & PFile & "Partite.Azienda = '" & Azienda & "' "
        Else
            SqlStr = SqlStr & " and dbo." & PFile & "Partite.Azienda not in (" & EscludiAziende & ")  "
        End If
        If Commessa1 <> "" Then
            SqlStr = SqlStr & " and (dbo." & PFile & "Partite.Commessa = '" & Commessa1 & "' or dbo." & PFile & "Partite.Commessa = '" & Commessa2 & "' or dbo." & PFile & "Partite.Commessa = '" & Commessa3 & "')"
        End If
        SqlStr = SqlStr & " Group by " & PFile & "Partite.Riga, " & PFile & "Partite.Gruppo, Year(Scadenza), Month(Scadenza) "

        SqlStr = SqlStr & " UNION ALL SELECT Riga, '' as Gruppo, Left(PrevistoSaldo,4) as AnnoFin, Right(PrevistoSaldo,2) as MeseFin, Sum(Importo) as NuovoImporto FROM " & PFile & "RegFineMese "
        ' Only month-end entries after the last actual month are taken, comparing
        ' Right(PrevistoSaldo,2) with UltimoMeseAct.
        SqlStr = SqlStr & "WHERE Left(PrevistoSaldo,4) = " & AnnoCorrente & " and FixDate = " & DataDB & " and Right(PrevistoSaldo,2) > " & UltimoMeseAct & " and FixDate = " & DataDB
        If Azienda <> "" Then
            SqlStr = SqlStr & " and " & PFile & "RegFineMese.Azienda = '" & Azienda & "' "
        Else
            SqlStr = SqlStr & " and " & PFile & "RegFineMese.Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            SqlStr = SqlStr & " and (" & PFile & "RegFineMese.Commessa = '" & Commessa1 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa2 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa3 & "')"
        End If
        SqlStr = SqlStr & " GROUP BY Riga, Left(PrevistoSaldo,4), Right(PrevistoSaldo,2) "

        ' VAT is summed per row, year and month and kept only when the total is negative.
        SqlStr = SqlStr & "UNION ALL Select Riga, '' as Gruppo, AnnoFin, MeseFin, Sum(IVA) as Importo From " & PFile & "IVA where IVA <> 0 and FixDate = " & DataDB
        If Azienda <> "" Then
            SqlStr = SqlStr & " and Azienda = '" & Azienda & "' "
        Else
            SqlStr = SqlStr & " and Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            SqlStr = SqlStr & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')"
        End If
        SqlStr = SqlStr & " Group by Riga, AnnoFin, MeseFin Having Sum(IVA) < 0 "

        SqlStr = SqlStr & " UNION ALL Select Riga, Gruppo, Left(Cast(PrevistoSaldo As varchar),4) As AnnoFin, Right(Cast(PrevistoSaldo As varchar),2) As MeseFin, Sum(Importo) As Importo FROM "
        SqlStr = SqlStr & PFileAA & "Acconti where Left(Cast(PrevistoSaldo As varchar),4) = " & AnnoCorrente & " "
        If Azienda <> "" Then
            SqlStr = SqlStr & " And dbo." & PFileAA & "Acconti.Azienda = '" & Azienda & "' "
        Else
            SqlStr = SqlStr & " and dbo." & PFileAA & "Acconti.Azienda not in (" & EscludiAziende & ")  "
        End If
        If Commessa1 <> "" Then
            SqlStr = SqlStr & " and (dbo." & PFileAA & "Acconti.Commessa = '" & Commessa1 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa2 & "' or dbo." & PFileAA & "Acconti.Commessa = '" & Commessa3 & "') "
        End If
        SqlStr = SqlStr & " Group By Riga, Gruppo, PrevistoSaldo) as TblBudget "
        SqlStr = SqlStr & "GROUP BY TblBudget.Riga "

        ' Writes only columns UltimoMeseAct + 2 to 12, leaving the actual columns and the column
        ' filled above untouched. For example, UltimoMeseAct 5 fills columns 7 to 12. Zero sums
        ' are skipped so those cells stay blank.
        RecS.Open(SqlStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        While (Not RecS.EOF)
            Riga = RecS.Fields("Riga").Value
            If Riga <> 0 Then
                For Colonna = UltimoMeseAct + 2 To 12
                    If RecS.Fields(Colonna).Value <> 0 Then
                        With Grd1.Cell(Riga, Colonna)
                            .Text = FormattaX(Grd1, RecS.Fields(Colonna).Value, Riga, Colonna)
                        End With

                    End If

                Next Colonna
            End If
            RecS.MoveNext()
        End While
        RecS.Close()

        ' With RadioButton2 checked, the pivot is repeated for AnnoC1 and written to columns 13 to
        ' 24. Fields(Colonna - 12) maps column 13 to the January field. Compared with the
        ' current-year pivot, VAT is not limited to negative totals and Acconti rows are not
        ' included.
        If RadioButton2.Checked Then
            SqlStr = "SELECT TblBudget.Riga, "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "01 THEN Importo ELSE 0 END) AS " & "GEN_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "02 THEN Importo ELSE 0 END) AS " & "FEB_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "03 THEN Importo ELSE 0 END) AS " & "MAR_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "04 THEN Importo ELSE 0 END) AS " & "APR_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "05 THEN Importo ELSE 0 END) AS " & "MAG_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "06 THEN Importo ELSE 0 END) AS " & "GIU_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "07 THEN Importo ELSE 0 END) AS " & "LUG_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "08 THEN Importo ELSE 0 END) AS " & "AGO_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "09 THEN Importo ELSE 0 END) AS " & "SET_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "10 THEN Importo ELSE 0 END) AS " & "OTT_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "11 THEN Importo ELSE 0 END) AS " & "NOV_" & AnnoC1 & ", "
            SqlStr = SqlStr & "SUM(CASE AnnoFin*100+MeseFin WHEN " & AnnoC1 & "12 THEN Importo ELSE 0 END) AS " & "DIC_" & AnnoC1 & " "

            SqlStr = SqlStr & "FROM ("
            SqlStr = SqlStr & "Select Riga, '' as Gruppo, AnnoFin, MeseFin, Sum(NuovoImporto * (1 + PercIVA / 100)) as Importo FROM dbo." & PFile & "BCORettificato_New where AnnoFin = " & AnnoC1 & " and FixDate = " & DataDB
            If Azienda <> "" Then
                SqlStr = SqlStr & " and Azienda = '" & Azienda & "' "
            Else
                SqlStr = SqlStr & " and Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                SqlStr = SqlStr & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')"
            End If
            SqlStr = SqlStr & "Group By Riga, AnnoFin, MeseFin "

            SqlStr = SqlStr & "UNION ALL Select " & PFile & "Partite.Riga, " & PFile & "Partite.Gruppo, Year(Scadenza) as AnnoFin, Month(Scadenza) as MeseFin, Sum(Importo) as Importo From " & PFile & "Partite where Bloccata <> 1 and FixDate = " & DataDB
            If Azienda <> "" Then
                SqlStr = SqlStr & " and dbo." & PFile & "Partite.Azienda = '" & Azienda & "' "
            Else
                SqlStr = SqlStr & " and dbo." & PFile & "Partite.Azienda not in (" & EscludiAziende & ")  "
            End If
            If Commessa1 <> "" Then
                SqlStr = SqlStr & " and (dbo." & PFile & "Partite.Commessa = '" & Commessa1 & "' or dbo." & PFile & "Partite.Commessa = '" & Commessa2 & "' or dbo." & PFile & "Partite.Commessa = '" & Commessa3 & "')"
            End If
            SqlStr = SqlStr & " Group by " & PFile & "Partite.Riga, " & PFile & "Partite.Gruppo, Year(Scadenza), Month(Scadenza) "

            SqlStr = SqlStr & "UNION ALL Select Riga, '' as Gruppo, AnnoFin, MeseFin, Sum(IVA) as Importo From " & PFile & "IVA where IVA <> 0 and FixDate = " & DataDB & " "
            If Azienda <> "" Then
                SqlStr = SqlStr & " and Azienda = '" & Azienda & "' "
            Else
                SqlStr = SqlStr & " and Azienda not in (" & EscludiAziende & ")  "
            End If
            If Commessa1 <> "" Then
                SqlStr = SqlStr & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')"
            End If
            SqlStr = SqlStr & " Group by Riga, AnnoFin, MeseFin "

            SqlStr = SqlStr & " UNION ALL SELECT Riga, '' as Gruppo, Left(PrevistoSaldo,4) as AnnoFin, Right(PrevistoSaldo,2) as MeseFin, Sum(Importo) as NuovoImporto FROM " & PFile & "RegFineMese "
            SqlStr = SqlStr & "WHERE Left(PrevistoSaldo,4) = " & AnnoCorrente + 1 & " and FixDate = " & DataDB
            If Azienda <> "" Then
                SqlStr = SqlStr & " and " & PFile & "RegFineMese.Azienda = '" & Azienda & "' "
            Else
                SqlStr = SqlStr & " and " & PFile & "RegFineMese.Azienda not in (" & EscludiAziende & ") "
            End If
            If Commessa1 <> "" Then
                SqlStr = SqlStr & " and (" & PFile & "RegFineMese.Commessa = '" & Commessa1 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa2 & "' or " & PFile & "RegFineMese.Commessa = '" & Commessa3 & "')"
            End If
            SqlStr = SqlStr & " GROUP BY Riga, Left(PrevistoSaldo,4), Right(PrevistoSaldo,2) "
            SqlStr = SqlStr & ") as TblBudget Where TblBudget.Riga <> 0 "
            SqlStr = SqlStr & "GROUP BY TblBudget.Riga"
            RecS.Open(SqlStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            While (Not RecS.EOF)
                Riga = RecS.Fields("Riga").Value
                For Colonna = 13 To 24
                    If Riga <> 0 Then
                        If RecS.Fields(Colonna - 12).Value <> 0 Then
                            Grd1.Cell(Riga, Colonna).Text = FormattaX(Grd1, RecS.Fields(Colonna - 12).Value, Riga, Colonna)
                        End If
                    End If
                Next Colonna
                RecS.MoveNext()
            End While
            RecS.Close()
        End If

        ' With no actuals, the totals are computed here, before the balance rows. Otherwise
        ' CalcolaTotali is called only after the credit rows have been filled.
        If UltimoMeseAct = 0 Then
            CalcolaTotali()
        End If

        ' When ComboBox2 has a value, rows 29 below the body through row 50 are blanked in the
        ' month columns before the balance rows are rewritten.
        If ComboBox2.Text <> "" Then
            For Colonna = 1 To ColTot
                For Riga = 29 + RigheGrd1 To 50
                    Grd1.Cell(Riga, Colonna).Text = ""
                Next Riga
            Next Colonna
        End If

        ' The outer SELECT has no GROUP BY, so it always yields exactly one row. ISNULL gives 0
        ' for months with no bank balance, and the loop below runs once.
        SqlStr = "SELECT "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 1 THEN Saldo ELSE 0 END),0) AS GEN, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 2 THEN Saldo ELSE 0 END),0) AS FEB, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 3 THEN Saldo ELSE 0 END),0) AS MAR, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 4 THEN Saldo ELSE 0 END),0) AS APR, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 5 THEN Saldo ELSE 0 END),0) AS MAG, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 6 THEN Saldo ELSE 0 END),0) AS GIU, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 7 THEN Saldo ELSE 0 END),0) AS LUG, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 8 THEN Saldo ELSE 0 END),0) AS AGO, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 9 THEN Saldo ELSE 0 END),0) AS [SET], "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 10 THEN Saldo ELSE 0 END),0) AS OTT, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 11 THEN Saldo ELSE 0 END),0) AS NOV, "
        SqlStr = SqlStr & "ISNULL(SUM(CASE Mese WHEN 12 THEN Saldo ELSE 0 END),0) AS DIC "
        SqlStr = SqlStr & "FROM "
        SqlStr = SqlStr & "(SELECT Mese, SUM ( Saldo ) AS Saldo FROM "
        SqlStr = SqlStr & " (Select Mese, Saldo From " & PFile & "SaldiBancaMese WHERE Saldo <> 0  and FixDate = " & DataDB & " and Pdc <> 'AC0408020028'"
        If Azienda <> "" Then
            SqlStr = SqlStr & " And Azienda = '" & Azienda & "' "
        Else
            SqlStr = SqlStr & " and Azienda not in (" & EscludiAziende & ") "
        End If
        ' At MILANO, rows from XX_SaldiBancaMese_Fittizie are added. That table name is used
        ' literally, with no PFile prefix and no FixDate filter.
        If Sede.ToUpper = "MILANO" Then
            SqlStr = SqlStr & " UNION ALL SELECT Mese as Mese, Saldo FROM XX_SaldiBancaMese_Fittizie WHERE Saldo <> 0 "
            If Azienda <> "" Then
                SqlStr = SqlStr & " and Azienda = '" & Azienda & "' "
            Else
                SqlStr = SqlStr & " and Azienda not in (" & EscludiAziende & ") "
            End If
        End If
        SqlStr = SqlStr & ") as Tbl GROUP BY Mese"
        SqlStr = SqlStr & ") as TblTemp"

        ' RecS stays open across the CalcImp lookup, which uses the separate RecNV recordset.
        RecS.Open(SqlStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        CalcImp = 0


        ' When the current month is not the last actual month, the current month's RegFineMese
        ' total is fetched into CalcImp. The company filter here uses the first two characters of
        ' ComboBox1, not Azienda.
        If MeseCorrente <> UltimoMeseAct Then
            SqlStr = "Select Sum(Importo) As Importo From " & PFile & "RegFineMese where FixDate = " & DataDB & " and (PrevistoSaldo = " & (AnnoCorrente * 100 + MeseCorrente)
            If ComboBox1.Text <> "" Then
                SqlStr = SqlStr & " and Azienda = '" & Replace(Mid(ComboBox1.Text, 1, 2), "'", "''") & "') "
            Else
                SqlStr = SqlStr & " and Azienda not in (" & EscludiAziende & ")) "
            End If
            RecNV.Open(SqlStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If IsDBNull(RecNV.Fields("Importo").Value) = False Then
                CalcImp = RecNV.Fields("Importo").Value
            End If
            RecNV.Close()
        End If

        ' Bank balances go to row 32 below the body only when there is no job filter.
        ' Fields(Colonna - 1) maps column 1 to GEN. With no actuals only column 1 is written;
        ' otherwise columns 1 to UltimoMeseAct are written. Example: a month-3 balance of 500 with
        ' CalcImp 20 shows 520 when MeseCorrente is 3.
        While (Not RecS.EOF)
            If Commessa1 = "" Then
                If UltimoMeseAct = 0 Then
                    For Colonna = 1 To 1
                        If Colonna = MeseCorrente Then
                            Grd1.Cell(32 + RigheGrd1, Colonna).Text = FormattaX(Grd1, RecS.Fields(Colonna - 1).Value + CalcImp + TotGenFeb, 32 + RigheGrd1, Colonna)
                        Else
                            Grd1.Cell(32 + RigheGrd1, Colonna).Text = FormattaX(Grd1, RecS.Fields(Colonna - 1).Value + TotGenFeb, 32 + RigheGrd1, Colonna)
                        End If

                    Next Colonna
                Else
                    For Colonna = 1 To UltimoMeseAct
                        If Colonna = MeseCorrente Then
                            Grd1.Cell(32 + RigheGrd1, Colonna).Text = FormattaX(Grd1, RecS.Fields(Colonna - 1).Value + CalcImp + TotGenFeb, 32 + RigheGrd1, Colonna)
                        Else
                            Grd1.Cell(32 + RigheGrd1, Colonna).Text = FormattaX(Grd1, RecS.Fields(Colonna - 1).Value + TotGenFeb, 32 + RigheGrd1, Colonna)
                        End If

                    Next Colonna
                End If
            End If
            RecS.MoveNext()
        End While
        RecS.Close()
        ' Column 26 is cleared and refilled per row from AA_BudgetAFinire. That table has no PFile
        ' prefix and is not filtered by FixDate.
        For Riga = 1 To 25 + RigheGrd1
            Grd1.Cell(Riga, 26).Text = ""
        Next Riga

        SqlStr = "Select Riga, Sum(Importo) as Importo From AA_BudgetAFinire Where Riga <> 0 "
        If Azienda <> "" Then
            SqlStr = SqlStr & " And Azienda = '" & Azienda & "' "
        Else
            SqlStr = SqlStr & " and Azienda not in (" & EscludiAziende & ") "
        End If
        If Commessa1 <> "" Then
            SqlStr = SqlStr & " and (Commessa = '" & Commessa1 & "' or Commessa = '" & Commessa2 & "' or Commessa = '" & Commessa3 & "')"
        End If
        SqlStr = SqlStr & "Group By Riga"
        RecS.Open(SqlStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        While (Not RecS.EOF)
            Riga = RecS.Fields("Riga").Value
            If Riga <> 0 Then
                Grd1.Cell(Riga, 26).Text = FormattaX(Grd1, RecS.Fields("Importo").Value, Riga, 26)
            End If
            RecS.MoveNext()
        End While
        RecS.Close()

        Dim ImpRigaTot As Double = 0
        ' Indices 1 to 24 of ArrayColonneVertically match the grid's month columns.
        Dim ArrayColonneVertically(24) As Double
        Dim Differenza1 As Double = 0
        Dim Differenza As Double = 0

        ' An aggregate with no GROUP BY always returns exactly one row, with IsNull turning an
        ' empty set into zeros. So the EOF test below always passes, and Fields(11) is
        ' always readable.
        SqlStr = "Select IsNull(Sum(Gennaio),0) as Gennaio, IsNull(Sum(Febbraio),0) as Febbraio, IsNull(Sum(Marzo),0) as Marzo, IsNull(Sum(Aprile),0) as Aprile, IsNull(Sum(Maggio),0) as Maggio, IsNull(Sum(Giugno),0) as Giugno, IsNull(Sum(Luglio),0) as Luglio, IsNull(Sum(Agosto),0) as Agosto, IsNull(Sum(Settembre),0) as Settembre, IsNull(Sum(Ottobre),0) as Ottobre, IsNull(Sum(Novembre),0) as Novembre, IsNull(Sum(Dicembre),0) as Dicembre  from dbo." & PFile & "Fidi"
        If Azienda <> "" Then
            SqlStr = SqlStr & " where Azienda = '" & Azienda & "' "
        Else
            SqlStr = SqlStr & " where Azienda not in (" & EscludiAziende & ")  "
        End If
        SqlStr = SqlStr & " and FixDate = " & DataDB

        RecS.Open(SqlStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        For Colonna = 1 To 12
            ArrayColonneVertically(Colonna) = 0
        Next Colonna

        If Not RecS.EOF Then
            For Colonna = 1 To 12
                ArrayColonneVertically(Colonna) = RecS.Fields(Colonna - 1).Value
            Next Colonna
        End If

        ' Every next-year index from 13 to 24 takes the December credit figure, Fields(11).
        For Colonna = 13 To 24
            ArrayColonneVertically(Colonna) = RecS.Fields(11).Value
        Next Colonna

        RecS.Close()
        ' Blank row 34 cells are set to 0 so the CDbl calls below cannot fail on an empty
        ' string. Column 1 is left unformatted.
        For Colonna = 1 To ColTot
            If Grd1.Cell(34 + RigheGrd1, Colonna).Text = "" Then
                Grd1.Cell(34 + RigheGrd1, Colonna).Text = 0
            End If
            If Colonna <> 1 Then
                Grd1.Cell(34 + RigheGrd1, Colonna).Text = Formatta(Grd1, Grd1.Cell(34 + RigheGrd1, Colonna).Text, 34 + RigheGrd1, Colonna)
            End If
        Next Colonna

        ' Without a job filter, each column of row 33 gets the credit figure plus the running sum
        ' of row 34 from column 1 up to that column. Example: row 34 values 10, 20 and 30 with a
        ' credit of 100 give column 3 = 100 + 60 = 160. With CheckBox2 checked, each row 34 value
        ' is multiplied by 1000 first.
        If Commessa1 = "" Then
            'giro x colonna mensile
            For Colonna = 1 To ColTot
                'ricalcolo totali
                ImpRigaTot = 0
                If CheckBox2.Checked Then
                    For Riga = 1 To Colonna
                        ImpRigaTot = ImpRigaTot + (CDbl(Grd1.Cell(34 + RigheGrd1, Riga).Text) * 1000)
                    Next Riga
                Else
                    For Riga = 1 To Colonna
                        ImpRigaTot = ImpRigaTot + CDbl(Grd1.Cell(34 + RigheGrd1, Riga).Text)
                    Next Riga
                End If
                ArrayColonneVertically(Colonna) = ArrayColonneVertically(Colonna) + ImpRigaTot
                Grd1.Cell(33 + RigheGrd1, Colonna).Text = FormattaX(Grd1, ArrayColonneVertically(Colonna), 33 + RigheGrd1, Colonna)
            Next
        End If
        If UltimoMeseAct <> 0 Then
            CalcolaTotali()
        End If

        If Commessa1 = "" Then
            Dim ColoTemp As Integer
            If UltimoMeseAct = 0 Then
                ColoTemp = 1
            Else
                ColoTemp = UltimoMeseAct
            End If
            ' The forecast bank balance chains from the previous column: previous row 32 plus this
            ' month's row 26. For example, 100 + (-30) = 70. The start column must already hold a
            ' number, which the bank-balance loop above supplies. With no actuals, column 1 is the seed and
            ' the chain starts at column 2.
            For Colonna = ColoTemp + 1 To ColTot
                Differenza = 0
                ' Blank row 26 cells are set to "0" in the grid itself so CDbl can parse them,
                ' which leaves a visible 0 in those cells.
                If Grd1.Cell(26 + RigheGrd1, Colonna).Text = "" Then
                    Grd1.Cell(26 + RigheGrd1, Colonna).Text = "0"
                End If
                Grd1.Cell(32 + RigheGrd1, Colonna).Text = Formatta(Grd1, (CDbl(Grd1.Cell(32 + RigheGrd1, Colonna - 1).Text) + CDbl(Grd1.Cell(26 + RigheGrd1, Colonna).Text)) + Differenza, 32 + RigheGrd1, Colonna)
            Next Colonna
        End If

        ' Row 35 adds the row 32 bank balance to the row 33 credit figure, counting an empty row
        ' 32 as 0; for example, 70 and 160 give 230. Row 33 always has text here because the
        ' credit loop runs under the same Commessa1 test over the same columns.
        If Commessa1 = "" Then
            For Colonna = 1 To ColTot
                If Grd1.Cell(32 + RigheGrd1, Colonna).Text <> "" Then
                    Differenza1 = Grd1.Cell(32 + RigheGrd1, Colonna).Text
                Else
                    Differenza1 = 0
                End If
                Grd1.Cell(35 + RigheGrd1, Colonna).Text = Formatta(Grd1, Differenza1 + CDbl(Grd1.Cell(33 + RigheGrd1, Colonna).Text), 35 + RigheGrd1, Colonna)
            Next Colonna
        End If


        ' At MILANO, row 37 accumulates Grd2 row 9 across columns 1 to ColonneCF - 1 and adds the
        ' current column's row 35 value. Example: Grd2 values 5 and 7, with 100 in row 35 of
        ' column 2, give 112 in column 2. Every Grd2 cell read must hold numeric text for CDbl.
        If Sede.ToUpper = "MILANO" Then
            Dim RiportoPrec As Double = 0
            Dim RiportoAtt As Double = 0
            For Colonna = 1 To ColonneCF - 1
                RiportoPrec = RiportoPrec + CDbl(Grd2.Cell(9, Colonna).Text)

                If Grd1.Cell(35, Colonna).Text <> "" Then
                    RiportoAtt = Grd1.Cell(35, Colonna).Text
                Else
                    RiportoAtt = 0
                End If
                Grd1.Cell(37, Colonna).Text = Formatta(Grd1, RiportoAtt + RiportoPrec, 37, Colonna)
            Next Colonna
        End If

        ' Runs only for TipoUtente 0 or 3 without a job filter. Outside MILANO, the opening
        ' balance comes from AA_Saldi1_1, or AA_Saldi1_1_2018 when AnnoCorrente is 2018. At MILANO
        ' it comes from XX_SaldiBanca_3112 for the previous year. The result is divided by 1000
        ' when CheckBox2 is checked.
        If (TipoUtente = 0 Or TipoUtente = 3) And Commessa1 = "" Then
            Dim Saldo As Double = 0
            If Sede.ToUpper <> "MILANO" Then
                Sql = "Select Sum(Saldo) as Saldo from AA_Saldi1_1 where Saldo <> 0 "
                If AnnoCorrente = 2018 Then
                    Sql = "Select Sum(Saldo) as Saldo from AA_Saldi1_1_2018 where Saldo <> 0 "
                End If
                If ComboBox1.Text <> "" Then
                    Sql = Sql & " and Azienda = '" & Replace(Mid(ComboBox1.Text, 1, 2), "'", "''") & "' "
                Else
                    Sql = Sql & " and Azienda not in (" & EscludiAziende & ") "
                End If
            Else
                Sql = "Select Sum(Saldo) as Saldo from XX_SaldiBanca_3112 where BalanceYear = " & AnnoCorrente - 1
                If ComboBox1.Text <> "" Then
                    Sql = Sql & " and Azienda = '" & Replace(Mid(ComboBox1.Text, 1, 2), "'", "''") & "' "
                Else
                    Sql = Sql & " and Azienda not in (" & EscludiAziende & ")  "
                End If
            End If
            RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If IsDBNull(RSElenco.Fields("Saldo").Value) = False Then
                Saldo = RSElenco.Fields("Saldo").Value
                If CheckBox2.Checked Then
                    Saldo = Saldo / 1000
                End If
            End If
            ' Column 1 of row 39 is the opening balance plus row 26, plus row 30 if not blank,
            ' minus row 32. Example: 1000 + 50 + 10 - 900 = 160.
            Saldo = Saldo + CDbl(Grd1.Cell(26 + RigheGrd1, 1).Text)
            If Grd1.Cell(30 + RigheGrd1, 1).Text <> "" Then
                Saldo = Saldo + CDbl(Grd1.Cell(30 + RigheGrd1, 1).Text)
            End If
            Saldo = Saldo - CDbl(Grd1.Cell(32 + RigheGrd1, 1).Text)

            'REVISIONE DEL CALCOLO CONTO CORRENTE SALDO
            Grd1.Cell(39 + RigheGrd1, 1).Text = Formatta(Grd1, Saldo, 39 + RigheGrd1, 1)

            ' For columns 2 to 12, the previous column's row 32 takes the place of the opening
            ' balance. Row 30 is added only for columns up to UltimoMeseAct, and row 32 is
            ' subtracted only when numeric. Example: 900 + 40 - 930 = 10.
            For Colonna = 2 To 12
                Saldo = 0
                If Grd1.Cell(32 + RigheGrd1, (Colonna - 1)).Text <> "" Then
                    Saldo = Grd1.Cell(32 + RigheGrd1, (Colonna - 1)).Text
                End If
                Saldo = Saldo + CDbl(Grd1.Cell(26 + RigheGrd1, Colonna).Text)
                If Grd1.Cell(30 + RigheGrd1, Colonna).Text <> "" And Colonna <= UltimoMeseAct Then
                    Saldo = Saldo + CDbl(Grd1.Cell(30 + RigheGrd1, Colonna).Text)
                End If
                If IsNumeric(Grd1.Cell(32 + RigheGrd1, Colonna).Text) Then
                    Saldo = Saldo - CDbl(Grd1.Cell(32 + RigheGrd1, Colonna).Text)
                End If
                Grd1.Cell(39 + RigheGrd1, Colonna).Text = Formatta(Grd1, Saldo, 39 + RigheGrd1, Colonna)
            Next Colonna

            RSElenco.Close()

        End If

        ' Row 30 keeps its actual columns. When the last actual month is before the current month,
        ' it also keeps column UltimoMeseAct + 1, and later columns are blanked. Example:
        ' UltimoMeseAct 4 with MeseCorrente 6 keeps columns 1 to 5.
        If UltimoMeseAct = MeseCorrente Then
            For Colonna = UltimoMeseAct + 1 To ColTot
                Grd1.Cell(30 + RigheGrd1, Colonna).Text = ""
            Next Colonna
        Else
            For Colonna = UltimoMeseAct + 2 To ColTot
                Grd1.Cell(30 + RigheGrd1, Colonna).Text = ""
            Next Colonna
        End If

    End Sub

End Class
