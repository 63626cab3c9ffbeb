Option Strict Off
Option Explicit On

''' <summary>A TextBox that keeps carriage returns and line feeds out of its text.</summary>
Public Class REMOVEcrlfTextBox
    Inherits TextBox

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        If Text.IndexOfAny(New Char() {ChrW(13), ChrW(10)}) >= 0 Then
            Text = Text.Replace(vbCr, "").Replace(vbLf, "")
            Return
        End If
        MyBase.OnTextChanged(e)
    End Sub
End Class
