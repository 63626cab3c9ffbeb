Option Strict Off
Option Explicit On

''' <summary>A window inside MainForm.</summary>
Public Class frmMdiChild
    Inherits Form

    Public Sub New()
        MdiParent = MainForm.Instance
    End Sub

    ''' <summary>
    ''' subUNLoadAll disables the children before it closes them, and Mono drops WM_CLOSE for a
    ''' disabled form, so the form is enabled again to let the close go through.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = &H10 AndAlso Not Enabled Then Enabled = True
        MyBase.WndProc(m)
    End Sub
End Class
