' Builds, for the cash-flow form, one SQL query that totals amounts per commessa into twelve month
' columns. It uses the company picked in ComboBox1, the year in AnnoCorrente and the extraction
' timestamp in Label4. The button handler reads these inputs, turns the timestamp into a CONVERT
' expression, splices everything into the query text and then flattens that text to one line.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions

Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows from the unioned sources are first summed per commessa and month. CASE then moves each
    ''' total into its month's column, with zeros in the others, and the outer Sum per commessa
    ''' collapses these into one row of twelve months. Doubling single quotes keeps a quote in the
    ''' company code from ending the SQL literal.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        'Genera query per tutte le commesse selezionate

        Dim gstrAzienda As String = Replace(ComboBox1.Text.Substring(0, 2), "'", "''")

        Dim FixDate As Object = Label4.Text
        ' Expects Label4 to hold a day/month/year timestamp with the time starting at character
        ' 12. Characters 7-10 give the year, 4-5 the month, 1-2 the day and 12-19 the time,
        ' rebuilt as year-month-day so CONVERT style 102 can read it. Shorter text makes Mid
        ' return fewer characters rather than fail.
        Dim FixDate_Key As String = "CONVERT(DATETIME, '" + Mid(FixDate, 7, 4) + "-" + Mid(FixDate, 4, 2) + "-" + Mid(FixDate, 1, 2) + " " + Mid(FixDate, 12, 8) + "', 102)"

        ' Months up to UltimoMeseAct take actual postings and month-end adjustments, while the later
        ' ones take revised budget, advances, open invoices and later adjustments, all of the year
        ' and extraction shown. SET is bracketed because it is a reserved word in SQL.
        Dim strQuery As String = "Select Commessa, 
Sum(GEN) as GEN,
Sum(FEB) as FEB,
Sum(MAR) as MAR,
Sum(APR) as APR,
Sum(MAG) as MAG,
Sum(GIU) as GIU,
Sum(LUG) as LUG,
Sum(AGO) as AGO,
Sum([SET]) as [SET],
Sum(OTT) as OTT,
Sum(NOV) as NOV,
Sum(DIC) as DIC
From (

Select Commessa,
Case when MeseFin = 1 then Importo else 0 End as GEN,
Case when MeseFin = 2 then Importo else 0 End as FEB,
Case when MeseFin = 3 then Importo else 0 End as MAR,
Case when MeseFin = 4 then Importo else 0 End as APR,
Case when MeseFin = 5 then Importo else 0 End as MAG,
Case when MeseFin = 6 then Importo else 0 End as GIU,
Case when MeseFin = 7 then Importo else 0 End as LUG,
Case when MeseFin = 8 then Importo else 0 End as AGO,
Case when MeseFin = 9 then Importo else 0 End as [SET],
Case when MeseFin = 10 then Importo else 0 End as OTT,
Case when MeseFin = 11 then Importo else 0 End as NOV,
Case when MeseFin = 12 then Importo else 0 End as DIC
From (


Select Commessa, MeseFin, Sum(Importo) as Importo from (

SELECT Commessa, Importo, MeseFin FROM XX_Actual Left Join AA_PdC on XX_Actual.PdC = AA_PdC.PdC Where Riga = 2 and AnnoFin = " + AnnoCorrente + " and MeseFin <= " + CStr(UltimoMeseAct) + " and FixDate = " + FixDate_Key + " and XX_Actual.Azienda = '" + gstrAzienda + "' 

UNION ALL 

Select Commessa, Importo, Right(PrevistoSaldo,2) FROM XX_RegFineMese Where Riga = 2 and Left(PrevistoSaldo,4) = " + AnnoCorrente + " and Right(PrevistoSaldo,2) <= " + CStr(UltimoMeseAct) + " and FixDate = " + FixDate_Key + " and Azienda = '" + gstrAzienda + "' 

Union all

Select Commessa, Importo, MeseFin from (
SELECT XX_BCORettificato_New.Commessa, NuovoImporto as Importo, MeseFin, Azienda FROM XX_BCORettificato_New LEFT JOIN AA_PdC on XX_BCORettificato_New.PdC = AA_PdC.PdC  WHERE NuovoImporto <> 0 and AnnoFin = " + AnnoCorrente + " AND MeseFin > " + CStr(UltimoMeseAct) + " and Riga = 2 and FixDate = " + FixDate_Key + " and XX_BCORettificato_New.Azienda = '" + gstrAzienda + "'

UNION ALL 

Select Commessa, Importo, Right(Cast(PrevistoSaldo as varchar),2), Azienda FROM AA_Acconti where Left(Cast(PrevistoSaldo as varchar),4) = " + AnnoCorrente + " AND  Right(Cast(PrevistoSaldo as varchar),2) > " + CStr(UltimoMeseAct) + " AND Riga = 2 and dbo. AA_Acconti.Azienda = '" + gstrAzienda + "'  

UNION ALL 

SELECT Commessa, Importo, Month(Scadenza), Azienda FROM XX_Partite WHERE Year(Scadenza) = " + AnnoCorrente + " AND Month(Scadenza) > " + CStr(UltimoMeseAct) + "  and Bloccata <> 1 and Riga = 2 and FixDate = " + FixDate_Key + " and Azienda = '" + gstrAzienda + "'

UNION ALL 

SELECT Commessa, Importo, Right(PrevistoSaldo,2), Azienda FROM XX_RegFineMese WHERE Left(PrevistoSaldo,4) = " + AnnoCorrente + " and Right(PrevistoSaldo,2) > " + CStr(UltimoMeseAct) + " and Riga = 2 and FixDate = " + FixDate_Key + ") as Tbl Where Importo <> 0  and Tbl.Azienda = '" + gstrAzienda + "') as Tbl 

Group By Commessa, MeseFin) as Tbl2
Group By Commessa, Importo, MeseFin) AS Tbl3

Group By Commessa"

        ' Line breaks and tabs from the multi-line literal become single spaces. SQL treats them
        ' alike, so the query's meaning is unchanged while its text becomes one line.
        strQuery = Replace(strQuery, vbCrLf, " ")
        strQuery = Replace(strQuery, vbTab, " ")


    End Sub

End Class
