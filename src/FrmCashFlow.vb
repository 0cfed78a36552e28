' Part of a cash flow form: it declares the form's controls and handles its closing and keyboard
' events. On close, it saves the extra forecast data only when RadioButton3 is selected, CheckBox2
' is unchecked and Abil_InputExtraCF is set. In that case it replaces every row of the
' PFile-prefixed PrevisionaliExtra table with eight rows built from PrevExtra, all inside one
' transaction. A failed save rolls back, reports the error and keeps the form open. Escape
' switches from GroupBox2 back to GroupBox1.
Imports BaiqiSoft.GridControl
Imports QRCoder.QRCodeGenerator
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports Chilkat
Imports System.Data.SqlClient

Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form

    Friend WithEvents Grd2 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CmdGrafico As System.Windows.Forms.Button
    Friend WithEvents CmdExcel As System.Windows.Forms.Button
    Friend WithEvents CmdStampa As System.Windows.Forms.Button
    Friend WithEvents CmdFine As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents CmdRinuncia As System.Windows.Forms.Button
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CmdNuovaRiga As System.Windows.Forms.Button
    Friend WithEvents ComboBoxAziende As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxImporto As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents CmdRegistra As System.Windows.Forms.Button
    Friend WithEvents CmdStampaAppalti As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button

	Private Sub FrmCashFlow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Indice As Integer, Indice1 As Integer
		Dim SQLStr As String
		Dim ValoreStr As String
		Dim ValoreStr1 As String

		If RadioButton3.Checked Then
			If Not CheckBox2.Checked And Abil_InputExtraCF Then
				Try
					' The delete and all eight inserts share one transaction, so a failing insert
					' cannot leave the table empty or only partly refilled.
					Db.BeginTrans()
					'Salva su DB i dati acquisiti
					Db.Execute("Delete from " & PFile & "PrevisionaliExtra")

					' Each row holds the index 1 to 8, the 24 numeric columns of PrevExtra, the
					' text in column 25 and the text of Label4.
					For Indice = 1 To 8
						SQLStr = "Insert INTO " & PFile & "PrevisionaliExtra Values (" & Indice & ", "
						For Indice1 = 1 To 24
							' CStr formats the number with the current culture, so a decimal comma
							' may appear: 1234.5 gives "1234,5", and the Replace below turns it
							' into "1234.5", a valid SQL numeric literal.
							ValoreStr1 = CStr(CDbl(PrevExtra(Indice, Indice1)))
							ValoreStr = Replace(CStr(CDbl(ValoreStr1)), ",", ".")
							SQLStr = SQLStr & ValoreStr & ", "
						Next
						' Outside Milano, the first two fields of Label4 are swapped before
						' saving: "ab/cd/efgh" becomes Mid(4,3) "cd/" plus Mid(1,2) "ab" plus
						' Mid(6) "/efgh", giving "cd/ab/efgh".
						If Sede.ToUpper = "MILANO" Then
							' Single quotes are doubled so that text in column 25 or Label4 cannot
							' end the SQL string literal early.
							SQLStr = SQLStr & "'" & Replace(PrevExtra(Indice, 25), "'", "''") & "', '" & Replace(Label4.Text, "'", "''") & "')"
						Else
							SQLStr = SQLStr & "'" & Replace(PrevExtra(Indice, 25), "'", "''") & "', '" & Replace(Mid(Label4.Text, 4, 3) & Mid(Label4.Text, 1, 2) & Mid(Label4.Text, 6), "'", "''") & "')"
						End If

						Db.Execute(SQLStr)
					Next

					Db.CommitTrans()
				Catch ex As Exception
					' The cursor is reset before the message box, so it does not stay busy while
					' the error is shown.
					Cursor.Current = Cursors.Default
					Db.RollbackTrans()
					MsgBox(ErrorToString())
					' The form stays open with its extras, so the toolbar stays hidden and the active flag
					' set.
					e.Cancel = True
					Exit Sub
				End Try
			End If
		End If
		' This is reached only when no save was needed or the save committed, because a failure
		' exits after cancelling the close.
		FrmMDI.ToolBar1.Visible = True
		frm_CashFlow_attivo = False
	End Sub

	Private Sub FrmCashFlow_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown


	End Sub

	Private Sub FrmCashFlow_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		' Escape returns from the detail panel to the selection panel.
		If Asc(e.KeyChar) = Keys.Escape And GroupBox2.Visible Then
			GroupBox2.Visible = False
			GroupBox1.Visible = True
		End If
	End Sub

	Private Sub FrmCashFlow_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

	End Sub

End Class
