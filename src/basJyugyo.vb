Option Strict Off
Option Explicit On

''' <summary>Placing lessons into the day/hour cells of their class, room, subject and teacher.</summary>
Module basJyugyo
    ''' <summary>Adds an entry to a cell; a cell holds at most 10 entries.</summary>
    Private Sub AddEntry(ByRef cells() As tblIN2020, ByVal no As Integer, ByVal D As Integer, ByVal H As Integer, ByVal entry As tblNKJH)
        If no <= 0 OrElse cells Is Nothing OrElse no > cells.Length - 1 Then Exit Sub
        With cells(no).DDHH(D)(H)
            If .IntNumZero >= 10 OrElse Array.IndexOf(.IntNKJH_AR, entry, 1, .IntNumZero) > 0 Then Exit Sub
            .IntNumZero += 1
            .IntNKJH_AR(.IntNumZero) = entry
        End With
    End Sub

    ''' <summary>
    ''' Places the group of slots of J that share the intJnum of slot idx at day D from hour H on,
    ''' and calls addTo for each hour with the entry to add. count 0 or less takes every slot of the
    ''' group. A day or hour of 0 leaves the group unplaced.
    ''' </summary>
    Private Sub PlaceGroup(ByRef J As TblAllJYUGYO, ByVal JJ As Integer, ByVal idx As Integer, ByVal count As Integer,
                           ByVal D As Integer, ByVal H As Integer, ByVal hoptMin As Integer, ByVal addTo As Action(Of Integer, tblNKJH))
        Dim s, k As Integer
        Dim entry As tblNKJH
        Dim jn As Integer = J.intNKJH(idx).intJnum
        If D <= 0 OrElse H <= 0 Then Exit Sub
        If count <= 0 Then count = J.numMAX
        k = 0
        For s = idx To J.numMAX
            If k >= count Then Exit For
            If J.intNKJH(s).intJnum <> jn Then Continue For
            J.intDnum(s) = D
            J.intHnum(s) = H + k
            entry.intNum = JJ
            entry.intKnum = J.intNKJH(s).intKnum
            entry.intJnum = jn
            entry.intHOPT = Math.Max(J.intNKJH(s).intHOPT, hoptMin)
            addTo(s, entry)
            k += 1
        Next
    End Sub

    ''' <summary>Adds the entry of a lesson's slot to the cells of its class, room, subject and teacher.</summary>
    Private Sub AddLessonEntry(ByVal JJ As Integer, ByVal s As Integer, ByVal entry As tblNKJH)
        Dim D As Integer = JUGYO(JJ).intDnum(s)
        Dim H As Integer = JUGYO(JJ).intHnum(s)
        With JUGYO(JJ).CRLT(0)
            AddEntry(InClass2020, .intC, D, H, entry)
            AddEntry(InRoom2020, .intR, D, H, entry)
            AddEntry(InLesson2020, .intL, D, H, entry)
            AddEntry(InTeach2020, .intT, D, H, entry)
        End With
    End Sub

    ''' <summary>Adds the entry of a joint lesson's slot to the cells of every row that takes part in it.</summary>
    Private Sub AddJointEntry(ByVal SS As Integer, ByVal s As Integer, ByVal entry As tblNKJH)
        Dim D As Integer = Sentaku(SS).intDnum(s)
        Dim H As Integer = Sentaku(SS).intHnum(s)
        For r As Integer = 1 To Sentaku(SS).intCRLTMAX
            With Sentaku(SS).CRLT(r)
                If Mid(.jFlg, entry.intKnum, 1) <> "○" Then Continue For
                AddEntry(InClass2020, .intC, D, H, entry)
                AddEntry(InRoom2020, .intR, D, H, entry)
                AddEntry(InLesson2020, .intL, D, H, entry)
                AddEntry(InTeach2020, .intT, D, H, entry)
            End With
        Next
    End Sub

    ''' <summary>Places an ordinary period group of lesson JJ.</summary>
    Public Sub sJSetTujyo(ByVal JJ As Integer, ByVal idx As Integer, ByVal count As Integer, ByVal D As Integer, ByVal H As Integer, ByVal Knum As Integer)
        PlaceGroup(JUGYO(JJ), JJ, idx, count, D, H, 0, Sub(s, e) AddLessonEntry(JJ, s, e))
    End Sub

    ''' <summary>Places a fixed period group of lesson JJ.</summary>
    Public Sub sJSetKakutei(ByVal JJ As Integer, ByVal idx As Integer, ByVal count As Integer, ByVal D As Integer, ByVal H As Integer)
        PlaceGroup(JUGYO(JJ), JJ, idx, count, D, H, 0, Sub(s, e) AddLessonEntry(JJ, s, e))
    End Sub

    ''' <summary>Places an ordinary period group of joint lesson SS.</summary>
    Public Sub sJSetTujyo2(ByVal SS As Integer, ByVal idx As Integer, ByVal count As Integer, ByVal D As Integer, ByVal H As Integer)
        PlaceGroup(Sentaku(SS), SS, idx, count, D, H, 30, Sub(s, e) AddJointEntry(SS, s, e))
    End Sub

    ''' <summary>Places a fixed period group of joint lesson SS.</summary>
    Public Sub sJSetKakutei2(ByVal SS As Integer, ByVal idx As Integer, ByVal count As Integer, ByVal D As Integer, ByVal H As Integer)
        PlaceGroup(Sentaku(SS), SS, idx, count, D, H, 40, Sub(s, e) AddJointEntry(SS, s, e))
    End Sub

    ''' <summary>
    ''' Rebuilds every cell from the lessons and joint lessons. With flag True the cell tables are
    ''' first sized to the numbers of classes, rooms, subjects and teachers.
    ''' </summary>
    Public Sub sJSSETALL(ByVal flag As Boolean)
        If flag Then
            ReDim Preserve InClass2020(Math.Max(gintClass, 1))
            ReDim Preserve InRoom2020(Math.Max(gintRoom, 1))
            ReDim Preserve InLesson2020(Math.Max(gintLesson, 1))
            ReDim Preserve InTeach2020(Math.Max(gintTeach, 1))
        End If
        InitTbINand2(InClass2020)
        InitTbINand2(InRoom2020)
        InitTbINand2(InLesson2020)
        InitTbINand2(InTeach2020)
        gintKOMA = 0
        gintNOKORI = 0
        SETAllJUGYOSub()
        SETAllSJYUSub()
    End Sub

    ''' <summary>Sets field 1 class, 2 room, 3 subject or 4 teacher of row 0 of a lesson.</summary>
    Private Sub SetField(ByRef row As tblCRLT, ByVal field As Integer, ByVal newNo As Integer)
        Select Case field
            Case 1 : row.intC = newNo
            Case 2 : row.intR = newNo
            Case 3 : row.intL = newNo
            Case 4 : row.intT = newNo
        End Select
    End Sub

    ''' <summary>Changes field (1 class, 2 room, 3 subject, 4 teacher) of lesson jj from oldNo to newNo.</summary>
    Public Sub sJchange(ByVal jj As Integer, ByVal field As Integer, ByVal oldNo As Integer, ByVal newNo As Integer)
        sItteJ(jj)
        SetField(JUGYO(jj).CRLT(0), field, newNo)
        sJSSETALL(False)
    End Sub

    ''' <summary>Changes field (1 class, 2 room, 3 subject, 4 teacher) of row kk of joint lesson ss.</summary>
    Public Sub sSchange(ByVal ss As Integer, ByVal field As Integer, ByVal oldNo As Integer, ByVal newNo As Integer, ByVal kk As Integer)
        sItteS(ss)
        SetField(Sentaku(ss).CRLT(kk), field, newNo)
        sJSSETALL(False)
    End Sub

    ''' <summary>
    ''' The kind of teacher TT's cell that CountTjikan counts: 0 nothing of TT's, 1 a lesson, 2 a
    ''' joint lesson (講座), 3 a special lesson (intSpecialP), 4 a special joint lesson.
    ''' </summary>
    Public Function fintLjikanT(ByVal cell As tblINDH2020, ByVal TT As Integer) As Integer
        For i As Integer = 1 To cell.IntNumZero
            With cell.IntNKJH_AR(i)
                If .intHOPT > 29 Then
                    For r As Integer = 1 To Sentaku(.intNum).intCRLTMAX
                        If Sentaku(.intNum).CRLT(r).intT = TT AndAlso Mid(Sentaku(.intNum).CRLT(r).jFlg, .intKnum, 1) = "○" Then
                            Return If(Sentaku(.intNum).intSpecialP >= 1, 4, 2)
                        End If
                    Next
                ElseIf JUGYO(.intNum).CRLT(0).intT = TT Then
                    Return If(JUGYO(.intNum).intSpecialP >= 1, 3, 1)
                End If
            End With
        Next
        Return 0
    End Function
End Module
