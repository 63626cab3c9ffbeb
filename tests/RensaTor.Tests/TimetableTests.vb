Option Strict Off
Option Explicit On

<TestFixture>
Public Class TimetableTests
    <SetUp>
    Public Sub SetUp()
        NewTimetable()
    End Sub

    <Test>
    Public Sub MakeClassRoom_NamesClassesAndRoomsFromTheNumberTables()
        Assert.AreEqual(6, gintClass)
        Assert.AreEqual(6, gintRoom)
        Assert.AreEqual("１年Ａ", Class_Renamed(1).strName)
        Assert.AreEqual("３年Ｂ", Room(6).strName)
        Assert.AreEqual("２年", Class_Renamed(3).strZoku1)
    End Sub
End Class
