' Shared helpers for MDI child forms and for combo boxes. One group walks
' MainForm.Instance.MdiChildren and, for each child other than the caller, repaints it, enables or
' disables it, or calls its Paint routine when its label matches the record in a TblAllJYUGYO. A
' second group refills combo boxes from the global Teach, Lesson, Class_Renamed, Room and gstrDay
' data, reading each array from index 1 up to its gint count. Three of the fillers also set a
' control named ToolTip1 on the owning form, and the last two routines format padded wide text and
' rebuild a class's strZoku3 from its teachers.
Option Strict Off
Option Explicit On

Partial Module MainAndSub
    ''' <summary>
    ''' Calls FrmTHREAD on each MDI child that is not disposed and whose Name differs from Meform's,
    ''' then brings Meform to the front. Children are compared by Name, so other open instances of
    ''' Meform's form class are skipped as well.
    ''' </summary>
    Public Sub sfrmPaintALLnMe(ByRef Meform As Form)
        ' Static flag kept across calls, so a nested call made while the loop is still running
        ' returns at once instead of walking the children again.
        Static _isPainting As Boolean
        Dim frmwork As Object
        If _isPainting = True Then Exit Sub
        ' Turns off any active error handler, so errors raised inside the loop go to the caller.
        On Error GoTo 0
        _isPainting = True
        ' frmwork is an Object, so Name, IsDisposed and the member calls on it are bound at run
        ' time, which Option Strict Off allows.
        For Each frmwork In MainForm.Instance.MdiChildren
            If frmwork.Name <> Meform.Name Then
                If frmwork.IsDisposed = False Then
                    Call FrmTHREAD(frmwork)
                End If
            End If
        Next frmwork

        _isPainting = False
        Meform.BringToFront()

    End Sub
    ''' <summary>
    ''' Sets Enabled to the given value on every MDI child whose Name differs from Meform's, then
    ''' brings Meform to the front. The static flag makes a nested call during the loop return at
    ''' once.
    ''' </summary>
    Public Sub sfrmEnableALLnMe(ByRef Meform As Form, ByRef enable As Boolean)
        Static _isEnabling As Boolean
        Dim frmwork As Object
        If _isEnabling = True Then Exit Sub
        _isEnabling = True
        For Each frmwork In MainForm.Instance.MdiChildren
            If frmwork.Name <> Meform.Name Then frmwork.Enabled = enable
        Next frmwork
        Meform.BringToFront()
        _isEnabling = False
    End Sub
    ''' <summary>
    ''' Repaints open views only when at least one entry from 1 to numMAX has both intDnum and
    ''' intHnum above zero. Each child is matched by Name, and single-item views also need the
    ''' number in their label to equal the class, room, lesson or teacher number in CRLT(0).
    ''' frmClassJA and frmTeachJA are repainted with no label check, and each paint routine receives
    ''' the form itself.
    ''' </summary>
    Public Sub sfrmPaintCRLT(ByRef jyuCRLT As TblAllJYUGYO)
        Dim frmwork As Object
        If jyuCRLT.numMAX > 0 Then
            Dim i As Integer
            Dim placed As Integer
            placed = 0
            For i = 1 To jyuCRLT.numMAX
                ' placed works as a found flag, and the first qualifying entry ends the scan. And
                ' evaluates both comparisons, but that does not change the result.
                If jyuCRLT.intDnum(i) > 0 And jyuCRLT.intHnum(i) > 0 Then
                    placed = 1
                    Exit For
                End If
            Next i
            If placed = 1 Then
                For Each frmwork In MainForm.Instance.MdiChildren
                    If frmwork.Name = "frmClassS" Then
                        ' Val reads leading digits only, so a label of "12" matches intC = 12, and
                        ' an empty label gives 0.
                        If Val(frmwork.lblClass.Text) = jyuCRLT.CRLT(0).intC Then
                            frmwork.frmClassS_Paint(frmwork)
                        End If
                    ElseIf frmwork.Name = "frmClassJS" Then
                        If Val(frmwork.lblClass.Text) = jyuCRLT.CRLT(0).intC Then
                            frmwork.frmClassJS_Paint(frmwork)
                        End If
                    ElseIf frmwork.Name = "frmClassJA" Then
                        frmwork.frmClassJA_Paint(frmwork)

                    ElseIf frmwork.Name = "frmRoomS" Then
                        If Val(frmwork.lblRoom.Text) = jyuCRLT.CRLT(0).intR Then
                            frmwork.frmRoomS_Paint(frmwork)
                        End If
                    ElseIf frmwork.Name = "frmLessonS" Then
                        If Val(frmwork.lblLesson.Text) = jyuCRLT.CRLT(0).intL Then
                            frmwork.frmLessonS_Paint(frmwork)
                        End If
                    ElseIf frmwork.Name = "frmTeachS" Then
                        If Val(frmwork.LblTeach.Text) = jyuCRLT.CRLT(0).intT Then
                            frmwork.frmTeachS_Paint(frmwork)
                        End If
                    ElseIf frmwork.Name = "frmTeachJS" Then
                        If Val(frmwork.LblTeach.Text) = jyuCRLT.CRLT(0).intT Then
                            frmwork.frmTeachJS_Paint(frmwork)
                        End If
                    ElseIf frmwork.Name = "frmTeachJA" Then
                        frmwork.frmTeachJA_Paint(frmwork)
                    End If
                Next frmwork
            End If
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds comb1 as a blank item at index 0 followed by each distinct trimmed
    ''' Teach(k).strZoku2 in first-seen order, then selects the last one added; strA is not read.
    ''' Example: values "A", "", "B", "A" give items "", "A", "B", with cnti = 2 and "B" selected.
    ''' </summary>
    Public Sub sComb1Set(ByRef comb1 As System.Windows.Forms.ComboBox, ByVal strA As String)
        Dim frmf As Form
        Dim wEnabled As Boolean
        Dim cnti As Integer
        Dim i As Integer
        Dim k As Integer
        Dim CtlX As Control
        frmf = comb1.FindForm
        wEnabled = comb1.Enabled
        ' The combo is disabled during the rebuild and re-enabled at the end only if it was
        ' enabled on entry, so a combo that starts disabled stays disabled.
        If wEnabled = True Then comb1.Enabled = False
        comb1.Items.Clear()
        comb1.Items.Insert(0, "")
        cnti = 0
        If gintTeach > 0 Then
            For k = 1 To gintTeach
                If k = 1 Then
                    ' Teach(1) is inserted without the blank check, so an empty first value
                    ' becomes an empty item at index 1.
                    comb1.Items.Insert(1, Trim(Teach(k).strZoku2))
                    cnti = 1
                Else
                    If Trim(Teach(k).strZoku2) <> "" Then
                        For i = 1 To cnti
                            If Trim(Teach(k).strZoku2) = comb1.Items(i).ToString() Then Exit For
                        Next i
                        ' When the inner For runs to completion, i ends at cnti + 1, so i > cnti
                        ' means no existing item matched.
                        If i > cnti Then
                            cnti = cnti + 1
                            comb1.Items.Insert(cnti, Trim(Teach(k).strZoku2))
                        End If
                    End If
                End If
            Next k
            ' Only the form's direct Controls are searched by Name. cnti = 1 means a single
            ' distinct value was collected, which selects the first message.
            For Each CtlX In frmf.Controls
                If CtlX.Name = "ToolTip1" Then
                    If cnti = 1 Then
                        CtlX.Text = "科コメントの登録がありませんでした"
                    Else
                        CtlX.Text = "登録されている科コメントにチェックをつけます"
                    End If
                End If
            Next CtlX
            ' When gintTeach is 0 this block is skipped, the combo holds only the blank item, and
            ' nothing is selected.
            comb1.SelectedIndex = cnti
        End If
        If wEnabled = True Then comb1.Enabled = wEnabled
    End Sub
    ''' <summary>
    ''' Same procedure as sComb1Set, but the values come from Lesson(1..gintLesson).strZoku2. It
    ''' uses the same two tooltip messages.
    ''' </summary>
    Public Sub sComb1LSNSet(ByRef comb1 As System.Windows.Forms.ComboBox, ByVal strA As String)
        Dim frmf As Form
        Dim wEnabled As Boolean
        Dim cnti As Integer
        Dim i As Integer
        Dim k As Integer
        Dim CtlX As Control
        frmf = comb1.FindForm
        wEnabled = comb1.Enabled
        If wEnabled = True Then comb1.Enabled = False
        comb1.Items.Clear()
        comb1.Items.Insert(0, "")
        cnti = 0
        If gintLesson > 0 Then
            For k = 1 To gintLesson
                If k = 1 Then
                    comb1.Items.Insert(1, Trim(Lesson(k).strZoku2))
                    cnti = 1
                Else
                    If Trim(Lesson(k).strZoku2) <> "" Then
                        For i = 1 To cnti
                            If Trim(Lesson(k).strZoku2) = comb1.Items(i).ToString() Then Exit For
                        Next i
                        If i > cnti Then
                            cnti = cnti + 1
                            comb1.Items.Insert(cnti, Trim(Lesson(k).strZoku2))
                        End If
                    End If
                End If
            Next k
            For Each CtlX In frmf.Controls
                If CtlX.Name = "ToolTip1" Then
                    If cnti = 1 Then
                        CtlX.Text = "科コメントの登録がありませんでした"
                    Else
                        CtlX.Text = "登録されている科コメントにチェックをつけます"
                    End If
                End If
            Next CtlX
            comb1.SelectedIndex = cnti
        End If
        If wEnabled = True Then comb1.Enabled = wEnabled
    End Sub

    ''' <summary>
    ''' Fills comb2 with names: type 0 uses teachers, 1 uses classes and 2 uses rooms, and any other
    ''' type leaves it empty. Items are zero-based, so index 0 holds record 1. indexofitem is
    ''' selected only if it is below the item count; for example, with 5 teachers an index of 5
    ''' selects nothing.
    ''' </summary>
    Public Sub SCombSetTCR(ByRef comb2 As System.Windows.Forms.ComboBox, ByVal type As Integer, ByVal indexofitem As Integer)
        comb2.Items.Clear()
        Select Case type
            Case 0
                For k As Integer = 1 To gintTeach
                    comb2.Items.Add(Teach(k).strName)
                Next
            Case 1
                For k As Integer = 1 To gintClass
                    comb2.Items.Add(Class_Renamed(k).strName)
                Next
            Case 2
                For k As Integer = 1 To gintRoom
                    comb2.Items.Add(Room(k).strName)
                Next
        End Select
        If comb2.Items.Count > indexofitem Then comb2.SelectedIndex = indexofitem

    End Sub
    ''' <summary>
    ''' Adds each non-Nothing, non-empty entry of gstrDay in array order. strA is then selected only
    ''' if an item equals it exactly.
    ''' </summary>
    Public Sub SCombSetDays(ByRef comb2 As System.Windows.Forms.ComboBox, ByVal strA As String)
        comb2.Items.Clear()
        For Each str As String In gstrDay
            If Not str Is Nothing Then
                If str <> "" Then
                    comb2.Items.Add(str)
                End If
            End If
        Next
        If Not strA Is Nothing Then
            If comb2.Items.Contains(strA) Then
                comb2.SelectedItem = strA
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills comb2 with a blank item followed by a fixed list of nineteen grade labels, and csp
    ''' records strA's position in that list, defaulting to 1. Selection prefers IndexOf(strA).
    ''' Example: "中２年" selects 8, Nothing or "" selects the blank item at 0, and an unlisted "abc"
    ''' falls back to csp = 1.
    ''' </summary>
    Public Sub sComb2Set(ByRef comb2 As System.Windows.Forms.ComboBox, ByVal strA As String)
        Dim wEnabled As Boolean
        Dim csp As Integer
        wEnabled = comb2.Enabled
        If wEnabled = True Then comb2.Enabled = False
        comb2.Items.Clear()
        comb2.Items.Insert(0, "")
        csp = 1
        comb2.Items.Insert(1, "１年")
        If strA = "１年" Then
            csp = 1
        End If
        comb2.Items.Insert(2, "２年")
        If strA = "２年" Then
            csp = 2
        End If
        comb2.Items.Insert(3, "３年")
        If strA = "３年" Then
            csp = 3
        End If
        comb2.Items.Insert(4, "４年")
        If strA = "４年" Then
            csp = 4
        End If
        comb2.Items.Insert(5, "５年")
        If strA = "５年" Then
            csp = 5
        End If
        comb2.Items.Insert(6, "６年")
        If strA = "６年" Then
            csp = 6
        End If
        comb2.Items.Insert(7, "中１年")
        If strA = "中１年" Then
            csp = 7
        End If
        comb2.Items.Insert(8, "中２年")
        If strA = "中２年" Then
            csp = 8
        End If
        comb2.Items.Insert(9, "中３年")
        If strA = "中３年" Then
            csp = 9
        End If
        comb2.Items.Insert(10, "高１年")
        If strA = "高１年" Then
            csp = 10
        End If
        comb2.Items.Insert(11, "高２年")
        If strA = "高２年" Then
            csp = 11
        End If
        comb2.Items.Insert(12, "高３年")
        If strA = "高３年" Then
            csp = 12
        End If
        comb2.Items.Insert(13, "高４年")
        If strA = "高４年" Then
            csp = 13
        End If
        comb2.Items.Insert(14, "短１年")
        If strA = "短１年" Then
            csp = 14
        End If
        comb2.Items.Insert(15, "短２年")
        If strA = "短２年" Then
            csp = 15
        End If
        comb2.Items.Insert(16, "ほか")
        If strA = "ほか" Then
            csp = 16
        End If
        comb2.Items.Insert(17, "７年")
        If strA = "７年" Then
            csp = 17
        End If
        comb2.Items.Insert(18, "８年")
        If strA = "８年" Then
            csp = 18
        End If
        comb2.Items.Insert(19, "９年")
        If strA = "９年" Then
            csp = 19
        End If
        ' Nothing is turned into "", so IndexOf finds the blank item at index 0.
        If strA = Nothing Then strA = ""
        ' Exceptions raised while setting SelectedIndex, including any from change handlers, are
        ' caught here. The fallback retries with csp and discards a second failure.
        Try
            If comb2.Items.Count > 0 AndAlso comb2.Items.IndexOf(strA) >= 0 Then
                comb2.SelectedIndex = comb2.Items.IndexOf(strA)
            Else
                comb2.SelectedIndex = csp
            End If
        Catch ex As Exception
            Try
                comb2.SelectedIndex = csp
            Catch ex2 As Exception
            End Try
        End Try
        If wEnabled = True Then comb2.Enabled = wEnabled
    End Sub
    ''' <summary>
    ''' Overload for a grid column that fills its Items with the same twenty entries in the same
    ''' order, so item indices match the ComboBox version.
    ''' </summary>
    Public Sub sComb2Set(ByRef comb2 As System.Windows.Forms.DataGridViewComboBoxColumn, ByVal strA As String)
        Dim csp As Integer
        comb2.Items.Clear()
        comb2.Items.Insert(0, "")
        csp = 16 'ほか
        comb2.Items.Insert(1, "１年")
        If strA = "１年" Then
            csp = 1
        End If
        comb2.Items.Insert(2, "２年")
        If strA = "２年" Then
            csp = 2
        End If
        comb2.Items.Insert(3, "３年")
        If strA = "３年" Then
            csp = 3
        End If
        comb2.Items.Insert(4, "４年")
        If strA = "４年" Then
            csp = 4
        End If
        comb2.Items.Insert(5, "５年")
        If strA = "５年" Then
            csp = 5
        End If
        comb2.Items.Insert(6, "６年")
        If strA = "６年" Then
            csp = 6
        End If
        comb2.Items.Insert(7, "中１年")
        If strA = "中１年" Then
            csp = 7
        End If
        comb2.Items.Insert(8, "中２年")
        If strA = "中２年" Then
            csp = 8
        End If
        comb2.Items.Insert(9, "中３年")
        If strA = "中３年" Then
            csp = 9
        End If
        comb2.Items.Insert(10, "高１年")
        If strA = "高１年" Then
            csp = 10
        End If
        comb2.Items.Insert(11, "高２年")
        If strA = "高２年" Then
            csp = 11
        End If
        comb2.Items.Insert(12, "高３年")
        If strA = "高３年" Then
            csp = 12
        End If
        comb2.Items.Insert(13, "高４年")
        If strA = "高４年" Then
            csp = 13
        End If
        comb2.Items.Insert(14, "短１年")
        If strA = "短１年" Then
            csp = 14
        End If
        comb2.Items.Insert(15, "短２年")
        If strA = "短２年" Then
            csp = 15
        End If
        comb2.Items.Insert(16, "ほか")
        If strA = "ほか" Then
            csp = 16
        End If
        comb2.Items.Insert(17, "７年")
        If strA = "７年" Then
            csp = 17
        End If
        comb2.Items.Insert(18, "８年")
        If strA = "８年" Then
            csp = 18
        End If
        comb2.Items.Insert(19, "９年")
        If strA = "９年" Then
            csp = 19
        End If
        If strA <> "" And csp = 0 Then csp = 16
    End Sub
    ''' <summary>
    ''' Same procedure as sComb1Set, but the values come from Teach(k).strZoku4, and it has its own
    ''' pair of tooltip messages. cnti = 1 again selects the first message.
    ''' </summary>
    Public Sub sComb3Set(ByRef comb3 As System.Windows.Forms.ComboBox, ByVal strA As String)
        Dim frmf As Form
        Dim wEnabled As Boolean
        Dim cnti As Integer
        Dim i As Integer
        Dim k As Integer
        Dim CtlX As Control
        frmf = comb3.FindForm
        wEnabled = comb3.Enabled
        If wEnabled = True Then comb3.Enabled = False
        comb3.Items.Clear()
        comb3.Items.Insert(0, "")
        cnti = 0
        If gintTeach > 0 Then
            For k = 1 To gintTeach
                If k = 1 Then
                    comb3.Items.Insert(1, Trim(Teach(k).strZoku4))
                    cnti = 1
                Else
                    If Trim(Teach(k).strZoku4) <> "" Then
                        For i = 1 To cnti
                            If Trim(Teach(k).strZoku4) = comb3.Items(i) Then Exit For
                        Next i
                        If i > cnti Then
                            cnti = cnti + 1
                            comb3.Items.Insert(cnti, Trim(Teach(k).strZoku4))
                        End If
                    End If
                End If
            Next k
            For Each CtlX In frmf.Controls
                If CtlX.Name = "ToolTip1" Then
                    If cnti = 1 Then
                        CtlX.Text = "校務の登録がありませんでした"
                    Else
                        CtlX.Text = "登録されている校務にチェックをつけます"
                    End If
                End If
            Next CtlX
            comb3.SelectedIndex = cnti
        End If
        If wEnabled = True Then comb3.Enabled = wEnabled
    End Sub
    ''' <summary>
    ''' Appends a fixed run of full-width spaces, keeps the first width characters and converts the
    ''' result to wide form. Example: "AB" with width 4 gives "ＡＢ" followed by two full-width
    ''' spaces. Longer text is cut to width, and width 0 returns an empty string.
    ''' </summary>
    Public Function PadAndWidenText(ByVal text As String, ByVal width As Integer) As String
        Dim padded As String
        padded = text + "　　　　　　　　　　　　　　　　　　　　　"
        padded = Left(padded, width)
        PadAndWidenText = StrConv(padded, VbStrConv.Wide)
    End Function
    ''' <summary>
    ''' Rebuilds Class_Renamed(CC).strZoku3 from the trimmed names of every teacher whose intRoom
    ''' equals CC, in Teach order and joined by "、". Example: matching names "A" and "B" give "A、B",
    ''' and no match leaves an empty string.
    ''' </summary>
    Public Sub sTanninSet(ByRef CC As Integer)
        Dim j As Integer
        Class_Renamed(CC).strZoku3 = ""
        For j = 1 To gintTeach
            If Teach(j).intRoom = CC Then
                ' If the text built so far trims to empty, for instance after a blank first name,
                ' the next name replaces it instead of being appended.
                If Trim(Class_Renamed(CC).strZoku3) = "" Then
                    Class_Renamed(CC).strZoku3 = Trim(Teach(j).strName)
                Else
                    Class_Renamed(CC).strZoku3 = Trim(Class_Renamed(CC).strZoku3) & "、" & Trim(Teach(j).strName)
                End If
            End If
        Next j
    End Sub

End Module
