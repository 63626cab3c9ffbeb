Option Strict Off
Option Explicit On

''' <summary>A small timetable built through the program's own routines, shared by the tests.</summary>
Module Fixture
    ''' <summary>Empties every setting of the program, so each test starts from the defaults.</summary>
    Sub ClearSettings()
        Try
            DeleteSetting("rensaTorT")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 5 days x 6 hours, 3 grades x 2 classes (and rooms), subjects 数学, 英語, 学活 and teachers
    ''' 佐藤, 鈴木, 田中; no lessons yet.
    ''' </summary>
    Sub NewTimetable()
        ClearSettings()
        gintDay = 5
        gintHour = 6
        ItteModosi.gintItteFLG = 0
        ItteModosi.ItteCount = 0
        subInitTBL()
        For d As Integer = 1 To 5
            gstrDay(d) = Mid("月火水木金", d, 1)
            For h As Integer = 1 To 6
                gintKihon.iNM(d, h) = 1
            Next
        Next
        subMakeClassRoom(3, 2, "年", 1, 4, False)
        gintLesson = 0
        gintTeach = 0
        For Each n As String In {"数学", "英語", "学活"}
            gintLesson += 1
            ReDim Preserve Lesson(gintLesson + 1)
            Lesson(gintLesson).Initialize()
            Lesson(gintLesson).intNum = gintLesson
            Lesson(gintLesson).strName = n
            Lesson(gintLesson).strName1 = n
        Next
        For Each n As String In {"佐藤", "鈴木", "田中"}
            gintTeach += 1
            ReDim Preserve Teach(gintTeach + 1)
            Teach(gintTeach).Initialize()
            Teach(gintTeach).intNum = gintTeach
            Teach(gintTeach).strName = n
        Next
        gintJyugyo = 0
        gintSJyugyo = 0
        sJSSETALL(True)
    End Sub

    ''' <summary>Adds a lesson of class c, subject l, teacher t with one period per placement (day, hour; 0 = unplaced).</summary>
    Function AddLesson(ByVal c As Integer, ByVal l As Integer, ByVal t As Integer, ParamArray dh() As Integer) As Integer
        gintJyugyo += 1
        ReDim Preserve JUGYO(gintJyugyo + 1)
        JUGYO(gintJyugyo).Initialize()
        JUGYO(gintJyugyo + 1).Initialize()
        With JUGYO(gintJyugyo)
            .intNum = gintJyugyo
            .CRLT(0).intC = c
            .CRLT(0).intR = c
            .CRLT(0).intL = l
            .CRLT(0).intT = t
            .numMAX = dh.Length \ 2
            For i As Integer = 1 To .numMAX
                .intNKJH(i).intKnum = i
                .intNKJH(i).intJnum = i
                .intNKJH(i).intHOPT = 10
                .intDnum(i) = dh(2 * i - 2)
                .intHnum(i) = dh(2 * i - 1)
            Next
        End With
        Return gintJyugyo
    End Function

    ''' <summary>Adds a joint lesson of n periods; rows are (class, subject, teacher) triples.</summary>
    Function AddJoint(ByVal strName As String, ByVal n As Integer, ParamArray rows() As Integer) As Integer
        gintSJyugyo += 1
        ReDim Preserve Sentaku(gintSJyugyo + 1)
        Sentaku(gintSJyugyo).Initialize()
        Sentaku(gintSJyugyo + 1).Initialize()
        With Sentaku(gintSJyugyo)
            .intNum = gintSJyugyo
            .strName = strName
            .numMAX = n
            For i As Integer = 1 To n
                .intNKJH(i).intKnum = i
                .intNKJH(i).intJnum = i
                .intNKJH(i).intHOPT = 30
            Next
            For r As Integer = 0 To rows.Length \ 3 - 1
                .intCRLTMAX += 1
                .CRLT(.intCRLTMAX).intC = rows(3 * r)
                .CRLT(.intCRLTMAX).intR = rows(3 * r)
                .CRLT(.intCRLTMAX).intL = rows(3 * r + 1)
                .CRLT(.intCRLTMAX).intT = rows(3 * r + 2)
                .CRLT(.intCRLTMAX).jFlg = New String("○"c, n)
            Next
        End With
        Return gintSJyugyo
    End Function

    ''' <summary>The subject names in a cell, joined by "・".</summary>
    Function CellNums(ByVal cell As tblINDH2020) As String
        Dim s As New List(Of String)
        For i As Integer = 1 To cell.IntNumZero
            s.Add(cell.IntNKJH_AR(i).intNum & If(cell.IntNKJH_AR(i).intHOPT > 29, "S", "J"))
        Next
        Return String.Join(",", s)
    End Function
End Module
