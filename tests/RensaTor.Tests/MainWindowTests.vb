Option Strict Off
Option Explicit On

''' <summary>Settings, the recent-file list, the menus, file names and the child windows of MainForm.</summary>
<TestFixture>
Public Class MainWindowTests
    <SetUp>
    Public Sub SetUp()
        NewTimetable()
    End Sub

    <TearDown>
    Public Sub TearDown()
        For Each f As Form In MainForm.Instance.MdiChildren
            f.Close()
        Next
    End Sub

    <Test>
    Public Sub RegCheck_RefusesAndLoadsSavedValuesAndTheProfile()
        ' The base section OPTION, the profile section OPTION2 and the profile numbers in USER are
        ' stored before the check. The expected values show the previous profile number becoming
        ' the current one, with its section laid over the base values.
        SaveSetting("rensaTorT", "OPTION", "SIKO", "7")
        SaveSetting("rensaTorT", "OPTION", "ONAJI", "2")
        SaveSetting("rensaTorT", "USER", "gstrOptReg", "4")
        SaveSetting("rensaTorT", "USER", "gstrPRVOptReg", "2")
        SaveSetting("rensaTorT", "OPTION2", "ONAJI", "3")
        Assert.AreEqual(0, fiRegCheck(), "the licence check refuses")
        Assert.AreEqual(7, gintSIKO, "a key missing from the profile keeps the base value")
        Assert.AreEqual(3, gintONAJI)
        Assert.AreEqual("2", GetSetting("rensaTorT", "USER", "gstrOptReg"))
        ' The same check is also expected to set the undo flag, set gintHiruyasumi to 4 and hide
        ' the rewrite menu item.
        Assert.AreEqual(1, ItteModosi.gintItteFLG)
        Assert.AreEqual(4, gintHiruyasumi)
        Assert.IsFalse(MainForm.Instance.pop1Kakikae.Visible)
    End Sub

    <Test>
    Public Sub OptionSets_SaveLoadAndSwitchOff()
        ' Set 3 is saved from the current values, which are then zeroed, so the reload must come
        ' from storage.
        gstrOptReg = "3"
        gintSIKO = 2
        gintOPTMAX = 4
        gintONAJI = 1
        subSetOptReg()
        gintSIKO = 0
        gintOPTMAX = 0
        subGetOptReg()
        Assert.AreEqual({2, 4}, {gintSIKO, gintOPTMAX})
        Assert.AreEqual("4", GetSetting("rensaTorT", "OPTION", "OPTMAX"), "the loaded set becomes the base set")
        ' Switching the options off is expected to negate OPTMAX (4 becomes -4), zero ONAJI and
        ' leave SIKO unchanged.
        subGetOptOFF()
        Assert.AreEqual({-4, 0, 2}, {gintOPTMAX, gintONAJI, gintSIKO})
        gintAtoBMAX = 2
        gstrAtoB(1, 1) = "国語" : gstrAtoB(1, 2) = "現代文"
        gstrAtoB(2, 1) = "数学" : gstrAtoB(2, 2) = "数学Ⅰ"
        sJIDSave()
        ' The count and one entry are cleared between save and load, so the checked values can
        ' only come back from storage.
        gintAtoBMAX = 0
        gstrAtoB(2, 2) = ""
        sJIDLoad()
        Assert.AreEqual(2, gintAtoBMAX)
        Assert.AreEqual("数学Ⅰ", gstrAtoB(2, 2))
    End Sub

    ''' <summary>
    ''' Reads the recent-file names. They start at index 11, after the header at 10, and end before
    ''' menuEnd, which is the last item. With three names the menu has 15 items and the range is 11
    ''' to 13.
    ''' </summary>
    Private Function RecentMenu() As String()
        Dim items = MainForm.Instance.menuFile.DropDownItems
        Return Enumerable.Range(11, items.Count - 12).Select(Function(i) items(i).Text).ToArray
    End Function

    <Test>
    Public Sub RecentFiles_PutGetSortAndCut()
        RegSort(0)
        subPutRecentFiles("A.ide")
        subPutRecentFiles("B.ide")
        subPutRecentFiles("C.ide")
        ' B is added twice, and the list is expected to keep one copy of it, moved to the front.
        subPutRecentFiles("B.ide")
        subGetRecentFiles()
        Assert.AreEqual({"B.ide", "C.ide", "A.ide"}, RecentMenu())
        Assert.AreEqual("最近使ったファイル", MainForm.Instance.menuFile.DropDownItems(10).Text)
        Assert.AreSame(MainForm.Instance.menuEnd, MainForm.Instance.menuFile.DropDownItems(14))
        RegSort(2)
        Assert.AreEqual({"B.ide", "A.ide"}, RecentMenu())
        ' subCutRecentFiles asks one question, which is answered Yes.
        Using m As New MsgAnswer(DialogResult.Yes)
            subCutRecentFiles("B.ide")
            Assert.AreEqual(1, m.Texts.Count)
        End Using
        RegSort(0)
        Assert.AreEqual({"A.ide"}, RecentMenu())
        ' B was also the last file, so cutting it from the list clears gstrLastFile.
        subGetReg(0)
        Assert.AreEqual("", gstrLastFile, "the last file was cut from the list")
        Dim path As String = IO.Path.GetTempFileName & ".ide"
        ' Opening a saved file puts it at the front. With two names, menuEnd moves up to index 13.
        funPutIdeFile(path)
        MainForm.Instance.OpenDataFile(path)
        Assert.AreEqual({path, "A.ide"}, RecentMenu(), "opening a file rebuilds the menu")
        Assert.AreSame(MainForm.Instance.menuEnd, MainForm.Instance.menuFile.DropDownItems(13))
    End Sub

    <Test>
    Public Sub MenuSET_EnablesTheMenusOfEachMode()
        With MainForm.Instance
            ' Each mode enables a different set of menus. In mode 2, with the undo view set to 2,
            ' the view-all item is also checked.
            gintModeFLG = 0
            subMenuSET()
            Assert.AreEqual({True, False, False}, {.menuOpen.Enabled, .menuSave.Enabled, .window.Enabled})
            gintModeFLG = 1
            subMenuSET()
            Assert.AreEqual({False, True, False}, {.menuFile.Enabled, .window.Enabled, .menuMake.Enabled})
            gintModeFLG = 2
            ItteModosi.gintItteView = 2
            subMenuSET()
            Assert.AreEqual({True, True, True, True}, {.menuSave.Enabled, .menuTools.Enabled, .menuItte.Enabled, .menuItteViewAll.Checked})
            gintModeFLG = 3
            subMenuSET()
            Assert.AreEqual({False, True, False}, {.menuFile.Enabled, .menuSave.Enabled, .menuItte.Enabled})
        End With
    End Sub

    <Test>
    Public Sub GetPathName_HandsOutTheTempFileAndSplitsTheChosenName()
        ' With GBolTextFile False, selector -2 creates a temp file and a later call reuses it.
        ' With it True, selector 99 returns no name but splits the dialog's file name into path
        ' and file.
        Printing.GBolTextFile = False
        Dim first As String = fstrGetPathName(-2, "x.ide")
        Assert.IsTrue(IO.File.Exists(first))
        Assert.AreEqual(first, fstrGetPathName(8, ""), "the remembered temp file is reused")
        Printing.GBolTextFile = True
        MainForm.Instance.CmnDialogOpen.FileName = "/tmp/data/plan.ide"
        Assert.AreEqual("", fstrGetPathName(99, "plan.ide"))
        Assert.AreEqual({"/tmp/data/", "plan.ide"}, {Define.gstrGetPath, Define.gstrGetFile})
        ' Each of the three cancelled dialogs raises one message, which gives three texts.
        Using m As New MsgAnswer(DialogResult.Cancel)
            For Each sel As Integer In {13, 14, -12}
                Assert.AreEqual("", fstrGetPathName(sel, "/tmp/data/plan.ide"), "a cancel in dialog " & sel & " gives no name")
            Next
            Assert.AreEqual(3, m.Texts.Count)
        End Using
        Printing.GBolTextFile = False
        Dim p As String = "", f As String = ""
        SeparatePathAndFile("C:\data\plan.dat", p, f)
        Assert.AreEqual({"C:\data\", "plan.dat"}, {p, f})
        ' A bare file name gets the current directory plus a backslash as its path.
        SeparatePathAndFile("plan.dat", p, f)
        Assert.AreEqual({CurDir() & "\", "plan.dat"}, {p, f})
    End Sub

    <Test>
    Public Sub ChildWindows_EnableCloseAndCloseAllButOne()
        ' fmLOG, a class window and PrnSetT are open. After subEnabledAll(False) disables them,
        ' the unload routines must still close their targets.
        fmLOG.Instance.Show()
        Dim ja As New frmClassJA
        ja.Show()
        PrnSetT.Instance.Show()
        subEnabledAll(False)
        Assert.IsFalse(fmLOG.Instance.Enabled)
        subUNLoadSetteiTOnly()
        Assert.AreEqual(2, MainForm.Instance.MdiChildren.Length, "only PrnSetT closes")
        subUNLoadWithoutME("fmLOG")
        ' Lets the closes queued by subUNLoadWithoutME run before the windows are counted.
        Application.DoEvents()
        Assert.AreEqual({"fmLOG"}, MainForm.Instance.MdiChildren.Select(Function(f) f.Name).ToArray)
        MainForm.Instance.Show()
        ' fmLOG is still disabled here and has to close as well.
        subUNLoadAll()
        Assert.AreEqual(0, MainForm.Instance.MdiChildren.Length)
    End Sub

    <Test>
    Public Sub HelpOpen_MissingGuide_ShowsMessage()
        ' The help folder points to a name that does not exist under the temp folder, so the guide
        ' cannot be found.
        gstrAplPath = IO.Path.GetTempPath & "nohelp"
        Using m As New MsgAnswer(DialogResult.OK)
            subHELPOpen("")
            Assert.AreEqual(1, m.Texts.Count)
            StringAssert.Contains("ヘルプ用のファイルが見つかりません", m.Texts(0))
        End Using
    End Sub
End Class
