Option Strict Off
Option Explicit On

''' <summary>The tables: reset, classes and rooms, colours, renumbering, editing and the option rows.</summary>
<TestFixture>
Public Class TablesTests
    <SetUp>
    Public Sub SetUp()
        NewTimetable()
    End Sub

    <Test>
    Public Sub InitTBL_ResetsTablesAndLoadsViewSettings()
        ' Both view sizes are stored before the reset. ViewXFT3 itself is never stored, which is
        ' what sends it to ViewXFT.
        SaveSetting("rensaTorT", "SIZE", "ViewXpC", "120")
        SaveSetting("rensaTorT", "SIZE", "ViewXFT", "33")
        AddLesson(1, 1, 1, 1, 1)
        ' The lesson just added must be gone afterwards, together with the classes the fixture
        ' made.
        subInitTBL()
        Assert.AreEqual(0, gintClass)
        Assert.AreEqual(0, gintJyugyo)
        Assert.AreEqual(120, ViewXpC)
        Assert.AreEqual(33, ViewXFT3, "a ViewXFT3 of 0 falls back to ViewXFT")
        Assert.AreEqual(7, gintGakujiOpt(0).iNum)
        Assert.AreEqual("Ａ", gstrNumABC(1))
        Assert.IsNotNull(CURico, "the drag cursor icon comes from the resources")
    End Sub

    <Test>
    Public Sub MakeClassRoom_NamesClassesAndRoomsFromTheNumberTables()
        ' The fixture made 3 grades of 2 classes each, so the classes run grade by grade: 1–2 are
        ' grade 1, 3–4 grade 2 and 5–6 grade 3. Each name is the full-width grade digit, 年 and a
        ' full-width letter, and rooms follow the same pattern.
        Assert.AreEqual(6, gintClass)
        Assert.AreEqual(6, gintRoom)
        Assert.AreEqual("１年Ａ", Class_Renamed(1).strName)
        Assert.AreEqual("３年Ｂ", Room(6).strName)
        Assert.AreEqual("２年", Class_Renamed(3).strZoku1)
        Assert.AreEqual(1, Class_Renamed(6).iOPT.iNM(5, 6), "each class copies the basic pattern")
        ' A second call with other number-table arguments appends class 7 instead of replacing the
        ' classes, and its name mixes kanji and full-width digits.
        subMakeClassRoom(1, 1, "-", 2, 3, False)
        Assert.AreEqual("一-１一", Class_Renamed(7).strName)
        Assert.AreEqual(1, Class_Renamed(6).iOPT.iNM(5, 6), "the classes already there keep their pattern")
    End Sub

    <Test>
    Public Sub MakeClassRoomTK_MakesMiddleAndHighSchoolClasses()
        ' The counts are zeroed so the call builds from scratch: six classes, the middle-school
        ' ones marked M in the name and 中 in the grade label, and the high-school rooms marked 高.
        gintClass = 0
        gintRoom = 0
        subMakeClassRoomTK(0, 1, "年", 1, 4, False)
        Assert.AreEqual(6, gintClass)
        Assert.AreEqual(6, gintRoom)
        Assert.AreEqual("M１年Ａ", Class_Renamed(1).strName)
        Assert.AreEqual("中１年", Class_Renamed(1).strZoku1)
        Assert.AreEqual("３年Ａ", Room(6).strName)
        Assert.AreEqual("高３年", Room(6).strZoku1)
        AddLesson(1, 1, 1, 1, 1)
        sJSSETALL(True)
        ' Running the call again appends six more classes for 12 in total, while lesson 1's cell
        ' in class 1 and class 6's pattern stay as they were.
        subMakeClassRoomTK(0, 1, "年", 1, 4, False)
        Assert.AreEqual(12, gintClass)
        Assert.AreEqual("1J", CellNums(InClass2020(1).DDHH(1)(1)), "the classes already there keep their cells")
        Assert.AreEqual(1, Class_Renamed(6).iOPT.iNM(5, 6))
    End Sub

    <Test>
    Public Sub ColourRoutines_ColourByGradeGroupThenName()
        ' Class 2 loses its grade, so it falls to the general colour table while class 1 keeps its
        ' grade colour.
        Class_Renamed(2).strZoku1 = ""
        subColCset()
        Assert.AreEqual(glngNENColor(1), Class_Renamed(1).lngColor)
        Assert.AreEqual(glngColorTBL(1), Class_Renamed(2).lngColor)
        ' A room whose group is not a known grade is expected to take grade colour 16.
        Room(1).strZoku1 = "ほか"
        subColRset()
        Assert.AreEqual(glngNENColor(16), Room(1).lngColor)
        ' Subjects 1 and 2 share a group. Subject 2 gets the first table colour and the ungrouped
        ' subject 3 gets the second, so groups are coloured before lone names.
        Lesson(1).strZoku2 = "理数"
        Lesson(2).strZoku2 = "理数"
        subColLset()
        Assert.AreEqual(glngColorTBL(1), Lesson(2).lngColor)
        Assert.AreEqual(glngColorTBL(2), Lesson(3).lngColor)
        ' Only teacher 3 has a group, and that teacher takes the first colour ahead of teacher 1.
        Teach(3).strZoku2 = "国語科"
        subColTset()
        Assert.AreEqual(glngColorTBL(1), Teach(3).lngColor)
        Assert.AreEqual(glngColorTBL(2), Teach(1).lngColor)
        ' Recolouring classes and rooms together again gives class 2 table colour 1, and room 6,
        ' in grade 3, gets grade colour 3.
        subColCRset()
        Assert.AreEqual(glngColorTBL(1), Class_Renamed(2).lngColor)
        Assert.AreEqual(glngNENColor(3), Room(6).lngColor)
    End Sub

    <Test>
    Public Sub CombSets_WithNoRecords_LeaveAnEnabledComboEnabled()
        ' With no teachers or subjects, each fill still leaves one item, so each call replaces the
        ' list instead of adding to it, and no call disables the box.
        gintTeach = 0
        gintLesson = 0
        Dim c As New ComboBox
        sComb1Set(c, "")
        sComb1LSNSet(c, "")
        sComb3Set(c, "")
        Assert.IsTrue(c.Enabled)
        Assert.AreEqual(1, c.Items.Count)
    End Sub

    <Test>
    Public Sub ReNumClass_MapsOldNumbersInLessonsJointLessonsAndTeachers()
        ' Classes 1 and 2 swap numbers, so old number 1 now belongs to index 2. The lesson's class
        ' 1 becomes 2, the joint row's 2 becomes 1, and teacher 1's homeroom 2 becomes 1.
        Class_Renamed(1).intNum = 2
        Class_Renamed(2).intNum = 1
        AddLesson(1, 1, 1, 1, 1)
        AddJoint("選択", 1, 2, 2, 2)
        Teach(1).intRoom = 2
        Teach(2).intRoom = 9
        ReNumClass()
        Assert.AreEqual(1, Class_Renamed(1).intNum)
        Assert.AreEqual(2, JUGYO(1).CRLT(0).intC)
        Assert.AreEqual(1, Sentaku(1).CRLT(1).intC)
        Assert.AreEqual(1, Teach(1).intRoom)
        Assert.AreEqual(0, Teach(2).intRoom, "a room past the classes maps to 0")
        Assert.AreEqual("1J", CellNums(InClass2020(2).DDHH(1)(1)))
        ' Old numbers 10 and 8 belong to indexes 1 and 2, and the lesson's 10 is expected to map
        ' to 1.
        Class_Renamed(1).intNum = 10
        Class_Renamed(2).intNum = 8
        JUGYO(1).CRLT(0).intC = 10
        ReNumClass()
        Assert.AreEqual(1, JUGYO(1).CRLT(0).intC, "a later, smaller old number keeps the earlier mapping")
    End Sub

    <Test>
    Public Sub ReNumRoom_MapsRoomsInLessonsClassesAndSubjects()
        ' Rooms 1 and 3 swap numbers. Class 1's room, which was 1, is expected to become 3, and
        ' subject 2's room 3 becomes 1.
        Room(1).intNum = 3
        Room(3).intNum = 1
        AddLesson(1, 1, 1, 1, 1)
        Lesson(2).intRoom = 3
        ReNumRoom()
        Assert.AreEqual(3, JUGYO(1).CRLT(0).intR)
        Assert.AreEqual(3, Class_Renamed(1).intRoom)
        Assert.AreEqual(1, Lesson(2).intRoom)
        Room(1).intNum = 10
        Room(2).intNum = 8
        Lesson(2).intRoom = 10
        ReNumRoom()
        Assert.AreEqual(1, Lesson(2).intRoom, "a later, smaller old number keeps the earlier mapping")
    End Sub

    <Test>
    Public Sub ReNumTeach_MapsTeachersInLessonsAndJointLessons()
        ' Teachers 1 and 3 swap. The lesson's teacher 1 becomes 3 and its cell moves to teacher
        ' 3's table, while the joint row's teacher 3 becomes 1.
        Teach(1).intNum = 3
        Teach(3).intNum = 1
        AddLesson(1, 1, 1, 1, 1)
        AddJoint("選択", 1, 2, 2, 3)
        ReNumTeach()
        Assert.AreEqual(3, JUGYO(1).CRLT(0).intT)
        Assert.AreEqual(1, Sentaku(1).CRLT(1).intT)
        Assert.AreEqual("1J", CellNums(InTeach2020(3).DDHH(1)(1)))
        Teach(1).intNum = 9
        Teach(2).intNum = 7
        Sentaku(1).CRLT(1).intT = 9
        ReNumTeach()
        Assert.AreEqual(1, Sentaku(1).CRLT(1).intT, "a later, smaller old number keeps the earlier mapping")
    End Sub

    <Test>
    Public Sub ReNumLesson_MapsSubjectsAndKeepsTheSignOfOptionRows()
        Lesson(1).intNum = 2
        Lesson(2).intNum = 1
        AddLesson(1, 1, 1, 0, 0)
        ' In the option row, -1 stands for old subject 1 with a sign. Since old number 1 is now
        ' index 2, it is expected to become -2, and the plain 2 becomes 1.
        gintOPTKamMAX = 1
        gintOPTKam(1, 1) = -1
        gintOPTKam(2, 1) = 2
        ReNumLesson()
        Assert.AreEqual(2, JUGYO(1).CRLT(0).intL)
        Assert.AreEqual(-2, gintOPTKam(1, 1))
        Assert.AreEqual(1, gintOPTKam(2, 1))
        Lesson(1).intNum = 9
        Lesson(3).intNum = 7
        JUGYO(1).CRLT(0).intL = 9
        ReNumLesson()
        Assert.AreEqual(1, JUGYO(1).CRLT(0).intL, "a later, smaller old number keeps the earlier mapping")
    End Sub

    <Test>
    Public Sub CopyClass_KeepsADeepCopyOfTheChosenClass()
        ' popCINDEX picks class 2. The class's pattern is changed after the copy, and the copy
        ' must keep the old value. The cut flag and the paste menu item are expected to be set.
        popupDEF1.popCINDEX = 2
        CopyClass(False)
        Class_Renamed(2).iOPT.iNM(1, 1) = 0
        Assert.AreEqual("１年Ｂ", popupDEF1.popClass.strName)
        Assert.AreEqual(1, popupDEF1.popClass.iOPT.iNM(1, 1))
        Assert.AreEqual(1, popupDEF1.cutCFLG)
        Assert.IsTrue(MainForm.Instance.popCPASTE.Enabled)
    End Sub

    <Test>
    Public Sub JyugyoEditAt_RemovesTheLessonsOfTheGivenTeacher()
        ' Lessons 1 and 3 have teacher 1 and are removed, and the class-2 lesson moves to index 1.
        AddLesson(1, 1, 1, 0, 0)
        AddLesson(2, 2, 2, 0, 0)
        AddLesson(3, 1, 1, 0, 0)
        JyugyoEditAt(New tblCRLT With {.intT = 1})
        Assert.AreEqual(1, gintJyugyo)
        Assert.AreEqual(2, JUGYO(1).CRLT(0).intC)
    End Sub

    <Test>
    Public Sub SentakuEditAt_RemovesRowsAndEmptiedJointLessonsAndRebuildsTheRemainingList()
        ' Ａ has only a class-1 row and is removed. Ｂ keeps its class-2 row and moves to index 1,
        ' and Ｃ moves to 2. NOKORI is rebuilt with a count of 2 in entry 0.
        AddJoint("選択Ａ", 1, 1, 1, 1)
        AddJoint("選択Ｂ", 2, 1, 2, 1, 2, 2, 2)
        AddJoint("選択Ｃ", 1, 3, 3, 3)
        SentakuEditAt(New tblCRLT With {.intC = 1})
        Assert.AreEqual(2, gintSJyugyo)
        Assert.AreEqual("選択Ｂ", Sentaku(1).strName)
        Assert.AreEqual(1, Sentaku(1).intCRLTMAX)
        Assert.AreEqual(2, Sentaku(1).CRLT(1).intC)
        Assert.AreEqual("選択Ｃ", Sentaku(2).strName)
        Assert.AreEqual(2, AIgogo.NOKORI(0).intNum)
        Assert.AreEqual(2, AIgogo.NOKORI(1).intNum, "two unplaced periods of 選択Ｂ")
    End Sub

    <Test>
    Public Sub EraseByCRLT_ClearsTheChosenFieldsAndEveryPlacement()
        ' The lesson is class 1, subject 1, teacher 2, with one placed and one unplaced period.
        ' The joint lesson is class 2, subject 2, teacher 2 on day 2 hour 2. AllSJ_PrepareAI
        ' builds NOKORI first so the erase has an entry to clear there too.
        AddLesson(1, 1, 2, 1, 1, 0, 0)
        AddJoint("選択", 1, 2, 2, 2)
        Sentaku(1).intDnum(1) = 2
        Sentaku(1).intHnum(1) = 2
        AI2020.AllSJ_PrepareAI()
        ' Only the last flag is set, and only teachers are cleared. Classes and subjects stay,
        ' while every placement goes.
        ERASE_BY_CRLT(False, False, False, True)
        Assert.AreEqual(0, JUGYO(1).CRLT(0).intT)
        Assert.AreEqual(1, JUGYO(1).CRLT(0).intC)
        Assert.AreEqual(0, JUGYO(1).intDnum(1))
        Assert.AreEqual(0, Sentaku(1).CRLT(1).intT)
        Assert.AreEqual(2, Sentaku(1).CRLT(1).intL)
        Assert.AreEqual(0, Sentaku(1).intHnum(1))
        Assert.AreEqual(0, AIgogo.NOKORI(1).intT)
        Assert.AreEqual(1, AIgogo.NOKORI(1).intNum)
    End Sub

    <Test>
    Public Sub JSplit_MovesAGroupIntoANewLesson()
        ' Groups start as the period numbers. After the edits they are 1, 2, 2, 3, so group 2
        ' covers periods 2 and 3 (day 2 hours 1 and 2). The call returns the new lesson in jj and
        ' its group, 1, in jn.
        Dim jj As Integer = AddLesson(1, 1, 1, 1, 1, 2, 1, 2, 2, 3, 1)
        JUGYO(jj).intNKJH(3).intJnum = 2
        JUGYO(jj).intNKJH(4).intJnum = 3
        Dim jn As Integer = 2
        Assert.AreEqual(0, fJSplit(jj, jn))
        Assert.AreEqual(2, jj)
        Assert.AreEqual(1, jn)
        Assert.AreEqual(2, JUGYO(2).numMAX)
        Assert.AreEqual({2, 2}, {JUGYO(2).intDnum(1), JUGYO(2).intHnum(2)})
        Assert.AreEqual(2, JUGYO(1).numMAX)
        Assert.AreEqual(3, JUGYO(1).intDnum(2))
        Assert.AreEqual(2, JUGYO(1).intNKJH(2).intJnum, "the later group's number drops by one")
        Dim one As Integer = AddLesson(2, 1, 1, 1, 1)
        Dim all As Integer = 1
        Assert.AreEqual(1, fJSplit(one, all), "splitting off every period is refused")
    End Sub

    <Test>
    Public Sub JSplit2_MovesOnePeriodAndMarksTheRunsLeft()
        ' The periods are day 1 hours 2, 3, 4 and day 2 hour 1. Moving period 4 out leaves a run
        ' of three consecutive hours, which is expected to be marked 11, 12, 13 in order and put
        ' in one group.
        Dim jj As Integer = AddLesson(1, 1, 1, 1, 2, 1, 3, 1, 4, 2, 1)
        Dim kn As Integer = 4
        Assert.AreEqual(0, fJSplit2(jj, kn))
        Assert.AreEqual(2, jj)
        Assert.AreEqual({2, 1}, {JUGYO(2).intDnum(1), JUGYO(2).intHnum(1)})
        Assert.AreEqual(3, JUGYO(1).numMAX)
        Assert.AreEqual({11, 12, 13}, {JUGYO(1).intNKJH(1).intHOPT, JUGYO(1).intNKJH(2).intHOPT, JUGYO(1).intNKJH(3).intHOPT})
        Assert.AreEqual({1, 1, 1}, {JUGYO(1).intNKJH(1).intJnum, JUGYO(1).intNKJH(2).intJnum, JUGYO(1).intNKJH(3).intJnum})
    End Sub

    <Test>
    Public Sub AddJyuGyoRange_CopiesLessonsInPlaceAndGrowsTheTable()
        AddLesson(1, 1, 1, 1, 1)
        ' Two clones of lesson 1 go in at index 2. The table had 3 slots (index 0, lesson 1 and
        ' the spare the fixture keeps at the end) and ends with 5.
        Dim copies() As TblAllJYUGYO = {tJYUGYOClones(JUGYO(1)), tJYUGYOClones(JUGYO(1))}
        AddJyuGyoRange(copies, 2)
        ' Editing a clone after the insert must not reach the table.
        copies(0).CRLT(0).intC = 5
        Assert.AreEqual(5, JUGYO.Length)
        Assert.AreEqual(1, JUGYO(2).CRLT(0).intC, "the table holds copies")
        Assert.AreEqual(1, JUGYO(3).intDnum(1))
        Assert.IsNotNull(JUGYO(3).iOPT)
    End Sub

    <Test>
    Public Sub TanninSet_JoinsTheHomeroomTeachersOfAClass()
        ' intRoom holds the homeroom class. Teachers 2 and 3 both take class 1, and their names
        ' are joined with 、 in teacher order.
        Teach(2).intRoom = 1
        Teach(3).intRoom = 1
        sTanninSet(1)
        Assert.AreEqual("鈴木、田中", Class_Renamed(1).strZoku3)
    End Sub

    <Test>
    Public Sub LessonSQSet_NumbersTheRowsOfEachSubject()
        ' Subject 1 has lessons 1 and 3 and the joint row (4,1,1), numbered 1, 2, 3 with the
        ' lessons first. Subject 2's only lesson gets 1.
        AddLesson(1, 1, 1, 0, 0)
        AddLesson(2, 2, 1, 0, 0)
        AddLesson(3, 1, 1, 0, 0)
        AddJoint("選択", 1, 4, 1, 1)
        sLessonSQSet()
        Assert.AreEqual({1, 2, 3}, {JUGYO(1).CRLT(0).intSQ, JUGYO(3).CRLT(0).intSQ, Sentaku(1).CRLT(1).intSQ})
        Assert.AreEqual(1, JUGYO(2).CRLT(0).intSQ)
    End Sub

    <Test>
    Public Sub OptionRows_CompressExpandAndDecode()
        ' Round trip through the compressed string. Row 0 and column 16 are set to show that the
        ' edges survive, and compressing the expanded table gives the same string.
        gintMASK.iNM(2, 3) = 5
        gintMASK.iNM(0, 16) = 7
        Dim back As OptionTable = fstriNMExpand(fstriNMComp(gintMASK))
        Assert.AreEqual(5, back.iNM(2, 3))
        Assert.AreEqual(7, back.iNM(0, 16))
        Assert.AreEqual(fstriNMComp(gintMASK), fstriNMComp(back.iNM))
        Dim opt As New OptionTable(True)
        ' Each character sets one period, eight to a day: characters 1 to 4 give day 1 hours 1 to
        ' 4, characters 5 to 8 are spaces, and character 9 lands on day 2 hour 1.
        subiddOptSet(opt, "1K0F    S", 1)
        Assert.AreEqual({1, 90, 0, 50, 52}, {opt.iNM(1, 1), opt.iNM(1, 2), opt.iNM(1, 3), opt.iNM(1, 4), opt.iNM(2, 1)})
        subiddOptSet(opt, "   F", 0)
        Assert.AreEqual(1, opt.iNM(1, 4), "F is a plain 1 when FDflg is 0")
        Dim cells(12, 8) As Integer
        cells(1, 1) = 7
        ' The cell version leaves the 7 in the first cell and sets the second cell to 1 from the
        ' S.
        subiddOptSetS(cells, "1S", 0)
        Assert.AreEqual({7, 1}, {cells(1, 1), cells(1, 2)})
    End Sub

    <Test>
    Public Sub InfoTexts_DescribeClassRoomTeacherAndJointLesson()
        ' The class text joins the class name, the homeroom and the grade with CRLF. Class 7 does
        ' not exist and gives an empty text.
        Class_Renamed(1).strZoku3 = "佐藤"
        Assert.AreEqual("ｸﾗｽ:１年Ａ" & vbCrLf & "担任 佐藤" & vbCrLf & "１年", fstrCCOpt(1))
        Assert.AreEqual("", fstrCCOpt(7))
        Room(2).intLEN = 2
        Assert.AreEqual("教室:１年Ｂ、同時収容数 2", fstrRROpt(2))
        Teach(1).optMAX = 4
        ' optRENBRK is set, but the expected teacher text shows only the name, the group and the
        ' daily maximum.
        Teach(1).optRENBRK = 1
        Teach(1).strZoku4 = "教務"
        Assert.AreEqual("先生:佐藤" & vbCrLf & "教務" & vbCrLf & "上限 4時間/日", fstrTTOpt(1))
        AddJoint("選択", 1, 1, 1, 1, 2, 2, 2)
        ' gintSSName chooses between a subject name (here subject 2) when it is 1 and the joint
        ' lesson's own name when it is 0.
        gintSSName = 1
        Assert.AreEqual("英語", fstrSSName(1, 1, 0, 2, 0))
        gintSSName = 0
        Assert.AreEqual("選択", fstrSSName(1, 1, 0, 2, 0))
    End Sub

    <Test>
    Public Sub Getins_FindTheSubjectAndClassOfAnEntry()
        AddLesson(1, 2, 1, 0, 0)
        AddJoint("選択", 1, 3, 1, 2, 4, 3, 3)
        ' A second argument of 10 marks an ordinary lesson and 30 a joint one, the marks the
        ' fixture gives their periods. For the joint lesson, class 4 with teacher 3 finds subject
        ' 3, and teacher 9 finds none.
        Assert.AreEqual(2, intLLgetin(1, 10, 1, 1, 1, 1))
        Assert.AreEqual(3, intLLgetin(1, 30, 1, 1, 4, 3))
        Assert.AreEqual(0, intLLgetin(1, 30, 1, 1, 4, 9))
        ' On the ordinary lesson, intCCgetin returns its class 1 whatever the last two arguments
        ' are. On the joint lesson, subject 3 with teacher 3 finds class 4.
        Assert.AreEqual(1, intCCgetin(1, 10, 1, 1, 4, 9))
        Assert.AreEqual(4, intCCgetin(1, 30, 1, 1, 3, 3))
    End Sub

    <Test>
    Public Sub CTNINC_KeepsDistinctValuesMostRecentFirst()
        Dim iCTN() As Integer = {0, 5, 3, 7, 0, 0, 0, 0, 0}
        ' The 7 already in the list moves to the front and the others shift down, so no duplicate
        ' appears. A 0 is not added.
        subiCTNINC(7, iCTN)
        Assert.AreEqual({7, 5, 3}, {iCTN(1), iCTN(2), iCTN(3)})
        subiCTNINC(0, iCTN)
        Assert.AreEqual(7, iCTN(1))
    End Sub

    <Test>
    Public Sub SortAndCompare_NokoriSComparedDBLCheck()
        ' Entry 0 holds the count, 3. Sorting by class then subject leaves it in place and gives
        ' (1,2), (1,3), (2,1).
        ReDim AIgogo.NOKORI(3)
        AIgogo.NOKORI(0).intNum = 3
        AIgogo.NOKORI(1) = New AIgogo.tblNOKORI With {.intC = 2, .intL = 1}
        AIgogo.NOKORI(2) = New AIgogo.tblNOKORI With {.intC = 1, .intL = 3}
        AIgogo.NOKORI(3) = New AIgogo.tblNOKORI With {.intC = 1, .intL = 2}
        SsortNokori(1)
        Assert.AreEqual({0, 2, 3, 1}, AIgogo.NOKORI.Select(Function(n) n.intL).ToArray)
        ' Ａ's rows carry teachers 3, 1, 3 and Ｂ's carry 1, 3, 2. funSComp returns 1 when the first
        ' sorts after the second and 0 the other way round.
        AddJoint("Ａ", 1, 1, 1, 3, 2, 1, 1, 3, 1, 3)
        AddJoint("Ｂ", 1, 1, 1, 1, 2, 1, 3, 3, 1, 2)
        Assert.AreEqual(1, funSComp(Sentaku(1), Sentaku(2), 1), "teachers 1,3 sort after 1,2,3")
        Assert.AreEqual(0, funSComp(Sentaku(2), Sentaku(1), 1))
        ' Slots 1 to 4 hold 3, 5, 3, 0. The duplicate 3 is dropped, the rest closes up with zeros,
        ' and slot 0 becomes the count, 2.
        Dim flags As Object = New Integer() {9, 3, 5, 3, 0}
        sDBLCheck(flags)
        Assert.AreEqual(New Integer() {2, 3, 5, 0, 0}, flags)
    End Sub

    <Test>
    Public Sub TextHelpers_TrimAllSpacesAndPadWide()
        ' Half- and full-width spaces are removed from every position. The pad routine widens each
        ' letter and fills out to four characters with full-width spaces.
        Assert.AreEqual("１年Ａ", fsMTrim(" １ 年　Ａ "))
        Assert.AreEqual("ａｂ　　", PadAndWidenText("ab", 4))
    End Sub

    <Test>
    Public Sub CountKOMA_CountsPeriodsAndUnplacedOnes()
        AddLesson(1, 1, 1, 1, 1, 0, 0)
        AddJoint("選択", 1, 2, 2, 2)
        ' An empty joint lesson of one period with no rows. The two lesson periods, the one 選択
        ' period and this one make KOMA 4.
        AddJoint("空", 1)
        sCountKOMA()
        Assert.AreEqual(4, gintKOMA)
        Assert.AreEqual(2, gintNOKORI, "a joint lesson with no rows is not counted as remaining")
    End Sub
End Class
