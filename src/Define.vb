Option Strict Off
Option Explicit On

''' <summary>
''' The timetable's table types. Each table type is a Structure whose arrays are made by
''' Initialize(), so ReDim can grow a table and Initialize its new elements at once.
''' </summary>
Module Define
    Public gstrGetPath As String
    Public gstrGetFile As String

    ''' <summary>Day and hour bounds of every day/hour table: at least 14 days and 16 hours.</summary>
    Friend Function DayMax() As Integer
        Return Math.Max(gintDay, 14)
    End Function

    Friend Function HourMax() As Integer
        Return Math.Max(gintHour, 16)
    End Function

    ''' <summary>A [day, hour] pattern; a cell above 0 marks the day and hour as usable.</summary>
    <Serializable>
    Public Structure OptionTable
        Public iNM(,) As Integer

        Public Sub New(ByVal flag As Boolean)
            Initialize()
        End Sub

        Public Sub Initialize()
            ReDim iNM(DayMax(), HourMax())
        End Sub
    End Structure

    ''' <summary>One row of a lesson: class, room, subject and teacher numbers (0 = not set).</summary>
    <Serializable>
    Public Structure tblCRLT
        Public intC As Integer
        Public intR As Integer
        Public intL As Integer
        Public intT As Integer
        Public intSQ As Integer
        ''' <summary>"○" at position k marks the row as taking part in period k.</summary>
        Public jFlg As String
    End Structure

    ''' <summary>A period slot of a lesson, and an entry of a day/hour cell.</summary>
    <Serializable>
    Public Structure tblNKJH
        Public intNum As Integer
        Public intKnum As Integer
        Public intJnum As Integer
        ''' <summary>10..13 ordinary (11/12/13 mark runs), >19 fixed, >29 joint, >39 fixed joint.</summary>
        Public intHOPT As Integer
    End Structure

    ''' <summary>One day/hour cell: IntNumZero entries in use in IntNKJH_AR(1..10).</summary>
    Public Structure tblINDH2020
        Public IntNumZero As Integer
        Public IntNKJH_AR() As tblNKJH

        Public Sub Initialize()
            IntNumZero = 0
            ReDim IntNKJH_AR(10)
        End Sub
    End Structure

    ''' <summary>The day/hour cells of one class, room, subject or teacher: DDHH(day)(hour).</summary>
    Public Structure tblIN2020
        Public DDHH()() As tblINDH2020

        Public Sub Initialize()
            ReDim DDHH(DayMax())
            For d As Integer = 0 To DDHH.Length - 1
                DDHH(d) = New tblINDH2020(HourMax()) {}
                For h As Integer = 0 To DDHH(d).Length - 1
                    DDHH(d)(h).Initialize()
                Next
            Next
        End Sub

        Public Function Clones() As tblIN2020
            Dim c As tblIN2020 = Me
            If DDHH Is Nothing Then Return c
            c.DDHH = New tblINDH2020(DDHH.Length - 1)() {}
            For d As Integer = 0 To DDHH.Length - 1
                c.DDHH(d) = DDHH(d).Clone
                For h As Integer = 0 To c.DDHH(d).Length - 1
                    If c.DDHH(d)(h).IntNKJH_AR IsNot Nothing Then c.DDHH(d)(h).IntNKJH_AR = c.DDHH(d)(h).IntNKJH_AR.Clone
                Next
            Next
            Return c
        End Function
    End Structure

    ''' <summary>A class, room, subject or teacher record.</summary>
    <Serializable>
    Public Structure tblMASTER
        Public strName As String
        Public strName1 As String
        Public strName2 As String
        Public intNum As Integer
        Public intRoom As Integer
        Public intLEN As Integer
        Public lngColor As Integer
        Public strZoku1 As String
        Public strZoku2 As String
        Public strZoku3 As String
        Public strZoku4 As String
        Public strZoku5 As String
        Public strZoku6 As String
        Public strsCHOOL As String
        Public iOPT As OptionTable
        Public intSpecialP As Integer
        Public int2PerDay As Integer
        Public optRENZOK As Integer
        Public opt1JKN As Integer
        Public optMAX As Integer
        Public optRENs As Integer
        Public optRENBRK As Integer
        Public optNJKN As Integer
        Public opt1JKin As Integer
        Public optGOZEN As Integer
        Public optONAJ As Integer
        Public optTCLSRen As Integer
        Public optGakunen As Integer

        Public Sub Initialize()
            iOPT.Initialize()
        End Sub

        Public Function Clones() As tblMASTER
            Dim c As tblMASTER = Me
            If iOPT.iNM IsNot Nothing Then c.iOPT.iNM = iOPT.iNM.Clone
            Return c
        End Function
    End Structure

    ''' <summary>A lesson (JUGYO) or a joint lesson (Sentaku) with its period slots 1..32.</summary>
    <Serializable>
    Public Structure TblAllJYUGYO
        Public strName As String
        Public strName1 As String
        Public strName2 As String
        Public intNum As Integer
        Public numMAX As Integer
        Public intDnum() As Integer
        Public intHnum() As Integer
        Public intNKJH() As tblNKJH
        ''' <summary>A lesson uses CRLT(0); a joint lesson uses CRLT(1..intCRLTMAX).</summary>
        Public CRLT() As tblCRLT
        Public intCRLTMAX As Integer
        Public iOPT(,) As Integer
        Public intSpecialP As Integer
        Public AvailableDays() As Integer

        Public Sub Initialize()
            ReDim intDnum(32)
            ReDim intHnum(32)
            ReDim intNKJH(32)
            ReDim CRLT(40)
            ReDim iOPT(DayMax(), HourMax())
        End Sub

        ''' <summary>
        ''' Removes the rows 1..intCRLTMAX that share a nonzero class, room, subject or teacher with
        ''' crlt. Returns -2 when no row matched, -1 when the entry has no rows table (it must be
        ''' initialised), 0 when no row is left, or else the number of rows left.
        ''' </summary>
        Public Function RemoveCRLT(ByVal crlt As tblCRLT) As SByte
            If Me.CRLT Is Nothing Then Return -1
            Dim kept As Integer = 0
            For i As Integer = 1 To intCRLTMAX
                If Not CrltMatches(Me.CRLT(i), crlt) Then
                    kept += 1
                    Me.CRLT(kept) = Me.CRLT(i)
                End If
            Next
            If kept = intCRLTMAX Then Return -2
            For i As Integer = kept + 1 To intCRLTMAX
                Me.CRLT(i) = New tblCRLT
            Next
            intCRLTMAX = kept
            Return CSByte(Math.Min(kept, SByte.MaxValue))
        End Function
    End Structure

    ''' <summary>True when a and b share a nonzero class, subject, room or teacher.</summary>
    Friend Function CrltMatches(ByVal a As tblCRLT, ByVal b As tblCRLT) As Boolean
        Return (a.intC <> 0 AndAlso a.intC = b.intC) OrElse (a.intL <> 0 AndAlso a.intL = b.intL) _
            OrElse (a.intR <> 0 AndAlso a.intR = b.intR) OrElse (a.intT <> 0 AndAlso a.intT = b.intT)
    End Function

    ''' <summary>An item of the school-affairs list (gintGakujiOpt).</summary>
    Public Structure tblGAKUJI
        Public iNum As Integer
        Public iJUN As Integer
        Public FLG As Integer
    End Structure

    ''' <summary>A deep copy of a lesson, so the copy's slots and rows can change on their own.</summary>
    Public Function tJYUGYOClones(ByVal T As TblAllJYUGYO) As TblAllJYUGYO
        Dim c As TblAllJYUGYO = T
        If T.intDnum IsNot Nothing Then c.intDnum = T.intDnum.Clone
        If T.intHnum IsNot Nothing Then c.intHnum = T.intHnum.Clone
        If T.intNKJH IsNot Nothing Then c.intNKJH = T.intNKJH.Clone
        If T.CRLT IsNot Nothing Then c.CRLT = T.CRLT.Clone
        If T.iOPT IsNot Nothing Then c.iOPT = T.iOPT.Clone
        If T.AvailableDays IsNot Nothing Then c.AvailableDays = T.AvailableDays.Clone
        Return c
    End Function

    ''' <summary>Initialises the records that have no pattern yet; records in use keep theirs.</summary>
    Public Sub InitTbClass(ByRef tbl() As tblMASTER)
        For i As Integer = 0 To tbl.Length - 1
            If tbl(i).iOPT.iNM Is Nothing Then tbl(i).Initialize()
        Next
    End Sub

    Public Sub InitTbLesson(ByRef tbl() As tblMASTER)
        InitTbClass(tbl)
    End Sub

    Public Sub InitTbTeach(ByRef tbl() As tblMASTER)
        InitTbClass(tbl)
    End Sub

    Public Sub InitTbJYUGYO(ByRef tbl() As TblAllJYUGYO)
        For i As Integer = 0 To tbl.Length - 1
            tbl(i).Initialize()
        Next
    End Sub

    Public Sub InitTbGOUDO(ByRef tbl() As TblAllJYUGYO)
        InitTbJYUGYO(tbl)
    End Sub

    Public Sub InitTbINand2(ByRef tbl() As tblIN2020)
        For i As Integer = 0 To tbl.Length - 1
            tbl(i).Initialize()
        Next
    End Sub
End Module
