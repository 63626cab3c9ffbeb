Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>The timetable data files: .ide/.idex (this version) and .idd (the old version's text file).</summary>
Module basFile
    ''' <summary>Saves the timetable to a .ide/.idex file. Returns 0 when saved.</summary>
    Public Function funPutIdeFile(ByVal strPath As String) As Integer
        Try
            Using fs As New FileStream(strPath, FileMode.Create)
                Dim bf As New BinaryFormatter
                bf.Serialize(fs, New Object() {gintDay, gintHour, gintKihon, gintClass, Class_Renamed, gintRoom, Room,
                    gintLesson, Lesson, gintTeach, Teach, gintJyugyo, JUGYO, gintSJyugyo, Sentaku, GintFileState})
            End Using
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>Loads a .ide/.idex file and places its lessons. Returns 0 when loaded.</summary>
    Public Function funGetIdeFile(ByVal strPath As String) As Integer
        Dim v() As Object
        Try
            Using fs As New FileStream(strPath, FileMode.Open, FileAccess.Read)
                Dim bf As New BinaryFormatter
                v = CType(bf.Deserialize(fs), Object())
            End Using
            gintDay = v(0) : gintHour = v(1) : gintKihon = v(2)
            gintClass = v(3) : Class_Renamed = v(4) : gintRoom = v(5) : Room = v(6)
            gintLesson = v(7) : Lesson = v(8) : gintTeach = v(9) : Teach = v(10)
            gintJyugyo = v(11) : JUGYO = v(12) : gintSJyugyo = v(13) : Sentaku = v(14)
            GintFileState = v(15)
        Catch ex As Exception
            Return 1
        End Try
        sJSSETALL(True)
        Return 0
    End Function

    ''' <summary>Adds a record to a class, room, subject or teacher table and returns its number.</summary>
    Private Function AddMaster(ByRef tbl() As tblMASTER, ByRef count As Integer, ByVal strName As String, ByVal strName1 As String) As Integer
        count += 1
        ReDim Preserve tbl(count + 1)
        tbl(count).Initialize()
        tbl(count + 1).Initialize()
        tbl(count).intNum = count
        tbl(count).strName = strName
        tbl(count).strName1 = strName1
        tbl(count).strName2 = strName1
        tbl(count).intLEN = 1
        Return count
    End Function

    ''' <summary>Adds a lesson or joint lesson with n ordinary periods, each its own group.</summary>
    Private Function AddLesson(ByRef tbl() As TblAllJYUGYO, ByRef count As Integer, ByVal n As Integer, ByVal hopt As Integer) As Integer
        count += 1
        ReDim Preserve tbl(count + 1)
        tbl(count).Initialize()
        tbl(count + 1).Initialize()
        tbl(count).intNum = count
        tbl(count).numMAX = n
        For i As Integer = 1 To n
            tbl(count).intNKJH(i).intKnum = i
            tbl(count).intNKJH(i).intJnum = i
            tbl(count).intNKJH(i).intHOPT = hopt
        Next
        Return count
    End Function

    ''' <summary>
    ''' Reads an old-version .idd text file. Each line is a record, its fields separated by commas;
    ''' an option row is the 96-character pattern that subiddOptSet decodes (12 days x 8 hours):
    '''   H,days,hours,option row                 the size and the basic pattern
    '''   C,name,short name,grade,option row      a class, with a room of the same name
    '''   L,name,short name,option row            a subject
    '''   T,name,short name,homeroom class,option row   a teacher
    '''   J,class,subject,teacher,periods,option row    a lesson in the class's room; "S" fixes a period
    '''   S,name,periods,class,subject,teacher[,class,subject,teacher...]   a joint lesson
    ''' Only the kinds whose letters are in strKinds are read. Returns 0 when read.
    ''' </summary>
    Public Function subGetiddFILE(ByVal strPath As String, ByVal strKinds As String) As Integer
        Dim f() As String
        Dim n, d, h As Integer
        Dim wk As Integer(,)
        Try
            gintClass = 0 : gintRoom = 0 : gintLesson = 0 : gintTeach = 0 : gintJyugyo = 0 : gintSJyugyo = 0
            ReDim Class_Renamed(1) : ReDim Room(1) : ReDim Lesson(1) : ReDim Teach(1) : ReDim JUGYO(1) : ReDim Sentaku(1)
            InitTbClass(Class_Renamed) : InitTbClass(Room) : InitTbLesson(Lesson) : InitTbTeach(Teach)
            InitTbJYUGYO(JUGYO) : InitTbGOUDO(Sentaku)
            For Each strLine As String In File.ReadAllLines(strPath)
                f = strLine.Split(","c)
                If f(0) = "" OrElse InStr(strKinds, f(0)) = 0 Then Continue For
                Select Case f(0)
                    Case "H"
                        gintDay = CInt(f(1))
                        gintHour = CInt(f(2))
                        gintKihon.Initialize()
                        subiddOptSet(gintKihon, f(3), 0)
                    Case "C"
                        n = AddMaster(Class_Renamed, gintClass, f(1), f(2))
                        Class_Renamed(n).strZoku1 = f(3)
                        subiddOptSet(Class_Renamed(n).iOPT, f(4), 0)
                        Class_Renamed(n).intRoom = AddMaster(Room, gintRoom, f(1), f(2))
                    Case "L"
                        n = AddMaster(Lesson, gintLesson, f(1), f(2))
                        subiddOptSet(Lesson(n).iOPT, f(3), 0)
                    Case "T"
                        n = AddMaster(Teach, gintTeach, f(1), f(2))
                        Teach(n).intRoom = CInt(f(3))
                        subiddOptSet(Teach(n).iOPT, f(4), 0)
                    Case "J"
                        n = AddLesson(JUGYO, gintJyugyo, CInt(f(4)), 10)
                        JUGYO(n).CRLT(0).intC = CInt(f(1))
                        JUGYO(n).CRLT(0).intR = Class_Renamed(CInt(f(1))).intRoom
                        JUGYO(n).CRLT(0).intL = CInt(f(2))
                        JUGYO(n).CRLT(0).intT = CInt(f(3))
                        ' Each "S" of the option row fixes the next period at that day and hour.
                        ReDim wk(12, 8)
                        subiddOptSetS(wk, f(5), 1)
                        h = 0
                        For d = 1 To 96
                            If wk((d - 1) \ 8 + 1, (d - 1) Mod 8 + 1) = 52 AndAlso h < JUGYO(n).numMAX Then
                                h += 1
                                JUGYO(n).intDnum(h) = (d - 1) \ 8 + 1
                                JUGYO(n).intHnum(h) = (d - 1) Mod 8 + 1
                                JUGYO(n).intNKJH(h).intHOPT = 20
                            End If
                        Next
                    Case "S"
                        n = AddLesson(Sentaku, gintSJyugyo, CInt(f(2)), 30)
                        Sentaku(n).strName = f(1)
                        For d = 3 To f.Length - 3 Step 3
                            Sentaku(n).intCRLTMAX += 1
                            With Sentaku(n).CRLT(Sentaku(n).intCRLTMAX)
                                .intC = CInt(f(d))
                                .intR = Class_Renamed(.intC).intRoom
                                .intL = CInt(f(d + 1))
                                .intT = CInt(f(d + 2))
                                .jFlg = New String("○"c, Sentaku(n).numMAX)
                            End With
                        Next
                End Select
            Next
        Catch ex As Exception
            Return 1
        End Try
        GintFileState = 0
        sJSSETALL(True)
        Return 0
    End Function
End Module
