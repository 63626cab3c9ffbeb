''' <summary>
''' Hands out one shared instance of this form through a property, building a new one only when none
''' exists or the last was disposed.
''' </summary>
Public Class frmSenCheck
    Inherits frmSentakuBase
    Private Shared _instance As frmSenCheck
    Public Shared ReadOnly Property Instance() As frmSenCheck
        Get
            ' A closed form is disposed and cannot be shown again, so it gets replaced rather than
            ' returned.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmSenCheck()
            End If
            Return _instance
        End Get
    End Property

    Private Sub frmSenCheck_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

End Class
