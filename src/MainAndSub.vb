' Holds the program's shared global state and its startup path. The state covers the user, the
' current cell and the short-name selection flags. Main measures the screen and font and checks
' registration. It then starts table building on a background thread, loads the mark bitmaps and
' reads option settings. If the command line names an existing file, Main opens it, then shows or
' hides menus by user mode and runs MainForm. SetREPandTena runs after a file opens, and picks
' which result forms to show from GintFileState. Other routines cycle guide messages, tally each
' teacher's hours into Tjikan, and repaint open MDI child forms.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.VisualBasic.Devices
Imports System.Threading


Partial Module MainAndSub
    Public VokFlg As Boolean = True
    ''' <summary>
    ''' subGetReg(0) in Main sets this; when it is 1, thirteen menu and popup items on MainForm are
    ''' hidden.
    ''' </summary>
    Public gintUsers As Integer                     '0=通常。1=システム設定なし
    Public gstrUserID As String                 'ユーザーID
    Public GStrUSERLicence As String
    Public gstrUserName As String
    Public gstrUserCName As String               '顧客名

    Public TranTBL() As Integer                   '操作用
    Public Lslist() As Integer  '現在何番目のコマか
    Public gstrCSVReg As String      '全てのコマを登録
    Public gstrPrtReg As String
    Public gstrLastFile As String

    'サブ科目の短縮
    Public gintSTANI As Integer
    Public gstrSNAME As String '表示用名称
    Public gstrSNAME1 As String '選択用サブコード
    Public gstrSNAME2 As String '一覧表用コード
    Public gintSansyo As Integer
    Public gintSNameSS As Integer      '1...選択画面から
    Public gintSNameSFlg As Integer
    Public gintSNameNFlg As Integer

    '授業の短縮
    Public gintJTANI As Integer
    Public gstrSJNAME As String '授業名
    Public gintJNameJJ As Integer
    Public gintJNameSFlg As Integer
    Public gintJNameNFlg As Integer
    '備考の短縮
    Public gintKTANI() As Integer
    Public gstrKJNAME As String '備考
    Public gintKNameJJ As Integer
    Public gintKNameSFlg As Integer
    Public gintKNameNFlg As Integer

    Public gintDisp2 As Integer

    ''' <summary>
    ''' gintGuideFLG holds the highest message index, and 0 means guides are off. gintGuideNum
    ''' advances and wraps to 1 after reaching gintGuideFLG. While messages remain, each one is
    ''' shown with a "continued" title and the routine calls itself. An OkOnly box always returns
    ''' vbOK. For example, with FLG=3 and Num=0, messages 1, 2 and 3 are shown in turn, and after
    ''' the last one FLG is set to 0.
    ''' </summary>
    Public Sub subGuideMES()

        Dim wstrGuide As String

        If gintGuideFLG = 0 Then Exit Sub

        wstrGuide = "ガイドメッセージ"

        If gintGuideFLG = gintGuideNum Then
            gintGuideNum = 1
        Else
            gintGuideNum = gintGuideNum + 1
        End If

        ' An empty entry ends the chain with a generic prompt and leaves gintGuideFLG unchanged,
        ' so the next call resumes after that index.
        If gstrGuideMES(gintGuideNum) = "" Then
            MsgBox("情報表示を確認して下さい", MsgBoxStyle.OkOnly, wstrGuide)
        ElseIf gintGuideFLG > gintGuideNum And gstrGuideMES(gintGuideNum) <> "" Then
            wstrGuide = "ガイドメッセージ(続きあり)"

            If MsgBox(gstrGuideMES(gintGuideNum) + vbCr + vbCr + "ガイドメッセージが不要な場合は、[設定と表示]-[オプション]-[表示＆その他オプション］で、「初心者用ガイドメッセージを表示する」のチェックを外します", MsgBoxStyle.OkOnly, wstrGuide) = vbOK Then
                Call subGuideMES()
            End If

        Else
            MsgBox(gstrGuideMES(gintGuideNum) + vbCr + vbCr + "ガイドメッセージが不要な場合は、[設定と表示]-[オプション]-[表示＆その他オプション］で、「初心者用ガイドメッセージを表示する」のチェックを外します", MsgBoxStyle.OkOnly, wstrGuide)
            gintGuideFLG = 0
        End If

    End Sub


    '         予定人時に関する予定時間数を求める
    '* 戻り値：なし
    '*   機 能："該当日時(i, J, K)が授業コマのとき"(配置表データ)
    '*           TS%(1, 数字) : 予定人数と一致する総時間数
    '*           TS%(2, Sp) : 予定人数より多い総時間数
    '*           TS%(3, Lc) : 予定人数より少ない総時間数
    Public Sub CountTjikan()
        Dim wi As Integer
        Dim wj As Integer
        Dim wk As Integer
        Try

            '先生をシークし予定時間を確保?
            ReDim Tjikan(gintTeach + 1, 2)

            ' With no teachers, days or hours, the freshly zeroed array is left as the result.
            If gintTeach <= 0 Or gintDay <= 0 Or gintHour <= 0 Then Exit Sub

            For wi = 1 To gintTeach
                For wj = 1 To gintDay
                    For wk = 1 To gintHour
                        ' The value from fintLjikanT for the slot picks the tally. Case 1 always
                        ' counts. Case 2 counts only when gintLCNT is 0, case 3 only when
                        ' gintLSPCNT is 0, and case 4 only when both are 0. For example, two slots
                        ' giving 1 and one giving 2 with gintLCNT=0 yield Tjikan(wi,0)=3, (wi,1)=2
                        ' and (wi,2)=1.
                        Select Case fintLjikanT(InTeach2020(wi).DDHH(wj)(wk), wi)         'Ver.2.0
                            Case 1
                                Tjikan(wi, 1) += 1
                                Tjikan(wi, 0) += 1
                            Case 2
                                '空白で講座コマならカウント
                                If gintLCNT = 0 Then
                                    Tjikan(wi, 2) += 1
                                    Tjikan(wi, 0) += 1
                                End If
                            Case 3
                                '空白でサブコマならカウント
                                If gintLSPCNT = 0 Then
                                    Tjikan(wi, 1) += 1
                                    Tjikan(wi, 0) += 1
                                End If
                            Case 4
                                '空白でサブコマならカウント
                                If gintLCNT = 0 Then
                                    If gintLSPCNT = 0 Then
                                        Tjikan(wi, 2) += 1
                                        Tjikan(wi, 0) += 1
                                    End If
                                End If
                        End Select
                    Next
                Next
            Next

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Children are matched by Name. frmTeachJA's paint routine is reached through the form class
    ''' and is passed the child. The frmTeachJS call is late-bound on the child object, which Option
    ''' Strict Off permits.
    ''' </summary>
    Public Sub UpdateTJAJS()
        Dim WForm As Object

        For Each WForm In MainForm.MdiChildren
            If WForm.Name = "frmTeachJA" Then
                frmTeachJA.frmTeachJA_Paint(WForm)
            ElseIf WForm.Name = "frmTeachJS" Then
                WForm.frmTeachJS_Paint(WForm)
            End If
        Next WForm


    End Sub

    ''' <summary>
    ''' Works like UpdateTJAJS, but for the class-side frmClassJA and frmClassJS windows.
    ''' </summary>
    Public Sub updateCJAJS()
        Dim WForm As Object

        For Each WForm In MainForm.MdiChildren
            If WForm.Name = "frmClassJA" Then
                frmClassJA.frmClassJA_Paint(WForm)
            ElseIf WForm.Name = "frmClassJS" Then
                WForm.frmClassJS_Paint(WForm)
            End If
        Next WForm

    End Sub

    Sub Main()
        Dim wstrFileName As String
        Dim wintI As Integer

        gstrAplPath = "Z:ﾁﾆ\"
        gintCores = System.Environment.ProcessorCount 'your core count

        ' This scales against a 12-pixel default font height. For example, a height of 15 gives
        ' 0.8.
        GSngSysFntHRatio = 12.0! / SystemFonts.DefaultFont.Height

        gintResolution = Screen.PrimaryScreen.Bounds.Width

        ' Registration failure ends the process before any thread or form is created.
        If fiRegCheck() = 0 Then
            MsgBox("ユーザー登録が正しく行われていません。再度ｾｯﾄｱｯﾌﾟを行ってください。", MsgBoxStyle.Critical, "エラーメッセージ")
            End
        End If
        '↓先にマルチスレッドでテーブル作成
        Dim myThread As Thread = New Thread(New ThreadStart(AddressOf subInitTBL))
        ' subInitTBL overlaps with the resource loading below. Nothing in Main waits for it to
        ' finish.
        myThread.Start()

        For wintI = 0 To 63
            ' This loads the 64 resources New_Mark_0 to New_Mark_63 into indexes 0 to 63.
            ClsO(wintI) = CType(My.Resources.ResourceManager.GetObject("New_Mark_" & wintI.ToString), Bitmap)
        Next
        For wintI = 0 To 7
            ' Resource names are numbered from 1, so i2000m1 goes into SinG(0), and the same holds
            ' for SinK.
            SinG(wintI) = CType(My.Resources.ResourceManager.GetObject("i2000m" & (wintI + 1).ToString), Bitmap)
            SinK(wintI) = CType(My.Resources.ResourceManager.GetObject("i2000n" & (wintI + 1).ToString), Bitmap)
        Next

        PictIcnDrg = New Cursor(My.Resources._2003point2.Handle)
        PictIcnMou = Cursors.Default
        'デﾊﾞｯｸ時にｴﾗｰになるときのみ有効←?
        Try
            TenaAflg = 0
            ' When the setting is absent, 0 is the default.
            gintGuideMSG = GetSetting("soldaNex", "OPTION", "GUIDEMSG", 0)
            gintGuideMSGB = GetSetting("soldaNex", "OPTION", "GUIDEMSGB", 0)
            Try
                ' The working directory changes only if the folder exists, and any failure is
                ' ignored.
                If System.IO.Directory.Exists(gstrAplPath) Then
                    ChDrive(gstrAplPath)
                    ChDir(gstrAplPath)
                End If
            Catch ex As Exception

            End Try
            gintPrinter = True

            TeianYSize = 0
            JyugyoYSize = 0
            SentakYSize = 0

            Dim CL() As String = System.Environment.GetCommandLineArgs()


            If CL IsNot Nothing AndAlso CL.Length > 1 AndAlso CL(1) IsNot Nothing AndAlso CL(1) <> "" Then


                ' All double quotes are removed and the text is trimmed. The following quote
                ' checks then act on the already stripped name.
                wstrFileName = Trim(CL(1).Replace("""", "").Trim)
                If Left(wstrFileName, 1) = Chr(34) Then
                    Mid(wstrFileName, 1, 1) = " "
                End If

                If Right(wstrFileName, 1) = Chr(34) Then
                    wstrFileName = Left(wstrFileName, Len(wstrFileName) - 1)
                End If

                wstrFileName = Trim(wstrFileName)

                If FileExists(wstrFileName) Then
                    SeparatePathAndFile(Trim(wstrFileName), gstrDataPathName, gstrDataFileName)
                    gstrDESTPATH = Trim(wstrFileName)    'Comdline
                    '前半が”IDE”であればIDEを 後半が”FILE”であればFILEを起動
                    If LCase(Right(Trim(gstrDataFileName), 3)) = "ide" _
                        OrElse LCase(Right(Trim(gstrDataFileName), 4)) = "idex" Then
                        If funGetIdeFile(gstrDESTPATH) = 0 Then
                            MainForm.Text = "サンプル時間割 2022 Pro 体験版　" & gstrDataFileName
                            subPutRecentFiles(gstrDataPathName & gstrDataFileName)
                        Else
                            MainForm.Text = "サンプル時間割 2022 Pro 体験版　" & gstrDataFileName + "（エラー）"
                            gstrDESTPATH = ""
                            ' A failed load clears the path and returns to mode 0, so the
                            ' blank-path branch below also clears the file name.
                            gintModeFLG = 0
                            subMenuSET()
                        End If
                    Else
                        If subGetiddFILE(gstrDESTPATH, "HCLTSJ") = 0 Then
                            ' The last character becomes "e", so for example "data.idd" shows as
                            ' "data.ide", which matches the notice that saving uses the new
                            ' format.
                            Mid(gstrDataFileName, Len(gstrDataFileName), 1) = "e"
                            MainForm.Text = "サンプル時間割 2022 Pro 体験版　" & gstrDataFileName
                            MsgBox("このデータを新たに保存する際には、新しいファイル形式で保存されます。", MsgBoxStyle.OkOnly, "確認")
                        End If
                        ' This is set whether or not the older-format read returned 0.
                        gintUpdateFlg = 1 '要替え
                    End If

                    If gstrDESTPATH = "" Then
                        gstrDataFileName = ""
                    Else
                        SetREPandTena()
                    End If
                End If
            End If

            ' A name containing the auto-backup file name forces Save As straight away.
            If InStr(gstrDataFileName, "自動バックアップ.ide") <> 0 Then
                MsgBox("自動バックアップファイルを開きました。名前を変えて保存して下さい", MsgBoxStyle.Critical, "保存して下さい")
                MainForm.menuSaveAs_Click(MainForm, New System.EventArgs)

            End If

            Call subGetReg(0)
            If gintUsers = 1 Then
                MainForm.menuOptionSP.Visible = False
                MainForm.menuSjyugyoA.Visible = False
                MainForm.menuHAZUSHIDH.Visible = False
                MainForm.pop1Kakikae.Visible = False
                MainForm.pop2Kakikae.Visible = False
                MainForm.menuKantanG.Visible = False
                MainForm.pop2komaDel.Visible = False
                MainForm.Pop1komaDel.Visible = False
                MainForm.Pop1komaAdd.Visible = False
                MainForm.Pop2komaAdd.Visible = False
                MainForm.menuJSJs.Visible = False
                MainForm.ToolsTohgoh.Visible = False
                MainForm.MenuHanZen.Visible = False
            Else
                MainForm.menuOptionSP.Visible = True
                MainForm.menuSjyugyoA.Visible = True
                MainForm.menuHAZUSHIDH.Visible = True
                MainForm.pop1Kakikae.Visible = True
                MainForm.pop2Kakikae.Visible = True
                MainForm.menuKantanG.Visible = True
                MainForm.pop2komaDel.Visible = True
                MainForm.Pop1komaDel.Visible = True
                MainForm.Pop1komaAdd.Visible = True
                MainForm.Pop2komaAdd.Visible = True
                MainForm.menuJSJs.Visible = True
                MainForm.ToolsTohgoh.Visible = True
                MainForm.MenuHanZen.Visible = True
            End If

            MainForm.Visible = True
            ' The start-up form appears only when no file argument was given, meaning the command
            ' line is empty or is just the executable path.
            If Trim(System.Environment.CommandLine) = "" OrElse System.Environment.CommandLine.Replace("""", "").Trim = System.Windows.Forms.Application.ExecutablePath Then
                If gintUsers = 1 Then
                    frmKidou.Show()
                Else
                    frmKidouSP.Show()
                End If
            End If

        Catch ex As Exception
        End Try
        Application.Run(MainForm)

    End Sub


    ''' <summary>
    ''' Mode 2 is set and the menus are rebuilt before any form is shown. GintFileState 1 shows the
    ''' auto-report form and paints it directly. Any other state runs JKantan.Set_tNen and then
    ''' shows frmTestV.
    ''' </summary>
    Public Sub SetREPandTena()

        gintModeFLG = 2
        subMenuSET()

        MainForm.Text = "サンプル時間割 2022 Pro 体験版　" & gstrDataFileName

        If GintFileState = 1 Then                  '代替・提案
            frmAutoReport.Enabled = True  'モード表示中
            frmAutoReport.Show()
            frmAutoReport.frmAutoReport_Paint(frmAutoReport)

            ' The Boolean is combined bitwise with gintAIRENDO. True becomes -1, so the result is
            ' nonzero only when there is at least one class and gintAIRENDO is nonzero.
            If (gintJyugyo + gintSJyugyo > 0) And gintAIRENDO Then
                frmTenall2.Show()
                frmTenall2.WindowState = FormWindowState.Normal
                frmTenall2.Enabled = True

            End If

        Else                                 '新規作成
            Call JKantan.Set_tNen()

            frmTestV.Show()
        End If
    End Sub


End Module
