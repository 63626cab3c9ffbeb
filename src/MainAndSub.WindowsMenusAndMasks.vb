' Provides helpers for the main MDI window: opening the PDF help guide, enabling or closing groups
' of child and open forms, setting the main menu's enabled and checked states for the mode in
' gintModeFLG and the undo state in ItteModosi, and turning a two-dimensional integer table into a
' delimited string and back. Shared state includes gstrAplPath, GstrNameOfHelpP, PRCHelp,
' PINFHelp, gintDay and gintHour. fstriNMComp and fstriNMExpand only agree on the string layout
' when both run with the same gintDay and gintHour.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Partial Module MainAndSub


	''' <summary>
	''' Reuses a viewer process found by the name remembered from an earlier launch if its window
	''' title contains the guide's file name, and otherwise starts the PDF with its associated
	''' program.
	''' </summary>
	Public Sub subHELPOpen(ByVal iD As String)

		'日付：2007/04/12

		Dim ary() As System.Diagnostics.Process
		Dim i As Integer

		Try
			If (Not System.IO.File.Exists(gstrAplPath & "\詳細ガイド.pdf")) Then
				MsgBox("ヘルプ用のファイルが見つかりません。再インストールにより復旧してください。")
				Exit Sub
			End If
			' An empty name means no viewer has been recorded yet, so the search is skipped and a
			' new launch follows.
			If Not GstrNameOfHelpP = "" Then
				ary = System.Diagnostics.Process.GetProcessesByName(GstrNameOfHelpP)
				For i = 0 To ary.Length - 1
					If ary(i).MainWindowTitle.Contains("詳細ガイド.pdf") Then
						AppActivate(ary(i).Id)
						Exit Sub
					End If
				Next
			End If

			PRCHelp = New Process

			' プロセスにスタートアップ情報を設定する
			PINFHelp = New ProcessStartInfo(gstrAplPath & "\詳細ガイド.pdf")
			PINFHelp.WindowStyle = Diagnostics.ProcessWindowStyle.Normal
			PRCHelp.StartInfo = PINFHelp

			' プロセスの開始
			PRCHelp.Start()

			' ProcessName can throw if the started process has already exited or no process is
			' attached, and the inner Try keeps that from showing the error message.
			Try
				GstrNameOfHelpP = PRCHelp.ProcessName
				' SaveSetting writes the name to the registry, so the search above can work on the
				' next run.
				SaveSetting("rensaTorT", "USER", "NameOfHelp", GstrNameOfHelpP)
			Catch ex As Exception
			End Try

		Catch ex As Exception
			PRCHelp = Nothing
			MsgBox("ヘルプを開けませんでした。実行中にエラーが発生しました。")
		End Try
	End Sub

	''' <summary>
	''' Sets Enabled on each MDI child except the one named mdi2020, skipping disposed forms, and
	''' returns the open form count minus one; for example, the main form plus three others gives 3.
	''' </summary>
	Function subEnabledAll(ByRef inST As Boolean) As Integer

		'日付：2007/04/23

		Dim Aform As System.Windows.Forms.Form

		For Each Aform In MainForm.Instance.MdiChildren
			If (Not ("mdi2020" = Aform.Name)) Then
				If (Not Aform.IsDisposed) Then
					Aform.Enabled = inST
				End If
			End If
		Next

		subEnabledAll = Application.OpenForms.Count - 1
	End Function

	Function subUNLoadAll() As Integer

		'日付：2022/09/10
		With MainForm.Instance
			' Children are disabled first so they take no input while the loop below closes them.
			Array.ForEach(Of Form)(.MdiChildren, Sub(Aform) Aform.Enabled = False)
		End With


' Closing a form changes Application.OpenForms while it is being enumerated, so after each close
' the loop restarts from here, with DoEvents letting the close be processed; it ends when no
' visible form other than the main one remains, and hidden forms stay open.
REPEAT1:
		For Each Aform As System.Windows.Forms.Form In Application.OpenForms()

			If Not MainForm.Instance Is Aform Then

				If Aform.Visible Then
					Aform.Close()
					Application.DoEvents()
					GoTo REPEAT1
				End If

			End If
		Next
		subUNLoadAll = Application.OpenForms.Count - 1
	End Function

	''' <summary>
	''' Closes every MDI child except mdi2020, and except frmTenall2 when gintSINTYOK is 1, which is
	''' restored to a normal window instead; On Error Resume Next keeps any error from reaching the
	''' caller.
	''' </summary>
	Function subUNLoadAllWithOutAI() As Integer

		'日付：2022/09/06
		On Error Resume Next
		With MainForm.Instance
			Array.ForEach(Of Form)(.MdiChildren, Sub(aobj)
													 If "mdi2020" <> aobj.Name Then
														 If Not (gintSINTYOK = 1 And "frmTenall2" = aobj.Name) Then
															 aobj.Close()
														 Else
															 aobj.WindowState = FormWindowState.Normal
														 End If
													 End If
												 End Sub)
		End With

		subUNLoadAllWithOutAI = Application.OpenForms.Count - 1
	End Function

	Sub subUNLoadSetteiTOnly()

		'日付：2022/09/20
		On Error Resume Next

		With MainForm.Instance
			Array.ForEach(Of Form)(.MdiChildren, Sub(aobj)
													 ' Only the child that is PrnSetT.Instance passes
													 ' this test, so at most that one form is closed.
													 If Not (MainForm.Instance Is aobj) And PrnSetT.Instance Is aobj Then
														 If Not aobj.IsDisposed Then
															 aobj.Close()
														 End If
													 End If
												 End Sub)
		End With
		Call System.GC.Collect()


	End Sub
	''' <summary>
	''' Closes every MDI child whose Name differs from strMe and returns the open form count minus
	''' one.
	''' </summary>
	Function subUNLoadWithoutME(ByVal strMe As String) As Integer

		'日付：2005/04/30

		With MainForm.Instance
			Array.ForEach(Of Form)(.MdiChildren, Sub(aobj)
													 If aobj.Name <> strMe Then
														 aobj.Close()
													 End If
												 End Sub)
		End With

		Call System.GC.Collect()

		subUNLoadWithoutME = Application.OpenForms.Count - 1
	End Function
	Sub subMenuSET()

		On Error Resume Next
		' Values other than 0 to 3 leave every menu item as it was.
		Select Case gintModeFLG

			Case 0 'つぎを選択後
				With MainForm.Instance
					.menuFile.Enabled = True
					.menuShinki.Enabled = True
					.menuOpen.Enabled = True
					.menuSave.Enabled = False
					.menuSaveAs.Enabled = False
					.menuSaveAuto.Enabled = False
					.menuInsatuS.Enabled = False
					.menuTools.Enabled = False
					.menuTEXTS.Enabled = False
					.menuhtmlS.Enabled = False
					.menuEnd.Enabled = True
					.menuItte.Enabled = False
					.menuSettei.Enabled = False
					.menuITIRAN0.Enabled = False
					.window.Enabled = False
					.menuMake.Enabled = False

				End With
			Case 1 'すている起動時
				With MainForm.Instance
					.menuFile.Enabled = False
					.menuShinki.Enabled = True
					.menuOpen.Enabled = True
					.menuSave.Enabled = False
					.menuSaveAs.Enabled = False
					.menuSaveAuto.Enabled = False
					.menuTools.Enabled = False
					.menuInsatuS.Enabled = False
					.menuTEXTS.Enabled = False
					.menuhtmlS.Enabled = False
					.menuEnd.Enabled = True
					.menuSettei.Enabled = False
					.menuITIRAN0.Enabled = False
					.window.Enabled = True
					.menuItte.Enabled = False
					.menuMake.Enabled = False

				End With

			Case 2

				With MainForm.Instance
					.menuFile.Enabled = True
					.menuShinki.Enabled = True
					.menuOpen.Enabled = True
					.menuSave.Enabled = True
					.menuSaveAs.Enabled = True
					.menuSaveAuto.Enabled = True
					.menuInsatuS.Enabled = True
					.menuTEXTS.Enabled = True
					.menuTools.Enabled = True
					.menuhtmlS.Enabled = True
					.menuEnd.Enabled = True
					.menuItte.Enabled = True

					' Flag 0 checks menuItteNot and disables the undo commands, flag 2 checks
					' menuItteLittle, and any other value clears both checks; outside flag 0 the
					' undo commands are enabled only while ItteCount is above zero.
					If ItteModosi.gintItteFLG = 0 Then
						.menuItteModosi.Enabled = False
						.menuIttecls.Enabled = False

						.menuItteLittle.Checked = False
						.menuItteNot.Checked = True

					ElseIf ItteModosi.gintItteFLG = 2 Then
						.menuItteLittle.Checked = True
						.menuItteNot.Checked = False

						If ItteModosi.ItteCount > 0 Then
							.menuItteModosi.Enabled = True
							.menuIttecls.Enabled = True
						Else
							.menuItteModosi.Enabled = False
							.menuIttecls.Enabled = False
						End If
					Else
						.menuItteLittle.Checked = False
						.menuItteNot.Checked = False

						If ItteModosi.ItteCount > 0 Then
							.menuItteModosi.Enabled = True
							.menuIttecls.Enabled = True
						Else
							.menuItteModosi.Enabled = False
							.menuIttecls.Enabled = False
						End If
					End If

					' View values 1 and 2 check menuItteView or menuItteViewAll, 0 clears both,
					' and any other value leaves the checks unchanged.
					If ItteModosi.gintItteView = 0 Then

						.menuItteView.Checked = False
						.menuItteViewAll.Checked = False
					ElseIf ItteModosi.gintItteView = 1 Then

						.menuItteView.Checked = True
						.menuItteViewAll.Checked = False
					ElseIf ItteModosi.gintItteView = 2 Then

						.menuItteView.Checked = False
						.menuItteViewAll.Checked = True
					End If
					.menuSettei.Enabled = True
					.menuITIRAN0.Enabled = True
					.window.Enabled = True
					.menuMake.Enabled = True

				End With
			Case 3 '編集中

				With MainForm.Instance
					.menuFile.Enabled = False
					.menuShinki.Enabled = True
					.menuOpen.Enabled = True
					.menuSave.Enabled = True
					.menuSaveAs.Enabled = True
					.menuSaveAuto.Enabled = True
					.menuInsatuS.Enabled = True
					.menuTools.Enabled = False
					.menuTEXTS.Enabled = True
					.menuhtmlS.Enabled = True
					.menuEnd.Enabled = True
					.menuSettei.Enabled = False
					.menuITIRAN0.Enabled = False
					.menuItte.Enabled = False
					.window.Enabled = False
					.menuMake.Enabled = False
				End With
		End Select


	End Sub

	''' <summary>
	''' Writes rows 0 to gintDay, each as gintHour+1 cells padded to two digits and ended by "-",
	''' then "CJ" and row 0 columns 0 to 16; for example, gintDay 0, gintHour 1 and cells 5 and 12
	''' start with "0512-CJ". Negative values or values over 99 take more than two characters and
	''' shift the layout that fstriNMExpand reads.
	''' </summary>
	Function fstriNMComp(ByRef InTBL As OptionTable) As String

		Dim returnST As String
		Dim i, j As Integer


		returnST = ""

		For i = 0 To gintDay
			For j = 0 To gintHour

				returnST = returnST & String.Format("{0:00}", InTBL.iNM(i, j))
			Next j
			returnST = returnST & "-"

		Next i

		returnST = returnST & "CJ"
		For j = 0 To 16

			returnST = returnST & String.Format("{0:00}", InTBL.iNM(0, j))

		Next j


		fstriNMComp = returnST


	End Function
	''' <summary>
	''' Builds the same string layout as the overload above, from a plain integer array.
	''' </summary>
	Function fstriNMComp(ByRef InTBL As Integer(,)) As String

		Dim returnST As String
		Dim i, j As Integer


		returnST = ""

		For i = 0 To gintDay
			For j = 0 To gintHour

				returnST = returnST & String.Format("{0:00}", InTBL(i, j))
			Next j
			returnST = returnST & "-"

		Next i

		returnST = returnST & "CJ"
		For j = 0 To 16

			returnST = returnST & String.Format("{0:00}", InTBL(0, j))

		Next j


		fstriNMComp = returnST


	End Function
	''' <summary>
	''' Reads the cells two characters at a time from position 1, skipping one extra character per
	''' row for the "-"; Val turns empty or non-numeric pairs into 0, and an exception returns the
	''' table filled so far.
	''' </summary>
	Function fstriNMExpand(ByVal inST As String) As OptionTable

		Dim i, j As Integer
		Dim k As Integer
		Dim returnF As New OptionTable(True)
		Dim lastSt As String


		Try
			k = 1


			For i = 0 To gintDay

				For j = 0 To gintHour

					returnF.iNM(i, j) = Val(Mid(inST, k, 2))
					k = k + 2
				Next j
				k = k + 1

			Next i


			' 36 characters are "CJ" plus 17 two-digit pairs, and when they match, row 0 columns 0
			' to 16 are overwritten with these values.
			lastSt = Right(inST, (16 + 2) * 2)

			If Left(lastSt, 2) = "CJ" Then
				k = 3
				For j = 0 To 16

					returnF.iNM(0, j) = Val(Mid(lastSt, k, 2))
					k = k + 2
				Next j

			End If
		Catch ex As Exception

		End Try


		fstriNMExpand = returnF
	End Function

End Module
