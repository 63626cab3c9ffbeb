Option Strict Off
Option Explicit On

''' <summary>The start window shown when no file is given: open a file or the last one.</summary>
Public Class frmKidou
    Inherits frmMdiChild
    Friend WithEvents cmdOpen As New Button
    Friend WithEvents cmdLast As New Button

    Public Sub New()
        Text = "はじめに"
        ClientSize = New Size(320, 110)
        cmdOpen.SetBounds(20, 20, 280, 30)
        cmdOpen.Text = "時間割データファイルを開く..."
        cmdLast.SetBounds(20, 60, 280, 30)
        cmdLast.Text = "前回のファイルを開く"
        Controls.AddRange(New Control() {cmdOpen, cmdLast})
    End Sub

    Private Sub frmKidou_Load(sender As Object, e As EventArgs) Handles Me.Load
        cmdLast.Enabled = FileExists(gstrLastFile)
    End Sub

    Private Sub cmdOpen_Click(sender As Object, e As EventArgs) Handles cmdOpen.Click
        Printing.GBolTextFile = True
        Dim strPath As String = fstrGetPathName(3, "")
        Printing.GBolTextFile = False
        MainForm.Instance.OpenDataFile(strPath)
    End Sub

    Private Sub cmdLast_Click(sender As Object, e As EventArgs) Handles cmdLast.Click
        MainForm.Instance.OpenDataFile(gstrLastFile)
    End Sub
End Class

''' <summary>The start window for users with system settings.</summary>
Public Class frmKidouSP
    Inherits frmKidou
End Class
