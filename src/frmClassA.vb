Option Strict Off
Option Explicit On

''' <summary>The list of classes: one box per class, and a button that moves to the last class.</summary>
Public Class frmClassA
    Inherits frmMdiChild
    ''' <summary>Picture1(i) shows class i.</summary>
    Friend Picture1 As New List(Of Label)
    Friend WithEvents _Command3_1 As New Button

    Public Shared ReadOnly Property Instance() As frmClassA
        Get
            Return My.Forms.frmClassA
        End Get
    End Property

    Public Sub New()
        Name = "frmClassA"
        Text = "クラス一覧"
        AutoScroll = True
        _Command3_1.Text = "最後"
        _Command3_1.SetBounds(4, 4, 80, 24)
        Controls.Add(_Command3_1)
        ClientSize = New Size(600, 400)
        frmClassA_Paint(Me)
    End Sub

    ''' <summary>Makes a box for each class and marks the current class.</summary>
    Public Sub frmClassA_Paint(ByVal form As frmClassA)
        With form
            Do While .Picture1.Count <= gintClass
                Dim box As New Label
                box.SetBounds(4 + ((.Picture1.Count - 1) Mod 6) * 96, 32 + ((.Picture1.Count - 1) \ 6) * 28, 92, 24)
                box.BorderStyle = BorderStyle.FixedSingle
                .Picture1.Add(box)
                .Controls.Add(box)
            Loop
            For i As Integer = 1 To .Picture1.Count - 1
                .Picture1(i).Visible = i <= gintClass
                If i > gintClass Then Continue For
                .Picture1(i).Text = Trim(Class_Renamed(i).strName)
                .Picture1(i).ForeColor = ColorTranslator.FromOle(Class_Renamed(i).lngColor)
                .Picture1(i).BackColor = If(i = popupDEF1.gcurPoint, SystemColors.Highlight, SystemColors.Window)
            Next
            .Picture1(0).Visible = False
        End With
    End Sub

    ''' <summary>END: moves the current class to the last class.</summary>
    Public Sub Command3_Click(sender As Object, e As EventArgs) Handles _Command3_1.Click
        popupDEF1.gcurPoint = gintClass
        frmClassA_Paint(Me)
    End Sub
End Class
