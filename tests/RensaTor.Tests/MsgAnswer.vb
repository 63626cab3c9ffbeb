Option Strict Off
Option Explicit On

Imports System.Reflection

''' <summary>
''' Answers the message boxes and file dialogs that open while it lives with the button of the
''' given result (under Mono the button whose text names it), and keeps their texts in Texts.
''' </summary>
Class MsgAnswer
    Implements IDisposable
    Private WithEvents tm As New Timer
    Private ReadOnly answer As DialogResult
    Public ReadOnly Texts As New List(Of String)

    Sub New(ByVal result As DialogResult)
        answer = result
        tm.Interval = 100
        tm.Start()
    End Sub

    Private Sub tm_Tick(sender As Object, e As EventArgs) Handles tm.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not f.GetType.FullName.Contains("MessageBox") AndAlso Not f.GetType.FullName.Contains("DialogForm") Then Continue For
            Dim s As String = ""
            For Each fi As FieldInfo In f.GetType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                If fi.FieldType Is GetType(String) Then s &= CStr(fi.GetValue(f)) & vbLf
            Next
            Texts.Add(s)
            Dim b As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(x) x.DialogResult = answer OrElse x.Text = answer.ToString)
            If b IsNot Nothing Then b.PerformClick() Else f.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tm.Stop()
        tm.Dispose()
    End Sub
End Class
