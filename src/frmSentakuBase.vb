Option Strict Off
Option Explicit On

''' <summary>
''' The base of the joint-lesson choosers: Frame4 lists the joint lessons to choose from, and the
''' lower LowPer percent of the window holds the OK and Cancel buttons.
''' </summary>
Public Class frmSentakuBase
    Inherits Form
    Friend Frame4 As New GroupBox
    Friend lstSentaku As New CheckedListBox
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button
    Private _lowPer As Integer = 20

    Public Sub New()
        Frame4.Text = "選択授業"
        lstSentaku.Dock = DockStyle.Fill
        Frame4.Controls.Add(lstSentaku)
        cmdOK.Text = "OK"
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.Text = "キャンセル"
        cmdCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {Frame4, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    ''' <summary>The percentage of the window's height below the list.</summary>
    Public Property LowPer() As Integer
        Get
            Return _lowPer
        End Get
        Set(ByVal value As Integer)
            _lowPer = value
            ArrangeControls()
        End Set
    End Property

    Private Sub ArrangeControls()
        Dim lowH As Integer = ClientSize.Height * _lowPer \ 100
        Frame4.SetBounds(8, 8, ClientSize.Width - 16, ClientSize.Height - lowH - 8)
        cmdCancel.SetBounds(ClientSize.Width - 108, ClientSize.Height - lowH + (lowH - 28) \ 2, 100, 28)
        cmdOK.SetBounds(ClientSize.Width - 216, cmdCancel.Top, 100, 28)
    End Sub

    Private Sub frmSentakuBase_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ArrangeControls()
    End Sub

    Private Sub frmSentakuBase_Load(sender As Object, e As EventArgs) Handles Me.Load
        lstSentaku.Items.Clear()
        For s As Integer = 1 To gintSJyugyo
            lstSentaku.Items.Add(Trim(Sentaku(s).strName))
        Next
        ArrangeControls()
    End Sub
End Class
