Option Strict Off
Option Explicit On

''' <summary>An MDI child that shows day/hour cells of a table as a grid: one row per record.</summary>
Public Class frmGridBase
    Inherits frmMdiChild
    Friend Grid As New DataGridView
    ''' <summary>The record numbers in the order of the rows; Nothing = 1, 2, 3, ...</summary>
    Friend Order As List(Of Integer)

    Public Sub New()
        Grid.Dock = DockStyle.Fill
        Grid.ReadOnly = True
        Grid.AllowUserToAddRows = False
        Grid.RowHeadersWidth = 120
        Controls.Add(Grid)
        ClientSize = New Size(800, 400)
    End Sub

    ''' <summary>Fills the grid from names(1..count) and their cells; a teacher row names the classes.</summary>
    Friend Sub ShowCells(ByVal names() As tblMASTER, ByVal count As Integer, ByVal cells() As tblIN2020, ByVal teacherView As Boolean)
        Dim d, h As Integer
        Grid.Rows.Clear()
        Grid.Columns.Clear()
        For d = 1 To gintDay
            For h = 1 To gintHour
                Grid.Columns.Add(d & "_" & h, Trim(gstrDay(d)) & h)
            Next
        Next
        If Grid.Columns.Count = 0 Then Exit Sub
        For Each n As Integer In If(Order, Enumerable.Range(1, Math.Max(count, 0)).ToList)
            Dim row As Integer = Grid.Rows.Add()
            Grid.Rows(row).HeaderCell.Value = Trim(names(n).strName)
            For d = 1 To gintDay
                For h = 1 To gintHour
                    Grid.Rows(row).Cells((d - 1) * gintHour + h - 1).Value = CellText(cells(n).DDHH(d)(h), teacherView)
                Next
            Next
        Next
    End Sub

    ''' <summary>The subjects of a cell, with the class in front in a teacher's view.</summary>
    Private Function CellText(ByVal cell As tblINDH2020, ByVal teacherView As Boolean) As String
        Dim s As String = ""
        For i As Integer = 1 To cell.IntNumZero
            Dim e As tblNKJH = cell.IntNKJH_AR(i)
            If s <> "" Then s &= "・"
            If e.intHOPT > 29 Then
                s &= Trim(Sentaku(e.intNum).strName)
            Else
                If teacherView Then s &= Trim(Class_Renamed(JUGYO(e.intNum).CRLT(0).intC).strName1) & " "
                s &= Trim(Lesson(JUGYO(e.intNum).CRLT(0).intL).strName1)
            End If
        Next
        Return s
    End Function
End Class
