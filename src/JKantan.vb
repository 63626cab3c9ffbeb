Option Strict Off
Option Explicit On

''' <summary>The simple lesson setting (授業の簡単設定).</summary>
Module JKantan
    ''' <summary>The grades of the classes, in order of first appearance, from tNen(1).</summary>
    Public tNen() As String

    ''' <summary>Collects the grades (strZoku1) that the classes use into tNen.</summary>
    Public Sub Set_tNen()
        Dim list As New List(Of String)
        list.Add("")
        For c As Integer = 1 To gintClass
            Dim nen As String = Trim(Class_Renamed(c).strZoku1)
            If nen <> "" AndAlso Not list.Contains(nen) Then list.Add(nen)
        Next
        tNen = list.ToArray
    End Sub
End Module
