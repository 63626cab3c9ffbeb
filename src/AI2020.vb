Option Strict Off
Option Explicit On

''' <summary>Preparation of the automatic placement.</summary>
Module AI2020
    ''' <summary>
    ''' Rebuilds the remaining-periods list NOKORI from the lessons and joint lessons: one line per
    ''' lesson, and per row of a joint lesson, that still has unplaced periods.
    ''' </summary>
    Public Sub AllSJ_PrepareAI()
        Dim list As New List(Of AIgogo.tblNOKORI)
        list.Add(New AIgogo.tblNOKORI)
        For j As Integer = 1 To gintJyugyo
            Dim n As Integer = CountUnplaced(JUGYO(j), 0)
            If n > 0 Then list.Add(NokoriLine(n, JUGYO(j).CRLT(0)))
        Next
        For s As Integer = 1 To gintSJyugyo
            For r As Integer = 1 To Sentaku(s).intCRLTMAX
                Dim n As Integer = CountUnplaced(Sentaku(s), r)
                If n > 0 Then list.Add(NokoriLine(n, Sentaku(s).CRLT(r)))
            Next
        Next
        AIgogo.NOKORI = list.ToArray
        AIgogo.NOKORI(0).intNum = list.Count - 1
    End Sub

    ''' <summary>Unplaced periods of a lesson (row 0) or of row r of a joint lesson.</summary>
    Private Function CountUnplaced(ByVal J As TblAllJYUGYO, ByVal r As Integer) As Integer
        Dim n As Integer = 0
        For i As Integer = 1 To J.numMAX
            If J.intNKJH(i).intKnum = J.intNKJH(i).intJnum AndAlso J.intDnum(i) = 0 Then
                If r = 0 OrElse Mid(J.CRLT(r).jFlg, J.intNKJH(i).intKnum, 1) = "○" Then n += 1
            End If
        Next
        Return n
    End Function

    Private Function NokoriLine(ByVal n As Integer, ByVal row As tblCRLT) As AIgogo.tblNOKORI
        Dim line As New AIgogo.tblNOKORI
        line.intNum = n
        line.intC = row.intC
        line.intR = row.intR
        line.intL = row.intL
        line.intT = row.intT
        Return line
    End Function
End Module
