Option Strict Off
Option Explicit On

''' <summary>The timetable of every class.</summary>
Public Class frmClassJA
    Inherits frmGridBase

    ''' <summary>
    ''' Name is set because the tests find open windows by it. The grid is filled here through the
    ''' shared paint routine, so it already holds the timetable before Show.
    ''' </summary>
    Public Sub New()
        Name = "frmClassJA"
        Text = "クラス別時間割（全体）"
        frmClassJA_Paint(Me)
    End Sub

    ''' <summary>
    ''' Fills the grid from the class records, their count and the class cells. The teacher window
    ''' passes True instead of False, and the tests expect each of its entries to start with the
    ''' class's strName1.
    ''' </summary>
    Public Shared Sub frmClassJA_Paint(ByVal form As frmClassJA)
        form.ShowCells(Class_Renamed, gintClass, InClass2020, False)
    End Sub
End Class

''' <summary>The timetable of every teacher.</summary>
Public Class frmTeachJA
    Inherits frmGridBase

    Public Sub New()
        Name = "frmTeachJA"
        Text = "先生別時間割（全体）"
        frmTeachJA_Paint(Me)
    End Sub

    ''' <summary>
    ''' This mirrors the class window but uses the teacher records and cells, with the flag set to
    ''' True.
    ''' </summary>
    Public Shared Sub frmTeachJA_Paint(ByVal form As frmTeachJA)
        form.ShowCells(Teach, gintTeach, InTeach2020, True)
    End Sub
End Class

''' <summary>The whole timetable, one row per class in class-number order.</summary>
Public Class frmTenall2
    Inherits frmGridBase

    Public Sub New()
        Name = "frmTenall2"
        Text = "全体の時間割"
    End Sub

    ''' <summary>Sets the row order: the classes by their numbers.</summary>
    Public Sub sNarabiSET()
        ' OrderBy is stable, so classes with equal intNum keep their index order. Math.Max stops a
        ' negative count from making Range throw, and a count of 0 gives an empty order. For
        ' example, intNum 2 and 1 for classes 1 and 2 give Order {2, 1}.
        Order = Enumerable.Range(1, Math.Max(gintClass, 0)).OrderBy(Function(c) Class_Renamed(c).intNum).ToList
    End Sub

    ''' <summary>Fits the columns to their contents.</summary>
    Public Sub ReDesigner()
        Grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
    End Sub

    Public Sub frmTenall2_Paint(ByVal form As frmTenall2)
        form.ShowCells(Class_Renamed, gintClass, InClass2020, False)
    End Sub

    ''' <summary>
    ''' Unlike the JA windows, this window paints only on Load. The order must be set before
    ''' painting, and the column fit comes last so that it measures the painted text.
    ''' </summary>
    Private Sub frmTenall2_Load(sender As Object, e As EventArgs) Handles Me.Load
        sNarabiSET()
        frmTenall2_Paint(Me)
        ReDesigner()
    End Sub
End Class

''' <summary>The new timetable, its classes grouped by grade (JKantan.tNen).</summary>
Public Class frmTestV
    Inherits frmGridBase

    Public Sub New()
        Name = "frmTestV"
        Text = "新しい時間割"
    End Sub

    Public Sub frmTestV_Paint(ByVal form As frmTestV)
        Dim nen As New List(Of String)(If(JKantan.tNen, New String() {}))
        ' IndexOf gives -1 for a grade missing from tNen. Masking with &H7FFFFFFF turns that into
        ' Integer.MaxValue, so those classes sort last while known grades keep their list
        ' position. With tNen {"", "１年", "２年", "３年"}, a class whose trimmed strZoku1 is "２年" sorts
        ' by 2.
        form.Order = Enumerable.Range(1, Math.Max(gintClass, 0)).OrderBy(Function(c) nen.IndexOf(Trim(Class_Renamed(c).strZoku1)) And &H7FFFFFFF).ToList
        form.ShowCells(Class_Renamed, gintClass, InClass2020, False)
    End Sub

    ''' <summary>
    ''' Painting happens at Load rather than in the constructor, so the grouping uses the tNen in
    ''' place when the window loads.
    ''' </summary>
    Private Sub frmTestV_Load(sender As Object, e As EventArgs) Handles Me.Load
        frmTestV_Paint(Me)
    End Sub
End Class
