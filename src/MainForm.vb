Option Strict Off
Option Explicit On

''' <summary>The main MDI window with its menus, popup menu and file dialogs.</summary>
Public Class MainForm
    Inherits Form
    ''' <summary>
    ''' The constructor builds the menus from these items, and subMenuSET in MainAndSub turns their
    ''' Enabled and Checked states on and off according to gintModeFLG.
    ''' </summary>
    Friend WithEvents menuStrip1 As New MenuStrip
    Friend menuFile As New ToolStripMenuItem("ファイル(&F)")
    Friend menuShinki As New ToolStripMenuItem("新規作成(&N)")
    Friend WithEvents menuOpen As New ToolStripMenuItem("開く(&O)...")
    Friend menuSave As New ToolStripMenuItem("上書き保存(&S)")
    Friend WithEvents menuSaveAs As New ToolStripMenuItem("名前を付けて保存(&A)...")
    Friend menuSaveAuto As New ToolStripMenuItem("自動保存")
    Friend menuInsatuS As New ToolStripMenuItem("印刷(&P)")
    Friend menuTEXTS As New ToolStripMenuItem("テキスト出力")
    Friend menuhtmlS As New ToolStripMenuItem("HTML出力")
    Friend MRecent As New ToolStripMenuItem("最近使ったファイル")
    Friend WithEvents menuEnd As New ToolStripMenuItem("終了(&X)")
    Friend menuItte As New ToolStripMenuItem("元に戻す")
    Friend menuItteModosi As New ToolStripMenuItem("一手戻す")
    Friend menuIttecls As New ToolStripMenuItem("記録を消去")
    Friend menuItteLittle As New ToolStripMenuItem("少し記録する")
    Friend menuItteNot As New ToolStripMenuItem("記録しない")
    Friend menuItteView As New ToolStripMenuItem("記録を表示")
    Friend menuItteViewAll As New ToolStripMenuItem("記録をすべて表示")
    Friend menuSettei As New ToolStripMenuItem("設定と表示(&E)")
    Friend menuOptionSP As New ToolStripMenuItem("オプション")
    Friend menuSjyugyoA As New ToolStripMenuItem("選択授業一覧")
    Friend menuHAZUSHIDH As New ToolStripMenuItem("日時を外す")
    Friend menuKantanG As New ToolStripMenuItem("授業の簡単設定")
    Friend menuITIRAN0 As New ToolStripMenuItem("一覧(&L)")
    Friend menuJSJs As New ToolStripMenuItem("授業・選択授業一覧")
    Friend menuMake As New ToolStripMenuItem("作成(&M)")
    Friend menuTools As New ToolStripMenuItem("ツール(&T)")
    Friend ToolsTohgoh As New ToolStripMenuItem("統合")
    Friend MenuHanZen As New ToolStripMenuItem("半角・全角変換")
    Friend window As New ToolStripMenuItem("ウィンドウ(&W)")
    Friend ContextMenu1 As New ContextMenuStrip
    Friend popCPASTE As New ToolStripMenuItem("貼り付け")
    Friend popCCUT As New ToolStripMenuItem("切り取り")
    Friend popCINS As New ToolStripMenuItem("新規挿入")
    Friend pop1Kakikae As New ToolStripMenuItem("書き換え")
    Friend pop2Kakikae As New ToolStripMenuItem("書き換え(選択)")
    Friend Pop1komaAdd As New ToolStripMenuItem("コマ追加")
    Friend Pop1komaDel As New ToolStripMenuItem("コマ削除")
    Friend Pop2komaAdd As New ToolStripMenuItem("コマ追加(選択)")
    Friend pop2komaDel As New ToolStripMenuItem("コマ削除(選択)")
    Friend CmnDialogOpen As New OpenFileDialog
    Friend CmnDialogSave As New SaveFileDialog

    ''' <summary>The default instance, which the module also reaches as MainForm.</summary>
    Public Shared ReadOnly Property Instance() As MainForm
        Get
            ' My.Forms creates the form on first access and returns that same form on later calls
            ' while it is not disposed, so every MainForm.Instance call in the module reaches this
            ' one window.
            Return My.Forms.MainForm
        End Get
    End Property

    Public Sub New()
        IsMdiContainer = True
        Text = "サンプル時間割 2022 Pro 体験版"
        Size = New Size(1024, 720)
        ' The File menu order fixes the indices: menuEnd is at index 11 and is the last of these
        ' twelve items, so the scan in MRecent_Keydown, from 11 to Count − 2, covers nothing until
        ' the list grows past twelve items.
        menuFile.DropDownItems.AddRange(New ToolStripItem() {menuShinki, menuOpen, New ToolStripSeparator,
            menuSave, menuSaveAs, menuSaveAuto, New ToolStripSeparator, menuInsatuS, menuTEXTS, menuhtmlS, MRecent, menuEnd})
        menuItte.DropDownItems.AddRange(New ToolStripItem() {menuItteModosi, menuIttecls, menuItteLittle, menuItteNot, menuItteView, menuItteViewAll})
        menuSettei.DropDownItems.AddRange(New ToolStripItem() {menuOptionSP, menuSjyugyoA, menuHAZUSHIDH, menuKantanG})
        menuITIRAN0.DropDownItems.Add(menuJSJs)
        menuTools.DropDownItems.AddRange(New ToolStripItem() {ToolsTohgoh, MenuHanZen})
        menuStrip1.Items.AddRange(New ToolStripItem() {menuFile, menuItte, menuSettei, menuITIRAN0, menuMake, menuTools, window})
        ' The Window menu lists the open MDI children; subMenuSET disables it in modes 0 and 3.
        menuStrip1.MdiWindowListItem = window
        ContextMenu1.Items.AddRange(New ToolStripItem() {popCPASTE, popCCUT, popCINS, pop1Kakikae, pop2Kakikae, Pop1komaAdd, Pop1komaDel, Pop2komaAdd, pop2komaDel})
        ' Setting MainMenuStrip makes this strip the menu that MDI child menus merge into, and
        ' adding it to Controls is what shows it.
        MainMenuStrip = menuStrip1
        Controls.Add(menuStrip1)
    End Sub

    ''' <summary>Opens a timetable data file and shows it.</summary>
    Friend Sub OpenDataFile(ByVal strPath As String)
        If Not FileExists(strPath) Then Exit Sub
        SeparatePathAndFile(strPath, gstrDataPathName, gstrDataFileName)
        ' Only the trailing characters are compared, in any case, so for example "a.IDE" and
        ' "b.idex" both take this branch.
        If LCase(Strings.Right(strPath, 3)) = "ide" OrElse LCase(Strings.Right(strPath, 4)) = "idex" Then
            ' A nonzero result leaves before the path is added to the recent list and before
            ' gstrDESTPATH is set.
            If funGetIdeFile(strPath) <> 0 Then Exit Sub
            subPutRecentFiles(strPath)
            RegSort(0)
        ElseIf subGetiddFILE(strPath, "HCLTSJ") = 0 Then
            Mid(gstrDataFileName, Len(gstrDataFileName), 1) = "e"
        Else
            Exit Sub
        End If
        ' gstrDESTPATH is set only after a successful load. The windows of the previous data are
        ' closed after that load and before SetREPandTena runs.
        gstrDESTPATH = strPath
        subUNLoadAll()
        SetREPandTena()
    End Sub

    Private Sub menuOpen_Click(sender As Object, e As EventArgs) Handles menuOpen.Click
        ' The flag is True only while the dialog helper runs and is reset right after it.
        Printing.GBolTextFile = True
        OpenDataFile(fstrGetPathName(3, ""))
        Printing.GBolTextFile = False
    End Sub

    ''' <summary>Saves the timetable under a name chosen in the save dialog.</summary>
    Public Sub menuSaveAs_Click(sender As Object, e As EventArgs) Handles menuSaveAs.Click
        Dim strPath As String
        Printing.GBolTextFile = True
        ' The current folder and file name are passed as the default.
        strPath = fstrGetPathName(-2, gstrDataPathName & gstrDataFileName)
        Printing.GBolTextFile = False
        ' An empty result ends here without saving anything.
        If strPath = "" Then Exit Sub
        ' On a nonzero result the path, the title and gintUpdateFlg stay as they were.
        If funPutIdeFile(strPath) <> 0 Then
            MsgBox("保存できませんでした。", MsgBoxStyle.Critical, "エラーメッセージ")
            Exit Sub
        End If
        gstrDESTPATH = strPath
        SeparatePathAndFile(strPath, gstrDataPathName, gstrDataFileName)
        ' The title is the fixed product text, a full-width space and the new file name.
        Text = "サンプル時間割 2022 Pro 体験版　" & gstrDataFileName
        ' gintUpdateFlg is reset to 0 only after a successful save.
        gintUpdateFlg = 0
        subPutRecentFiles(strPath)
        RegSort(0)
    End Sub

    Private Sub menuEnd_Click(sender As Object, e As EventArgs) Handles menuEnd.Click
        Close()
    End Sub

    ''' <summary>Opens the recent file that was clicked.</summary>
    Public Sub MRecent_Click(sender As Object, e As EventArgs)
        ' The item's Text is passed as the path, so each recent entry must show the full path.
        OpenDataFile(CType(sender, ToolStripItem).Text)
    End Sub

    ''' <summary>Delete on a selected recent entry removes it from the list.</summary>
    Public Sub MRecent_Keydown(sender As Object, e As KeyEventArgs)
        If e.KeyCode <> Keys.Delete Then Exit Sub
        ' Only the first selected entry is removed, and RegSort(0) then runs as it does after an
        ' open or a save.
        For i As Integer = 11 To menuFile.DropDownItems.Count - 2
            If menuFile.DropDownItems(i).Selected Then
                subCutRecentFiles(menuFile.DropDownItems(i).Text)
                RegSort(0)
                Exit For
            End If
        Next
    End Sub
End Class
