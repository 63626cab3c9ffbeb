Option Strict Off
Option Explicit On

''' <summary>The report of the placement: periods in all, placed and unplaced, and the unplaced lessons.</summary>
Public Class frmAutoReport
    Inherits frmMdiChild
    Friend Text1 As New TextBox

    Public Sub New()
        Name = "frmAutoReport"
        Text = "配置の報告"
        Text1.Multiline = True
        Text1.ReadOnly = True
        Text1.ScrollBars = ScrollBars.Both
        Text1.Dock = DockStyle.Fill
        Controls.Add(Text1)
        ClientSize = New Size(480, 320)
    End Sub

    ''' <summary>
    ''' The text is rebuilt in full on each call. The placed count is the total minus the unplaced
    ''' count, so 45 periods with 5 unplaced show 40 placed.
    ''' </summary>
    Public Sub frmAutoReport_Paint(ByVal form As frmAutoReport)
        Dim s As New System.Text.StringBuilder
        sCountKOMA()
        s.AppendLine("全コマ数：" & gintKOMA)
        s.AppendLine("配置済み：" & (gintKOMA - gintNOKORI))
        s.AppendLine("未配置：" & gintNOKORI)
        ' AllSJ_PrepareAI runs before NOKORI is read. NOKORI(0).intNum holds the row count, and
        ' the rows from index 1 are listed as class, subject, teacher and intNum.
        AI2020.AllSJ_PrepareAI()
        For i As Integer = 1 To AIgogo.NOKORI(0).intNum
            With AIgogo.NOKORI(i)
                s.AppendLine(Trim(Class_Renamed(.intC).strName) & "　" & Trim(Lesson(.intL).strName) & "　" & Trim(Teach(.intT).strName) & "：" & .intNum)
            End With
        Next
        ' Writes into the box of the form passed in, which need not be this instance.
        form.Text1.Text = s.ToString
    End Sub
End Class
