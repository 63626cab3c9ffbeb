Option Strict Off
Option Explicit On

''' <summary>Placing lessons into the cells, checking them, renumbering and counting.</summary>
<TestFixture>
Public Class PlacementTests
    <SetUp>
    Public Sub SetUp()
        NewTimetable()
    End Sub

    <Test>
    Public Sub SETALL_PlacesFixedAndOrdinaryGroupsAndCounts()
        ' The lesson has four periods: day 1 hour 1, unplaced, day 2 hour 2, and unplaced. Period
        ' 3 is marked 20 and period 4 is marked 25 with no day. The joint rows are (1,2,2),
        ' (2,2,3) and (2,3,3), placed on day 3 hour 3.
        Dim jj As Integer = AddLesson(1, 1, 1, 1, 1, 0, 0, 2, 2, 0, 0)
        JUGYO(jj).intNKJH(3).intHOPT = 20
        JUGYO(jj).intNKJH(4).intHOPT = 25
        Dim ss As Integer = AddJoint("選択", 1, 1, 2, 2, 2, 2, 3, 2, 3, 3)
        Sentaku(ss).intDnum(1) = 3
        Sentaku(ss).intHnum(1) = 3
        sJSSETALL(True)
        Assert.AreEqual("1J", CellNums(InClass2020(1).DDHH(1)(1)))
        Assert.AreEqual("1J", CellNums(InTeach2020(1).DDHH(2)(2)))
        Assert.AreEqual(20, InLesson2020(1).DDHH(2)(2).IntNKJH_AR(1).intHOPT)
        Assert.AreEqual("1S", CellNums(InClass2020(2).DDHH(3)(3)))
        Assert.AreEqual("1S", CellNums(InTeach2020(3).DDHH(3)(3)), "rows sharing a class and a teacher give one entry")
        Assert.AreEqual(15, JUGYO(jj).intNKJH(4).intHOPT, "a fixed mark with no day is lowered")
        ' Five periods in all, four from the lesson and one from the joint lesson, and the two
        ' unplaced ones remain.
        Assert.AreEqual(5, gintKOMA)
        Assert.AreEqual(2, gintNOKORI)
    End Sub

    <Test>
    Public Sub JSoutALL_LogsMissingFieldsAndTooManyPeriods()
        ' The first lesson has teacher 0. The second puts six periods into class 2, at hour 1 of
        ' each day plus day 1 hour 2, with ONAJI set to 1. The log must name the row and the
        ' fields of each fault.
        AddLesson(1, 1, 0, 1, 1, 1, 2)
        AddLesson(2, 2, 2, 1, 1, 2, 1, 3, 1, 4, 1, 5, 1, 1, 2)
        gintONAJI = 1
        fmLOG.Instance.Text1.Text = ""
        sJSoutALL()
        StringAssert.Contains("先生が未設定(空白)の授業があります（1行目： クラス=１年Ａ：教室=１年Ａ：科目=数学）", fmLOG.Instance.Text1.Text)
        StringAssert.Contains("授業時数が多いため、配置できない授業があります。配置するためにはオプションを変更してください（2行目： クラス=１年Ｂ", fmLOG.Instance.Text1.Text)
        ' The first lesson's second period, day 1 hour 2, is expected to end unplaced with mark
        ' 10.
        Assert.AreEqual({0, 0, 10}, {JUGYO(1).intDnum(2), JUGYO(1).intHnum(2), JUGYO(1).intNKJH(2).intHOPT})
        Assert.AreEqual(1, errJUGYO)
        Assert.AreEqual(6, gintKOMA)
        Assert.AreEqual(6, gintNOKORI)
    End Sub

    <Test>
    Public Sub JSoutAllZ_ClearsEveryPlacement()
        AddLesson(1, 1, 1, 1, 1)
        AddJoint("選択", 1, 2, 2, 2)
        Sentaku(1).intDnum(1) = 2
        ' Clears both ordinary and joint placements, and the ordinary lesson is also left with
        ' numMAX 0.
        sJSoutAllZ()
        Assert.AreEqual({0, 0, 0}, {JUGYO(1).numMAX, JUGYO(1).intDnum(1), Sentaku(1).intDnum(1)})
    End Sub

    <Test>
    Public Sub ReNumJyugyo_RenumbersLessonsAndTheirCells()
        AddLesson(1, 1, 1, 1, 1)
        AddLesson(2, 2, 2, 2, 1)
        ' The numbers are swapped against index order. ReNumJyugyo restores 1 and 2, and then
        ' class 2's cell on day 2 hour 1 names lesson 2.
        JUGYO(1).intNum = 2
        JUGYO(2).intNum = 1
        sJSSETALL(True)
        ReNumJyugyo()
        Assert.AreEqual({1, 2}, {JUGYO(1).intNum, JUGYO(2).intNum})
        Assert.AreEqual("2J", CellNums(InClass2020(2).DDHH(2)(1)))
    End Sub

    <Test>
    Public Sub ReNumSJyugyo_RenumbersJointLessonsAndTheirCells()
        AddJoint("Ａ", 1, 1, 1, 1)
        AddJoint("Ｂ", 1, 2, 2, 2)
        ' Joint lesson Ｂ is placed on day 1 hour 4 for teacher 2. After renumbering, that cell
        ' names it as 2.
        Sentaku(2).intDnum(1) = 1
        Sentaku(2).intHnum(1) = 4
        Sentaku(1).intNum = 2
        Sentaku(2).intNum = 1
        sJSSETALL(True)
        ReNumSJyugyo(gintSJyugyo)
        Assert.AreEqual({1, 2}, {Sentaku(1).intNum, Sentaku(2).intNum})
        Assert.AreEqual("2S", CellNums(InTeach2020(2).DDHH(1)(4)))
    End Sub

    <Test>
    Public Sub CTNSet_ReadsTheEntriesOfACell()
        ' The lesson is class 2, subject 1, teacher 3 on day 1 hour 1. The joint lesson has rows
        ' (1,2,1) and (2,2,2) on day 1 hour 2.
        AddLesson(2, 1, 3, 1, 1)
        AddJoint("選択", 1, 1, 2, 1, 2, 2, 2)
        Sentaku(1).intDnum(1) = 1
        Sentaku(1).intHnum(1) = 2
        sJSSETALL(True)
        Dim cc, rr, ll, tt, jj, ss As Integer
        Dim ctn(8) As Integer
        ' Reading teacher 3's cell fills in class, room, subject, teacher and lesson 1, with joint
        ' number 0.
        Assert.AreEqual(2, subiCTNSet(InTeach2020(3).DDHH(1)(1), Nothing, 1, cc, rr, ll, tt, jj, ss, ctn))
        Assert.AreEqual({2, 2, 1, 3, 1, 0}, {cc, rr, ll, tt, jj, ss})
        cc = 2
        ' ctn is cleared so that the second read starts with no teachers listed.
        Array.Clear(ctn, 0, ctn.Length)
        Assert.AreEqual(2, subiCTNSet(InClass2020(2).DDHH(1)(2), Nothing, 3, cc, rr, ll, tt, jj, ss, ctn))
        Assert.AreEqual({1, 2}, {ctn(1), ctn(2)}, "both teachers of the joint lesson, most recent first")
        Assert.AreEqual(1, ss)
    End Sub

    <Test>
    Public Sub CountTjikan_CountsLessonsAndJointLessonsOfEachTeacher()
        ' Teacher 1 has two periods of lesson 1, one period of lesson 2 marked special, and one
        ' joint period through row (3,2,1).
        AddLesson(1, 1, 1, 1, 1, 1, 2)
        AddLesson(2, 2, 1, 2, 1)
        JUGYO(2).intSpecialP = 1
        AddJoint("選択", 1, 3, 2, 1)
        Sentaku(1).intDnum(1) = 3
        Sentaku(1).intHnum(1) = 1
        sJSSETALL(True)
        gintLCNT = 0
        gintLSPCNT = 0
        CountTjikan()
        Assert.AreEqual({4, 3, 1}, {Tjikan(1, 0), Tjikan(1, 1), Tjikan(1, 2)})
        ' Setting both flags is expected to drop the counts from 4, 3, 1 to 2, 2, 0.
        gintLCNT = 1
        gintLSPCNT = 1
        CountTjikan()
        Assert.AreEqual({2, 2, 0}, {Tjikan(1, 0), Tjikan(1, 1), Tjikan(1, 2)})
    End Sub

    <Test>
    Public Sub SJTanninCHG_MovesHomeroomSubjectsToTheNewClass()
        ' Subject 3 is the homeroom subject. Classes 1 and 2 each have one such lesson, with
        ' teachers 1 and 2, and the joint row (2,3,3) is also homeroom for class 2.
        AddLesson(1, 3, 1, 1, 1)
        AddLesson(2, 3, 2, 2, 1)
        AddLesson(1, 1, 1, 3, 1)
        AddJoint("選択", 1, 2, 3, 3)
        Dim tt As Integer = 1
        Dim cc As Short = 1
        Dim newCC As Short = 2
        ' Moves teacher 1's homeroom from class 1 to class 2. No sJSSETALL runs first, so the
        ' checked cells must be rebuilt by this call.
        sSJTanninCHG(tt, cc, newCC)
        Assert.AreEqual(0, JUGYO(1).CRLT(0).intT)
        Assert.AreEqual(1, JUGYO(2).CRLT(0).intT)
        Assert.AreEqual(1, JUGYO(3).CRLT(0).intT, "数学 is not a homeroom subject")
        Assert.AreEqual(1, Sentaku(1).CRLT(1).intT)
        Assert.AreEqual("2J", CellNums(InTeach2020(1).DDHH(2)(1)), "the cells follow the new teacher")
        Assert.AreEqual("", CellNums(InTeach2020(2).DDHH(2)(1)))
    End Sub
End Class
