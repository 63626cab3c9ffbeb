Option Strict Off
Option Explicit On

''' <summary>The timetable data files and the windows that show a loaded timetable.</summary>
<TestFixture>
Public Class DataFileTests
    <SetUp>
    Public Sub SetUp()
        ' No lessons are added here, because each test adds its own.
        NewTimetable()
        MainForm.Instance.Show()
    End Sub

    <TearDown>
    Public Sub TearDown()
        For Each f As Form In MainForm.Instance.MdiChildren
            f.Close()
        Next
    End Sub

    <Test>
    Public Sub SaveThenLoad_GivesTheSameTables()
        Dim path As String = IO.Path.GetTempFileName
        ' One lesson has a placed and an unplaced period, and a one-period joint lesson covers
        ' class 1, subject 2, teacher 2, so every table has a record to round-trip.
        AddLesson(1, 1, 1, 1, 1, 0, 0)
        AddJoint("選択", 1, 2, 2, 2)
        ' The state is 1 when saving and is reset to 0 before loading. The load is expected to
        ' bring back 1, so the state travels in the file.
        GintFileState = 1
        Assert.AreEqual(0, funPutIdeFile(path))
        NewTimetable()
        GintFileState = 0
        Assert.AreEqual(0, funGetIdeFile(path))
        Assert.AreEqual({6, 3, 1, 1, 1}, {gintClass, gintLesson, gintJyugyo, gintSJyugyo, GintFileState})
        Assert.AreEqual("１年Ａ", Class_Renamed(1).strName)
        Assert.AreEqual(2, JUGYO(1).numMAX)
        Assert.AreEqual("選択", Sentaku(1).strName)
        ' The placement is checked through the class cell, so loading must rebuild the cells and
        ' not only the records.
        Assert.AreEqual("1J", CellNums(InClass2020(1).DDHH(1)(1)), "the cells are rebuilt")
        Assert.AreNotEqual(0, funGetIdeFile(path & ".missing"))
    End Sub

    <Test>
    Public Sub GetiddFILE_ReadsTheOldTextFile()
        Dim path As String = IO.Path.GetTempFileName
        ' Each line starts with its kind letter, and the long runs of 1 fill the option fields.
        IO.File.WriteAllLines(path, {
            "H,5,6," & New String("1"c, 48),
            "C,１年１組,1-1,１年," & New String("1"c, 48),
            "L,数学,数," & New String("1"c, 48),
            "T,佐藤,佐," & "1," & New String("1"c, 48),
            "J,1,1,1,2,  S",
            "S,選択,1,1,1,1"})
        ' The second argument names the kinds to read. The J line ends in S, which is expected to
        ' fix its period at day 1 hour 3 with mark 20.
        Assert.AreEqual(0, subGetiddFILE(path, "HCLTSJ"))
        Assert.AreEqual({5, 6, 1, 1, 1, 1, 1, 1}, {gintDay, gintHour, gintClass, gintRoom, gintLesson, gintTeach, gintJyugyo, gintSJyugyo})
        Assert.AreEqual("１年", Class_Renamed(1).strZoku1)
        Assert.AreEqual(1, Class_Renamed(1).iOPT.iNM(6, 8))
        Assert.AreEqual({1, 3, 20}, {JUGYO(1).intDnum(1), JUGYO(1).intHnum(1), JUGYO(1).intNKJH(1).intHOPT}, "S fixes the period")
        Assert.AreEqual("1J", CellNums(InTeach2020(1).DDHH(1)(3)))
        ' Reading only H and C leaves the lesson count at 0, so a read starts from emptied tables.
        Assert.AreEqual(0, subGetiddFILE(path, "HC"))
        Assert.AreEqual({1, 0}, {gintClass, gintJyugyo}, "only the kinds named are read")
        Assert.AreNotEqual(0, subGetiddFILE(path & ".missing", "HCLTSJ"))
    End Sub

    <Test>
    Public Sub SetREPandTena_OpensTheReportOrTheNewTimetable()
        AddLesson(1, 1, 1, 1, 1, 0, 0)
        sJSSETALL(True)
        ' With gintAIRENDO 1 and state 1, the call is expected to switch to mode 2 and open the
        ' report and frmTenall2. The report counts the one unplaced period.
        gintAIRENDO = 1
        GintFileState = 1
        SetREPandTena()
        Assert.AreEqual(2, gintModeFLG)
        Dim names = MainForm.Instance.MdiChildren.Select(Function(f) f.Name).ToList
        CollectionAssert.IsSubsetOf({"frmAutoReport", "frmTenall2"}, names)
        Dim report = MainForm.Instance.MdiChildren.OfType(Of frmAutoReport).First
        StringAssert.Contains("未配置：1", report.Text1.Text)
        ' Closes the first pass's windows so the second pass can be checked as the only open one.
        TearDown()
        ' With state 0 only frmTestV opens, and tNen is expected to be an empty entry plus the
        ' three grades. The class-1 lesson on day 1 hour 1 shows in the first cell.
        GintFileState = 0
        SetREPandTena()
        Assert.AreEqual({"frmTestV"}, MainForm.Instance.MdiChildren.Select(Function(f) f.Name).ToArray)
        Assert.AreEqual({"", "１年", "２年", "３年"}, JKantan.tNen)
        Dim v = MainForm.Instance.MdiChildren.OfType(Of frmTestV).First
        Assert.AreEqual("数学", v.Grid.Rows(0).Cells(0).Value)
    End Sub
End Class
