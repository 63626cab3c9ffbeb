Option Strict Off
Option Explicit On

''' <summary>The remaining-periods list of the automatic placement.</summary>
Module AIgogo
    ''' <summary>
    ''' One line of the list: intNum periods still unplaced for this class, room, subject and
    ''' teacher. NOKORI(0).intNum holds the number of lines.
    ''' </summary>
    Public Structure tblNOKORI
        Public intNum As Integer
        Public intC As Integer
        Public intR As Integer
        Public intL As Integer
        Public intT As Integer
    End Structure

    Public NOKORI() As tblNOKORI
End Module
