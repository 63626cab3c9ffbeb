Option Strict Off
Option Explicit On

''' <summary>The print setting of the teachers' timetables: the teachers to print.</summary>
Public Class PrnSetT
    Inherits frmMdiChild
    ''' <summary>
    ''' Holds one checked item per teacher; the checked items are the teachers to print.
    ''' </summary>
    Friend lstTeach As New CheckedListBox

    ''' <summary>
    ''' Returns the form that My.Forms keeps, so every caller shares one instance.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As PrnSetT
        Get
            Return My.Forms.PrnSetT
        End Get
    End Property

    Public Sub New()
        Name = "PrnSetT"
        Text = "印刷設定（先生）"
        lstTeach.Dock = DockStyle.Fill
        Controls.Add(lstTeach)
    End Sub

    Private Sub PrnSetT_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Teachers are numbered from 1, so list item i is teacher i + 1. Each item starts checked,
        ' so every teacher is selected until the user unticks one.
        For t As Integer = 1 To gintTeach
            lstTeach.Items.Add(Trim(Teach(t).strName), True)
        Next
    End Sub
End Class
