Option Strict Off
Option Explicit On

''' <summary>The child windows that the module refreshes and writes to.</summary>
<TestFixture>
Public Class ChildWindowTests
    ''' <summary>
    ''' Every test starts with one lesson (class 1, subject 1, teacher 1) on day 1 hour 1, with the
    ''' cells built from it. The main window is shown first so the child windows have a parent to
    ''' open in.
    ''' </summary>
    <SetUp>
    Public Sub SetUp()
        NewTimetable()
        MainForm.Instance.Show()
        AddLesson(1, 1, 1, 1, 1)
        sJSSETALL(True)
    End Sub

    <TearDown>
    Public Sub TearDown()
        For Each f As Form In MainForm.Instance.MdiChildren
            f.Close()
        Next
    End Sub

    <Test>
    Public Sub UpdateJA_RepaintsTheClassAndTeacherTimetables()
        Dim cja As New frmClassJA
        Dim tja As New frmTeachJA
        cja.Show()
        tja.Show()
        ' This lesson is added after both windows were painted. The checked cell, row 1 column 1
        ' for class or teacher 2 on day 1 hour 2, only fills if the two update calls repaint.
        AddLesson(2, 2, 2, 1, 2)
        sJSSETALL(True)
        updateCJAJS()
        UpdateTJAJS()
        Assert.AreEqual("英語", cja.Grid.Rows(1).Cells(1).Value)
        Assert.AreEqual(Class_Renamed(2).strName1 & " 英語", tja.Grid.Rows(1).Cells(1).Value)
    End Sub

    <Test>
    Public Sub PaintAll_RefreshesEveryOpenWindowThroughFrmTHREAD()
        Dim cja As New frmClassJA
        Dim all As New frmTenall2
        Dim v As New frmTestV
        cja.Show()
        all.Show()
        v.Show()
        frmClassA.Instance.Show()
        ' Both edits change only the records. A single sfrmPaintALL is expected to carry them into
        ' every open grid and into the label in frmClassA.
        Class_Renamed(1).strName = "特別"
        Lesson(1).strName1 = "算数"
        sfrmPaintALL()
        Assert.AreEqual("算数", cja.Grid.Rows(0).Cells(0).Value)
        Assert.AreEqual("算数", all.Grid.Rows(0).Cells(0).Value)
        Assert.AreEqual("算数", v.Grid.Rows(0).Cells(0).Value)
        Assert.AreEqual("特別", frmClassA.Instance.Picture1(1).Text)
        Lesson(1).strName1 = "数学"
        ' The window passed in is skipped, so its cell keeps the old subject name while the other
        ' windows change.
        sfrmPaintALLnMe(cja)
        Assert.AreEqual("算数", cja.Grid.Rows(0).Cells(0).Value, "the caller's window is left")
        Assert.AreEqual("数学", all.Grid.Rows(0).Cells(0).Value)
        ' Repainting by lesson 1's record reaches the class window, which shows that lesson's
        ' class.
        sfrmPaintCRLT(JUGYO(1))
        Assert.AreEqual("数学", cja.Grid.Rows(0).Cells(0).Value)
    End Sub

    <Test>
    Public Sub SenCheck_OpensAndANewInstanceReplacesADisposedOne()
        AddJoint("選択Ａ", 1, 1, 1, 1)
        Dim f As frmSenCheck = frmSenCheck.Instance
        f.Show()
        Assert.AreEqual({"選択Ａ"}, f.lstSentaku.Items.Cast(Of String).ToArray)
        ' The frame's bottom lands at the height minus lowH, while the check computes (100 -
        ' LowPer) percent, and the two integer divisions can differ by a pixel. With a height of
        ' 199 and LowPer 20, lowH is 39 and the bottom is 160, but the expected value is 159.
        Assert.AreEqual(f.ClientSize.Height * (100 - f.LowPer) \ 100, f.Frame4.Bottom, 4.0)
        Assert.Greater(f.cmdOK.Top, f.Frame4.Bottom)
        Assert.AreSame(f, frmSenCheck.Instance)
        f.Close()
        ' Once the form is closed, Instance has to hand out a new form instead of the disposed
        ' one.
        Assert.AreNotSame(f, frmSenCheck.Instance)
    End Sub

    <Test>
    Public Sub TextSel_SelectsTheTextOfACrLfFreeTextBox()
        Dim form As New Form
        Dim box As New REMOVEcrlfTextBox
        form.Controls.Add(box)
        form.Show()
        box.Text = "１年" & vbCrLf & "Ａ組"
        ' Text_Sel is expected to leave the text without the line break and select all four
        ' remaining characters.
        Text_Sel(box)
        Assert.AreEqual("１年Ａ組", box.Text)
        Assert.AreEqual(4, box.SelectionLength)
        form.Close()
    End Sub
End Class
