<TestFixture>
Public Class ProbeTests
    <Test>
    Public Sub HelpOpen_MissingGuide_ShowsMessage()
        gstrAplPath = IO.Path.GetTempPath & "nohelp\"
        Using m As New MsgAnswer(DialogResult.OK)
            subHELPOpen("")
            Assert.AreEqual(1, m.Texts.Count)
            StringAssert.Contains("ヘルプ用のファイルが見つかりません", m.Texts(0))
        End Using
    End Sub
End Class
