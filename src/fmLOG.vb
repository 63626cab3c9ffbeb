Option Strict Off
Option Explicit On

''' <summary>The check log that sJSoutALL writes to.</summary>
Public Class fmLOG
    Inherits frmMdiChild
    Friend Text1 As New TextBox

    ''' <summary>
    ''' Returns the form that My.Forms keeps, so every writer shares one log window.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As fmLOG
        Get
            Return My.Forms.fmLOG
        End Get
    End Property

    Public Sub New()
        Name = "fmLOG"
        Text = "チェック結果"
        ' The box is read-only and fills the form, so the log can be scrolled and copied but not
        ' edited.
        Text1.Multiline = True
        Text1.ReadOnly = True
        Text1.ScrollBars = ScrollBars.Both
        Text1.Dock = DockStyle.Fill
        Controls.Add(Text1)
        ClientSize = New Size(600, 240)
    End Sub
End Class
