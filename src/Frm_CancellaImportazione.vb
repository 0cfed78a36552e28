''' <summary>
''' Lets the user pick an archived extraction, identified by its FixDate timestamp, and either
''' delete it or move it back into the working tables, depending on the global ModoArchiviazione.
''' The load handler fills the combo from the distinct FixDate values of ZZ_Actual. The button
''' handler parses the chosen text back into a SQL datetime literal that filters every ZZ_ table.
''' Mode 1 deletes that FixDate from each ZZ_ archive table. Mode 2 empties each matching XX_ table,
''' copies the snapshot's rows into it, then removes the snapshot and its ZZ_Periodi row, all inside
''' one transaction on Db that is rolled back on any exception.
''' </summary>
Public Class Frm_CancellaImportazione

    Private Sub CmdCancella_Click(sender As Object, e As EventArgs) Handles CmdCancella.Click
        ' Estrazione holds the combo text, and only its first 19 characters (the dd/MM/yyyy
        ' HH:mm:ss timestamp) are read, so the " - description" suffix added at load time is
        ' ignored.
        Dim Estrazione As Object, SqlDat As String

        If ComboBox1.Text = "" Then
            MsgBox("Scegliere una data valida!")
            Exit Sub
        End If

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Values other than 1 and 2 run neither branch and fall straight through to closing the
        ' form.
        Select Case ModoArchiviazione
            Case 1 'modalita cancellazione
                If MsgBox("Si è sicuri di voler eliminare questa estrazione?", vbQuestion + vbYesNo + vbDefaultButton2, "Cancellazione di una estrazione") = vbYes Then
                    Estrazione = ComboBox1.Text
                    ' The text is read by position: characters 7-10 give the year, 4-5 the month,
                    ' 1-2 the day and 12-19 the time. So "dd/MM/yyyy HH:mm:ss" becomes 'yyyy-MM-dd
                    ' HH:mm:ss' inside CONVERT, matching the format the combo was filled with.
                    ' Text in any other layout yields a wrong or invalid literal.
                    SqlDat = "CONVERT(DATETIME, '" + Mid(Estrazione, 7, 4) + "-" + Mid(Estrazione, 4, 2) + "-" + Mid(Estrazione, 1, 2) + " " + Mid(Estrazione, 12, 8) + "', 102)"

                    Try
                        ' All thirteen deletes share one transaction, so an error on any table
                        ' leaves the archive as it was rather than half deleted.
                        Db.BeginTrans()

                        Db.Execute("Delete From ZZ_Actual where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_Actual_Fittizie where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_BCORettificato_New where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_BilanciPerCommesse where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_Fidi where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_IVA where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_Partite where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_PartiteAcconti where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_PrevisionaliExtra where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_RegFineMese where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_SaldiBanca where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_SaldiBancaMese where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_SaldiBancaMese_Fittizie where FixDate = " + SqlDat)

                        Db.CommitTrans()
                    Catch ex As Exception
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        ' Undoes whichever of the deletes had already run before the exception.
                        Db.RollbackTrans()
                        MsgBox(ErrorToString)
                        Exit Sub
                    End Try

                    MsgBox("Operazione effettuata con successo")
                    ComboBox1.Items.Clear()
                    ' The refreshed list shows dates only, newest first, without the period
                    ' description that the load handler appends.
                    RSElenco.Open("Select FixDate From ZZ_Actual Group by FixDate order By FixDate Desc", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    Do While Not RSElenco.EOF
                        ComboBox1.Items.Add(Format(RSElenco.Fields(0).Value, "dd/MM/yyyy HH:mm:ss"))
                        RSElenco.MoveNext()
                    Loop
                    RSElenco.Close()
                End If
            Case 2 'modalita ripristino
                If MsgBox("Si è sicuri di voler ripristinare questa estrazione?", vbQuestion + vbYesNo + vbDefaultButton2, "Cancellazione di una estrazione") = vbYes Then
                    Estrazione = ComboBox1.Text
                    ' Same positional parse as in the delete branch, producing the same literal
                    ' for the same combo entry.
                    SqlDat = "CONVERT(DATETIME, '" + Mid(Estrazione, 7, 4) + "-" + Mid(Estrazione, 4, 2) + "-" + Mid(Estrazione, 1, 2) + " " + Mid(Estrazione, 12, 8) + "', 102)"

                    Try
                        Db.BeginTrans()

                        ' Each XX_ table is emptied completely before the copy, so after a restore
                        ' it holds only the chosen snapshot's rows. Select * relies on the ZZ_ and
                        ' XX_ tables having the same columns in the same order.
                        Db.Execute("Truncate Table XX_Actual")
                        Db.Execute("INSERT INTO XX_Actual Select * from ZZ_Actual where FixDate = " + SqlDat)
                        Db.Execute("Truncate Table XX_Actual_Fittizie")
                        Db.Execute("INSERT INTO XX_Actual_Fittizie Select * from ZZ_Actual_Fittizie where FixDate = " + SqlDat)
                        Db.Execute("Truncate Table XX_BCORettificato_New")
                        Db.Execute("INSERT INTO XX_BCORettificato_New Select * from ZZ_BCORettificato_New where FixDate = " + SqlDat)
                        Db.Execute("Truncate Table XX_BilanciPerCommesse")
                        Db.Execute("INSERT INTO XX_BilanciPerCommesse Select * from ZZ_BilanciPerCommesse where FixDate = " + SqlDat)
                        Db.Execute("Truncate Table XX_Fidi")
                        Db.Execute("INSERT INTO XX_Fidi Select * from ZZ_Fidi  where Fixdate = " + SqlDat)
                        Db.Execute("Truncate Table XX_IVA")
                        Db.Execute("INSERT INTO XX_IVA Select * from ZZ_IVA where FixDate = " + SqlDat)

                        Db.Execute("Truncate Table XX_Partite")
                        ' Explicit column lists are used here because the columns differ:
                        ' ZZ_Partite's IdPrimaNota is written into XX_Partite's NMov.
                        Db.Execute("Insert into XX_Partite (Azienda, IdPartite, NMov, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, FixDate, RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata, TBModified) (Select Azienda, IdPartite, IdPrimaNota, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, FixDate, RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata, TBModified FROM ZZ_Partite where FixDate = " + SqlDat + ")")


                        Db.Execute("Truncate Table XX_PartiteAcconti")
                        ' Every column is listed except TBModified, which this copy does not carry
                        ' over into XX_PartiteAcconti.
                        Db.Execute("Insert into XX_PartiteAcconti (Azienda, IdPartite, NMov, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, FixDate, RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata) (Select Azienda, IdPartite, NMov, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, FixDate, RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata FROM ZZ_PartiteAcconti where FixDate = " + SqlDat + ")")


                        Db.Execute("Truncate Table XX_PrevisionaliExtra")
                        Db.Execute("INSERT INTO XX_PrevisionaliExtra Select * from ZZ_PrevisionaliExtra where FixDate = " + SqlDat)
                        Db.Execute("Truncate Table XX_RegFineMese")
                        Db.Execute("INSERT INTO XX_RegFineMese Select * from ZZ_RegFineMese where FixDate = " + SqlDat)
                        Db.Execute("Truncate Table XX_SaldiBanca")
                        Db.Execute("INSERT INTO XX_SaldiBanca Select * from ZZ_SaldiBanca where FixDate = " + SqlDat)
                        Db.Execute("Truncate Table XX_SaldiBancaMese")
                        Db.Execute("INSERT INTO XX_SaldiBancaMese Select * from ZZ_SaldiBancaMese where FixDate = " + SqlDat)
                        Db.Execute("Truncate Table XX_SaldiBancaMese_Fittizie")
                        Db.Execute("INSERT INTO XX_SaldiBancaMese_Fittizie Select * from ZZ_SaldiBancaMese_Fittizie where FixDate = " + SqlDat)

                        ' Deleting the copied rows from the archive turns the restore into a move:
                        ' once committed, the snapshot no longer appears in the list.
                        Db.Execute("Delete From ZZ_Actual where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_Actual_Fittizie where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_BCORettificato_New where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_BilanciPerCommesse where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_Fidi where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_IVA where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_Partite where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_PartiteAcconti where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_PrevisionaliExtra where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_RegFineMese where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_SaldiBanca where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_SaldiBancaMese where FixDate = " + SqlDat)
                        Db.Execute("Delete From ZZ_SaldiBancaMese_Fittizie where FixDate = " + SqlDat)
                        ' Its period goes too, or archiving the extraction again would repeat it.
                        Db.Execute("Delete From ZZ_Periodi where FixDate = " + SqlDat)

                        ' Only here do the truncates, copies and deletes become permanent. On any
                        ' exception before this point, the catch below calls RollbackTrans
                        ' instead.
                        Db.CommitTrans()

                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

                        MsgBox("Operazione effettuata con successo")
                    Catch ex As Exception
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        Db.RollbackTrans()
                        MsgBox(ErrorToString)
                        Exit Sub
                    End Try

                    Me.Close()
                End If
        End Select

        ' Reached whether the operation succeeded or the user answered No, so the form closes in
        ' both cases. Failures leave earlier through Exit Sub.
        Me.Close()
    End Sub

    Private Sub Frm_CancellaImportazione_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBox1.Items.Clear()
        ' The left join keeps snapshots that have no row in ZZ_Periodi. The list is sorted by
        ' description, then newest date first.
        RSElenco.Open("Select A.FixDate, B.Descrizione From ZZ_Actual as A Left Join ZZ_Periodi as B on A.FixDate = B.FixDate Group by A.FixDate, B.Descrizione order By b.Descrizione, A.FixDate Desc", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not RSElenco.EOF
            ' Each entry starts with the 19-character timestamp that the click handler parses by
            ' position, so this format string must stay in step with that parsing. The period
            ' description follows after " - ".
            ComboBox1.Items.Add(Format(RSElenco.Fields(0).Value, "dd/MM/yyyy HH:mm:ss") + " - " & RSElenco.Fields(1).Value)
            RSElenco.MoveNext()
        Loop
        RSElenco.Close()

        ' Mode 2 reuses the same form and button for the restore, only relabelled. Other modes
        ' keep the existing labels.
        If ModoArchiviazione = 2 Then
            CmdCancella.Text = "Trasferisci"
            Label1.Text = "Selezionare l'importazione da trasferire ......."
            Me.Text = "Riprendi una precedente elaborazione"
        End If
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        ' Closes the form without touching the database.
        Me.Close()
    End Sub
End Class
