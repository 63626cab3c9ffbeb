Option Strict Off
Option Explicit On

''' <summary>
''' Undo records. Each sItteX call records one record of its table, or the whole table for index
''' 0, as it stands before the change. Nothing is recorded while gintItteFLG is 0.
''' </summary>
Module ItteModosi
    ''' <summary>0 = undo off, 2 = a little undo, other values = undo on.</summary>
    Public gintItteFLG As Integer
    Public gintItteView As Integer
    ''' <summary>The number of undo records held.</summary>
    Public ItteCount As Integer
    ''' <summary>The number of editing steps.</summary>
    Public TesuCNT As Integer

    ''' <summary>One undo record: the step, the record index (0 = whole table) and a copy of it.</summary>
    Public Structure tblItte
        Public intTesu As Integer
        Public intIndex As Integer
        Public objData As Object

        Public Sub Initialize()
            intTesu = 0
            intIndex = 0
            objData = Nothing
        End Sub
    End Structure

    Public ItteK() As tblItte
    Public ItteO() As tblItte
    Public ItteC() As tblItte
    Public ItteC1() As tblItte
    Public ItteR() As tblItte
    Public ItteR1() As tblItte
    Public ItteL() As tblItte
    Public ItteL1() As tblItte
    Public ItteT() As tblItte
    Public ItteT1() As tblItte
    Public ItteJ() As tblItte
    Public ItteS() As tblItte

    Public ItteKMAX As Integer
    Public ItteOMAX As Integer
    Public ItteCMAX As Integer
    Public ItteRMAX As Integer
    Public ItteLMAX As Integer
    Public ItteTMAX As Integer
    Public ItteSMAX As Integer
    Public ItteJMAX As Integer

    ''' <summary>
    ''' Adds a record at the first free place of Itte; when all places up to the cap are in use,
    ''' the oldest record is dropped.
    ''' </summary>
    Private Sub Record(ByRef Itte() As tblItte, ByVal cap As Integer, ByVal index As Integer, ByVal data As Object)
        Dim k As Integer
        If Itte Is Nothing Then ReDim Itte(10)
        k = Array.FindIndex(Itte, Function(r) r.objData Is Nothing)
        If k < 0 Then
            If Itte.Length < cap Then
                k = Itte.Length
                ReDim Preserve Itte(Math.Min(cap, Itte.Length * 2) - 1)
            Else
                Array.Copy(Itte, 1, Itte, 0, Itte.Length - 1)
                k = Itte.Length - 1
                ItteCount -= 1
            End If
        End If
        Itte(k).intTesu = TesuCNT
        Itte(k).intIndex = index
        Itte(k).objData = data
        ItteCount += 1
    End Sub

    Private Function CopyMasters(ByVal tbl() As tblMASTER, ByVal i As Integer) As Object
        If i = 0 Then Return Array.ConvertAll(tbl, Function(r) r.Clones)
        Return tbl(i).Clones
    End Function

    Private Function CopyCells(ByVal tbl() As tblIN2020, ByVal i As Integer) As Object
        If i = 0 Then Return Array.ConvertAll(tbl, Function(r) r.Clones)
        Return tbl(i).Clones
    End Function

    Private Function CopyLessons(ByVal tbl() As TblAllJYUGYO, ByVal i As Integer) As Object
        If i = 0 Then Return Array.ConvertAll(tbl, AddressOf tJYUGYOClones)
        Return tJYUGYOClones(tbl(i))
    End Function

    Public Sub sItteC(ByVal i As Integer)
        If gintItteFLG = 0 Then Exit Sub
        Record(ItteC, ItteCMAX, i, CopyMasters(Class_Renamed, i))
        Record(ItteC1, ItteCMAX, i, CopyCells(InClass2020, i))
    End Sub

    Public Sub sItteR(ByVal i As Integer)
        If gintItteFLG = 0 Then Exit Sub
        Record(ItteR, ItteRMAX, i, CopyMasters(Room, i))
        Record(ItteR1, ItteRMAX, i, CopyCells(InRoom2020, i))
    End Sub

    Public Sub sItteL(ByVal i As Integer)
        If gintItteFLG = 0 Then Exit Sub
        Record(ItteL, ItteLMAX, i, CopyMasters(Lesson, i))
        Record(ItteL1, ItteLMAX, i, CopyCells(InLesson2020, i))
    End Sub

    Public Sub sItteT(ByVal i As Integer)
        If gintItteFLG = 0 Then Exit Sub
        Record(ItteT, ItteTMAX, i, CopyMasters(Teach, i))
        Record(ItteT1, ItteTMAX, i, CopyCells(InTeach2020, i))
    End Sub

    Public Sub sItteJ(ByVal i As Integer)
        If gintItteFLG = 0 Then Exit Sub
        Record(ItteJ, ItteJMAX, i, CopyLessons(JUGYO, i))
    End Sub

    Public Sub sItteS(ByVal i As Integer)
        If gintItteFLG = 0 Then Exit Sub
        Record(ItteS, ItteSMAX, i, CopyLessons(Sentaku, i))
    End Sub

    ''' <summary>Records the subject option table gintOPTKam.</summary>
    Public Sub sItteO()
        If gintItteFLG = 0 Then Exit Sub
        Record(ItteO, ItteOMAX, 0, If(gintOPTKam Is Nothing, Nothing, gintOPTKam.Clone))
    End Sub
End Module
