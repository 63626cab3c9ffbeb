Option Strict Off
Option Explicit On

''' <summary>Undo records kept by the edit routines, and the undo menu that follows them.</summary>
<TestFixture>
Public Class UndoTests
    <SetUp>
    Public Sub SetUp()
        ' Each test starts from a freshly reset timetable, so undo records and class counts from
        ' earlier tests do not carry over.
        NewTimetable()
        gintModeFLG = 2
    End Sub

    <Test>
    Public Sub DELClass_WithUndoOn_RecordsTheOldClassesAndEnablesUndo()
        ItteModosi.gintItteFLG = 1
        ' Class 2 is deleted while the cursor and teacher 1's homeroom sit on class 6, so
        ' renumbering can be checked: 6 becomes 5.
        popupDEF1.popCINDEX = 2
        popupDEF1.gcurPoint = 6
        Teach(1).intRoom = 6
        frmClassA.Instance.Show()
        DELClass()
        Assert.AreEqual(5, Teach(1).intRoom, "the homeroom follows the last class to its new number")
        Assert.AreEqual(5, gintClass)
        Assert.AreEqual("２年Ａ", Class_Renamed(2).strName)
        ' Undo slot 0 keeps the deleted index and the single record as it stood, while slot 5
        ' keeps the full table array.
        Assert.AreEqual(2, ItteModosi.ItteC(0).intIndex)
        Assert.AreEqual("１年Ｂ", CType(ItteModosi.ItteC(0).objData, tblMASTER).strName, "slot 2 as it stood before")
        Assert.IsInstanceOf(Of tblMASTER())(ItteModosi.ItteC(5).objData, "ReNumClass records the whole table")
        Assert.IsFalse(frmClassA.Instance.Picture1(6).Visible)
        Assert.AreEqual(5, popupDEF1.gcurPoint, "END moves to the last class")
        ' The undo menu state is derived from the undo records, so it is refreshed before the menu
        ' is checked.
        subMenuSET()
        Assert.IsTrue(MainForm.Instance.menuItteModosi.Enabled)
        frmClassA.Instance.Close()
    End Sub

    <Test>
    Public Sub ReNumClass_WithUndoOff_RecordsNothing()
        ItteModosi.gintItteFLG = 0
        ' A lesson gives ReNumClass data to work on; with the flag at 0, nothing is recorded and
        ' the count stays 0.
        AddLesson(1, 1, 1, 1, 1)
        ReNumClass()
        Assert.AreEqual(0, ItteModosi.ItteCount)
        Assert.IsNull(ItteModosi.ItteC(0).objData)
        subMenuSET()
        Assert.IsFalse(MainForm.Instance.menuItteModosi.Enabled)
        Assert.IsTrue(MainForm.Instance.menuItteNot.Checked)
    End Sub

    <Test>
    Public Sub ReNumClass_WithUndoOn_RecordsEveryTableItTouches()
        ItteModosi.gintItteFLG = 2
        AddLesson(1, 1, 1, 1, 1)
        ' A joint lesson fills the joint and related tables, so the test can confirm that each of
        ' them gets a snapshot.
        AddJoint("選択", 1, 2, 2, 2)
        Class_Renamed(1).strName = "旧"
        ReNumClass()
        Assert.AreEqual("旧", CType(ItteModosi.ItteC(0).objData, tblMASTER())(1).strName)
        Assert.IsNotNull(ItteModosi.ItteJ(0).objData)
        Assert.IsNotNull(ItteModosi.ItteS(0).objData)
        Assert.IsNotNull(ItteModosi.ItteT(0).objData)
        subMenuSET()
        Assert.IsTrue(MainForm.Instance.menuItteLittle.Checked)
        Assert.IsTrue(MainForm.Instance.menuItteModosi.Enabled)
    End Sub
End Class
