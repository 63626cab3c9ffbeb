Option Strict Off
Option Explicit On

''' <summary>
''' Converters for Array.ConvertAll that multiply the class, room, subject and teacher numbers by
''' ScaleFactors: a factor of 0 erases that field, 1 keeps it.
''' </summary>
Friend Class EraseCrltFilter
    Public ScaleFactors As tblCRLT

    Public Sub New(ByVal factors As tblCRLT)
        ScaleFactors = factors
    End Sub

    Private Function Scale(ByVal row As tblCRLT) As tblCRLT
        row.intC *= ScaleFactors.intC
        row.intR *= ScaleFactors.intR
        row.intL *= ScaleFactors.intL
        row.intT *= ScaleFactors.intT
        Return row
    End Function

    ''' <summary>Scales every row of a joint lesson; a row left with no field set is dropped.</summary>
    Public Function ApplyDeadOrAliveFilter(ByVal s As TblAllJYUGYO) As TblAllJYUGYO
        Dim c As TblAllJYUGYO = tJYUGYOClones(s)
        If c.CRLT Is Nothing Then Return c
        Dim kept As Integer = 0
        For i As Integer = 1 To c.intCRLTMAX
            Dim row As tblCRLT = Scale(c.CRLT(i))
            If row.intC <> 0 OrElse row.intR <> 0 OrElse row.intL <> 0 OrElse row.intT <> 0 Then
                kept += 1
                c.CRLT(kept) = row
            End If
        Next
        For i As Integer = kept + 1 To c.intCRLTMAX
            c.CRLT(i) = New tblCRLT
        Next
        c.intCRLTMAX = kept
        Return c
    End Function

    ''' <summary>Scales the row CRLT(0) of a lesson.</summary>
    Public Function ScaleLessonRow(ByVal j As TblAllJYUGYO) As TblAllJYUGYO
        Dim c As TblAllJYUGYO = tJYUGYOClones(j)
        If c.CRLT IsNot Nothing Then c.CRLT(0) = Scale(c.CRLT(0))
        Return c
    End Function

    ''' <summary>Scales an entry of the remaining-periods list; its count intNum stays.</summary>
    Public Function ScaleNokoriLine(ByVal k As AIgogo.tblNOKORI) As AIgogo.tblNOKORI
        k.intC *= ScaleFactors.intC
        k.intR *= ScaleFactors.intR
        k.intL *= ScaleFactors.intL
        k.intT *= ScaleFactors.intT
        Return k
    End Function
End Class
