' Edits the in-memory timetable tables. It splits paths, decodes option strings into 12-by-8
' grids, counts lesson slots, and removes or renumbers classes, rooms, teachers, lessons and
' electives. Deletions shrink the 1-based global arrays and their counts. The renumbering routines
' then build a temporary TranTBL that maps each old number to its new array position, and rewrite
' every cross-reference through that table. Delete and renumber routines pass tables or slots to
' ItteModosi recorders before changing them, and the renumbering routines hold gintDAME at 1 until
' they finish.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    ''' <summary>
    ''' Moves characters from the end of FullPath into strGetFile until the remainder ends in \, /
    ''' or :, or is two characters long. "C:\data\a.txt" gives "C:\data\" and "a.txt". "abc" finds
    ''' no separator, so the path becomes the current directory with a trailing backslash and the
    ''' file becomes the trimmed input.
    ''' </summary>
    Public Sub SeparatePathAndFile(ByVal FullPath As String, Optional ByRef strGetPath As String = "", Optional ByRef strGetFile As String = "")
        'Purpose: フルパスからパス名とファイル名（もしくはフォルダー名）に分ける

        '■ パス名とファイル名を分ける
        strGetPath = FullPath
        strGetFile = ""
        ' Stopping at length 2 keeps a prefix such as "C:" intact; input of two characters or
        ' fewer never enters the loop.
        Do While Len(strGetPath) > 2 And Right(strGetPath, 1) <> "\" And Right(strGetPath, 1) <> "/" And Right(strGetPath, 1) <> ":"
            strGetFile = Right(strGetPath, 1) & strGetFile
            strGetPath = Left(strGetPath, Len(strGetPath) - 1)
        Loop
        ' Reached when no separator was found, including empty input, so the whole trimmed input
        ' is treated as a name in the current directory.
        If Right(strGetPath, 1) <> "\" And Right(strGetPath, 1) <> "/" And Right(strGetPath, 1) <> ":" Then
            strGetPath = CurDir()
            If Right(strGetPath, 1) <> "\" Then
                strGetPath = strGetPath & "\" 'カレントディレクトリを取得できなかったとき（ドライブのみ）
            End If
            strGetFile = Trim$(FullPath)
        End If
    End Sub


    ''' <summary>
    ''' Reads up to 96 characters of sOPT into a 12-by-8 grid, with row tt = (i-1)\8+1 and column w
    ''' = (i-1) Mod 8+1; character 10 lands at (2,2). Characters outside the listed cases leave
    ''' their cell unchanged.
    ''' </summary>
    Public Sub subiddOptSet(ByRef iOPT As Define.OptionTable, ByVal sOPT As String, ByVal FDflg As Integer)
        Dim s As String
        Dim tt As Integer
        Dim w As Integer
        Dim i As Integer

        For i = 1 To 96
            tt = (i - 1) \ 8 + 1
            w = (i - 1) Mod 8 + 1
            s = Mid$(sOPT, i, 1)
            Select Case s
                ' Mid$ returns "" past the end of sOPT, so a short string clears all the remaining
                ' cells.
                Case "0", " ", ""
                    iOPT.iNM(tt, w) = 0
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    iOPT.iNM(tt, w) = 1
                Case "K"
                    iOPT.iNM(tt, w) = 90
                Case "F"
                    ' FDflg 0 folds F, and S below, into the plain value 1; any other FDflg keeps
                    ' them distinct as 50 and 52.
                    If FDflg = 0 Then
                        iOPT.iNM(tt, w) = 1
                    Else
                        iOPT.iNM(tt, w) = 50
                    End If
                Case "S"
                    If FDflg = 0 Then
                        iOPT.iNM(tt, w) = 1
                    Else
                        iOPT.iNM(tt, w) = 52
                    End If
            End Select
        Next i
    End Sub 'subiddOptSet

    ''' <summary>
    ''' Uses the same position mapping as subiddOptSet, but writes only the cells marked S, so the
    ''' rest of an existing grid keeps its values.
    ''' </summary>
    Public Sub subiddOptSetS(ByRef iOPT As Integer(,), ByVal sOPT As String, ByVal FDflg As Integer)
        Dim s As String
        Dim tt As Integer
        Dim w As Integer
        Dim i As Integer

        For i = 1 To 96
            tt = (i - 1) \ 8 + 1
            w = (i - 1) Mod 8 + 1
            s = Mid$(sOPT, i, 1)
            If s = "S" Then
                If FDflg = 0 Then
                    iOPT(tt, w) = 1
                Else
                    iOPT(tt, w) = 52
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Recounts gintKOMA and gintNOKORI from zero over both lesson arrays; a slot counts only when
    ''' its intKnum equals its intJnum.
    ''' </summary>
    Public Sub sCountKOMA()
        'Purpose: 全コマ数を計算する
        Dim i As Integer
        Dim j As Integer
        Dim iMAX As Integer

        Try
            gintKOMA = 0 '全授業コマ数
            gintNOKORI = 0 '残りコマ数
            If gintJyugyo = 0 And gintSJyugyo = 0 Then Exit Sub '授業がなければ終了

            '強制授業...全数カウント
            '　　　空き数カウント
            For j = 1 To gintJyugyo
                iMAX = JUGYO(j).numMAX

                For i = 1 To iMAX
                    If JUGYO(j).intNKJH(i).intKnum = JUGYO(j).intNKJH(i).intJnum Then
                        gintKOMA = gintKOMA + 1 '全授業コマ数をカウント+1
                        ' For ordinary lessons, a counted slot is also remaining when its intDnum
                        ' is 0.
                        If JUGYO(j).intDnum(i) = 0 Then
                            gintNOKORI = gintNOKORI + 1
                        End If 'If JUGYO(J).intDnum(i) = 0 Then
                    End If 'If JUGYO(j).intNKJH(i).intKnum = JUGYO(J).intNKJH(i).intJnum Then
                Next i
            Next j

            '選択授業...全数カウント
            '　　　空き数カウント
            For j = 1 To gintSJyugyo
                iMAX = Sentaku(j).numMAX

                For i = 1 To iMAX
                    If Sentaku(j).intNKJH(i).intKnum = Sentaku(j).intNKJH(i).intJnum Then
                        gintKOMA = gintKOMA + 1 '全授業コマ数をカウント+1
                        ' Electives test intHnum instead, and count as remaining only when at
                        ' least one CRLT entry is attached.
                        If Sentaku(j).intHnum(i) = 0 Then
                            If Sentaku(j).intCRLTMAX > 0 Then
                                gintNOKORI = gintNOKORI + 1
                            End If
                        End If 'If Sentaku(j).intHnum(i) = 0 Then
                    End If 'If Sentaku(j).intNKJH(i).intKnum = Sentaku(j).intNKJH(i).intJnum Then
                Next i
            Next j
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores clones of the class at popCINDEX and of its InClass2020 entry in popupDEF1, enables
    ''' the paste and cut items, and sets cutCFLG to 1, which DELClass later resets to 0.
    ''' </summary>
    Public Function CopyClass(ByVal RemoveSJ As Boolean) As Boolean
        '現在の学級情報を退避する
        MainForm.Instance.popCPASTE.Enabled = True
        popupDEF1.popClass = Class_Renamed(popupDEF1.popCINDEX).Clones
        popupDEF1.popInClass = InClass2020(popupDEF1.popCINDEX).Clones

        MainForm.Instance.popCCUT.Enabled = True
        MainForm.Instance.popCINS.Text = "挿入"
        popupDEF1.cutCFLG = 1 'テクニックとしてコピーはしませんでした
        '削除の場合
        If RemoveSJ Then
        End If
    End Function

    ''' <summary>
    ''' Removes the class at popCINDEX by shifting later classes down one slot, then renumbers and
    ''' repaints. With 5 classes and popCINDEX 2, slots 3 to 5 move into 2 to 4 and gintClass
    ''' becomes 4.
    ''' </summary>
    Public Sub DELClass()
        'Notice: 削除された学級に相当する授業と選択授業を整理する
        Dim i As Integer

        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1 '手数単複増加
        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
        gintUpdateFlg = 1 '未更新KGY,MOMジャンプリセット
        '配列のつめかえ
        If popupDEF1.popCINDEX < gintClass Then
            ' The picture box of the last slot is hidden because that slot is vacant after the
            ' shift.
            frmClassA.Instance.Picture1(gintClass).Visible = False
            For i = popupDEF1.popCINDEX + 1 To gintClass
                ' Each destination slot is passed to the recorder before it is overwritten, and
                ' the vacated last slot is passed after the loop.
                ItteModosi.sItteC(i - 1)
                Class_Renamed(i - 1) = Class_Renamed(i).Clones
                InClass2020(i - 1) = InClass2020(i).Clones
            Next
            ItteModosi.sItteC(gintClass)
            gintClass = gintClass - 1 '学級数減少
        Else
            '最後の学級の削除の場合
            frmClassA.Instance.Picture1(gintClass).Visible = False
            ItteModosi.sItteC(gintClass)
            gintClass = gintClass - 1 '学級数減少
        End If

        MainForm.Instance.popCCUT.Enabled = True
        MainForm.Instance.popCINS.Text = "新規挿入"
        popupDEF1.cutCFLG = 0

        ' If the current pointer now lies past the last class, the Command3 button handler is
        ' triggered.
        If popupDEF1.gcurPoint > gintClass Then
            frmClassA.Instance.Command3_Click(frmClassA.Instance._Command3_1, New System.EventArgs()) 'END
        End If

        ' ReNumClass runs after gintClass shrinks, so the remaining classes get numbers 1 to
        ' gintClass and references are translated to match.
        ReNumClass()
        sfrmPaintALL()
        updateCJAJS()
    End Sub

    ''' <summary>
    ''' Applies RemoveCRLT(CRLT) to every elective and rebuilds Sentaku from a working list. A
    ''' result of -2 leaves the entry alone, -1 reinitialises it, 0 drops it and decrements
    ''' gintSJyugyo, and a positive result keeps the edited entry. AllSJ_PrepareAI runs on the
    ''' rebuilt array.
    ''' </summary>
    Public Sub SentakuEditAt(ByVal CRLT As tblCRLT)
        Dim counter As Integer
        Dim removeResult As SByte
        Dim entries As New List(Of TblAllJYUGYO)(Sentaku)
        Dim index As Integer

        ' The For bound is evaluated once, so decrementing gintSJyugyo inside the loop does not
        ' shorten it, and counter keeps indexing the unchanged Sentaku array.
        For counter = 1 To gintSJyugyo
            ' The list position is looked up again on each pass because RemoveAt shifts later
            ' entries down.
            index = entries.IndexOf(Sentaku(counter))
            removeResult = Sentaku(counter).RemoveCRLT(CRLT)

            If removeResult = -2 Then Continue For
            If removeResult = -1 Then
                Sentaku(counter).Initialize()
            ElseIf removeResult = 0 Then
                ItteModosi.sItteS(counter)
                entries.RemoveAt(index)
                gintSJyugyo -= 1
            ElseIf removeResult > 0 Then
                ItteModosi.sItteS(counter)
            End If
            ' Writes the edited or reinitialised element back into the list so the rebuilt array
            ' carries the change.
            If removeResult <> 0 Then entries(index) = Sentaku(counter)
        Next
        Sentaku = entries.ToArray
        AI2020.AllSJ_PrepareAI()
    End Sub

    ''' <summary>
    ''' Removes every lesson whose CRLT(0) shares a non-zero class, lesson, room or teacher number
    ''' with CRLT. A lesson with intC 3 is removed when CRLT.intC is 3, but two zero fields never
    ''' match.
    ''' </summary>
    Public Sub JyugyoEditAt(ByVal CRLT As tblCRLT)
        Dim counter As Integer
        Dim entries As New ArrayList(JUGYO)
        Dim matched As Boolean
        Dim index As Integer
        ' The whole lesson table is recorded once, before any removal.
        If gintJyugyo > 0 Then ItteModosi.sItteJ(0)

        For counter = 1 To gintJyugyo
            index = entries.IndexOf(JUGYO(counter))
            If (JUGYO(counter).CRLT(0).intC <> 0 AndAlso JUGYO(counter).CRLT(0).intC = CRLT.intC) _
                OrElse (JUGYO(counter).CRLT(0).intL <> 0 AndAlso JUGYO(counter).CRLT(0).intL = CRLT.intL) _
                OrElse (JUGYO(counter).CRLT(0).intR <> 0 AndAlso JUGYO(counter).CRLT(0).intR = CRLT.intR) _
                OrElse (JUGYO(counter).CRLT(0).intT <> 0 AndAlso JUGYO(counter).CRLT(0).intT = CRLT.intT) Then matched = True Else matched = False

            If matched Then
                entries.RemoveAt(index)
                gintJyugyo -= 1
            End If
        Next
        ' ToArray with the element type yields a typed array for JUGYO, with slot 0 still in
        ' front.
        JUGYO = entries.ToArray(GetType(TblAllJYUGYO))
    End Sub
    ''' <summary>
    ''' Renumbers classes to their array positions. With class numbers 1, 3 and 4, TranTBL(3)=2 and
    ''' TranTBL(4)=3, and lesson, elective and teacher references are rewritten through the table.
    ''' An old number held by no class reads the slot's default value.
    ''' </summary>
    Public Sub ReNumClass(Optional ByVal forbidsetall As Boolean = False)
        'Purpose: 学級番号付け替え
        Dim i As Integer
        Dim j As Integer

        ' gintDAME is forced to 1 for the duration and restored from this copy at the end.
        Dim gintDAME_cp As Integer = gintDAME
        gintDAME = 1
        ' When BackFLG is non-zero, nothing is recorded before the tables change.
        If BackFLG = 0 Then
            ItteModosi.sItteC(0)
            If gintJyugyo > 0 Then ItteModosi.sItteJ(0)
            If gintSJyugyo > 0 Then ItteModosi.sItteS(0)
            If gintTeach > 0 Then ItteModosi.sItteT(0)
        End If
        ReDim TranTBL(gintClass + 1)

        For i = 1 To gintClass
            ' The table grows only for numbers past its end, so the slot of an earlier, larger
            ' number is kept.
            If Class_Renamed(i).intNum > UBound(TranTBL) Then ReDim Preserve TranTBL(Class_Renamed(i).intNum + 1)
            TranTBL(Class_Renamed(i).intNum) = i
            Class_Renamed(i).intNum = i
        Next

        '授業再定義
        If gintJyugyo > 0 Then
            For i = 1 To gintJyugyo
                ' Only CRLT(0) of an ordinary lesson is translated, while electives translate
                ' entries 1 to intCRLTMAX.
                JUGYO(i).CRLT(0).intC = TranTBL(JUGYO(i).CRLT(0).intC)
            Next
        End If

        '選択授業再定義
        If gintSJyugyo > 0 Then
            For i = 1 To gintSJyugyo
                For j = 1 To Sentaku(i).intCRLTMAX
                    Sentaku(i).CRLT(j).intC = TranTBL(Sentaku(i).CRLT(j).intC)
                Next
            Next
        End If

        '教師再定義
        If gintTeach > 0 Then
            For i = 1 To gintTeach
                ' A teacher room past the table's end is recorded for undo and set to 0, so it
                ' maps to 0.
                If Teach(i).intRoom > UBound(TranTBL) Then
                    ItteModosi.sItteT(i)
                    Teach(i).intRoom = 0
                End If
                ' Teacher intRoom is translated through the class table, so it holds a class
                ' number.
                Teach(i).intRoom = TranTBL(Teach(i).intRoom)
            Next
        End If

        Dim frm As Object
        ' Children are late-bound Objects under Option Strict Off, so lblClass and frmClassS_Paint
        ' resolve at run time. Each label still holds an old number, so it is translated before
        ' the table is erased.
        For Each frm In MainForm.Instance.MdiChildren
            If frm.Name = "frmClassS" Then
                frm.lblClass.Text = CStr(TranTBL(CInt(Val(frm.lblClass.Text))))
                frm.frmClassS_Paint(frm)
            End If
        Next
        Erase TranTBL
        gintDAME = gintDAME_cp
        ' forbidsetall skips the closing sJSSETALL call.
        If forbidsetall = False Then
            sJSSETALL(True)
        End If
    End Sub 'ReNumClass
    ''' <summary>
    ''' Applies the ReNumClass scheme to rooms. Lesson and elective intR values and the intRoom of
    ''' classes and Lesson entries are translated, and the room, class, Lesson, lesson and elective
    ''' tables are recorded first.
    ''' </summary>
    Public Sub ReNumRoom(Optional ByVal forbidsetall As Boolean = False)
        'Purpose: 部屋番号付け替え
        Dim i As Integer
        Dim j As Integer

        Dim gintDAME_cp As Integer = gintDAME
        gintDAME = 1
        '逆戻りの場合は実行しない
        If BackFLG = 0 Then
            ItteModosi.sItteR(0)
            If gintClass > 0 Then ItteModosi.sItteC(0)
            If gintLesson > 0 Then ItteModosi.sItteL(0)
            If gintJyugyo > 0 Then ItteModosi.sItteJ(0)
            If gintSJyugyo > 0 Then ItteModosi.sItteS(0)
        End If
        ReDim TranTBL(gintRoom + 1)

        For i = 1 To gintRoom
            If Room(i).intNum > UBound(TranTBL) Then ReDim Preserve TranTBL(Room(i).intNum + 1)
            TranTBL(Room(i).intNum) = i
            Room(i).intNum = i
        Next

        '授業再定義
        If gintJyugyo > 0 Then
            For i = 1 To gintJyugyo
                JUGYO(i).CRLT(0).intR = TranTBL(JUGYO(i).CRLT(0).intR)
            Next
        End If

        '選択授業再定義
        If gintSJyugyo > 0 Then
            For i = 1 To gintSJyugyo
                For j = 1 To Sentaku(i).intCRLTMAX
                    Sentaku(i).CRLT(j).intR = TranTBL(Sentaku(i).CRLT(j).intR)
                Next
            Next
        End If

        '学級再定義
        If gintClass > 0 Then
            For i = 1 To gintClass
                Class_Renamed(i).intRoom = TranTBL(Class_Renamed(i).intRoom)
            Next
        End If

        '講座再定義
        If gintLesson > 0 Then
            For i = 1 To gintLesson
                Lesson(i).intRoom = TranTBL(Lesson(i).intRoom)
            Next
        End If

        Dim frm As Object
        For Each frm In MainForm.Instance.MdiChildren
            If frm.Name = "frmRoomS" Then
                frm.lblRoom.Text = CStr(TranTBL(CInt(Val(frm.lblRoom.Text))))
                ' Calls the form's DoubleClick handler to refresh it after the label changes.
                frm.frmRoomS_DoubleClick(frm, New System.EventArgs())
            End If
        Next
        Erase TranTBL
        gintDAME = gintDAME_cp
        If forbidsetall = False Then
            sJSSETALL(True)
        End If
    End Sub 'ReNumRoom
    ''' <summary>
    ''' Applies the same scheme to teachers, translating intT in lessons and electives; it has no
    ''' switch and always ends with sJSSETALL(True).
    ''' </summary>
    Public Sub ReNumTeach()
        'Purpose: 教師番号付け替え
        Dim i As Integer
        Dim j As Integer

        Dim gintDAME_cp As Integer = gintDAME
        gintDAME = 1
        '逆戻りの場合は実行しない
        If BackFLG = 0 Then
            ItteModosi.sItteT(0)
            If gintJyugyo > 0 Then ItteModosi.sItteJ(0)
            If gintSJyugyo > 0 Then ItteModosi.sItteS(0)
        End If
        ReDim TranTBL(gintTeach + 1)

        For i = 1 To gintTeach
            If Teach(i).intNum > UBound(TranTBL) Then ReDim Preserve TranTBL(Teach(i).intNum + 1)
            TranTBL(Teach(i).intNum) = i
            Teach(i).intNum = i
        Next

        '授業再定義
        If gintJyugyo > 0 Then
            For i = 1 To gintJyugyo
                JUGYO(i).CRLT(0).intT = TranTBL(JUGYO(i).CRLT(0).intT)
            Next
        End If

        If gintSJyugyo > 0 Then
            For i = 1 To gintSJyugyo
                For j = 1 To Sentaku(i).intCRLTMAX
                    Sentaku(i).CRLT(j).intT = TranTBL(Sentaku(i).CRLT(j).intT)
                Next
            Next
        End If

        Dim frm As Object
        For Each frm In MainForm.Instance.MdiChildren
            If frm.Name = "frmTeachS" Then
                frm.LblTeach.Text = CStr(TranTBL(CInt(Val(frm.LblTeach.Text))))
                frm.frmTeachS_DoubleClick(frm, New System.EventArgs())
            End If
        Next
        Erase TranTBL
        gintDAME = gintDAME_cp
        sJSSETALL(True)
    End Sub 'ReNumTeach

    ''' <summary>
    ''' Each flag becomes a factor: Not True is False, CInt gives 0, Abs gives 0; Not False is True,
    ''' CInt gives -1, Abs gives 1. With CReplace True and the rest False, intC is 0 and the other
    ''' factors are 1.
    ''' </summary>
    Public Sub ERASE_BY_CRLT(ByVal CReplace As Boolean, ByVal RReplace As Boolean, ByVal LReplace As Boolean, ByVal TReplace As Boolean)
        'AI
        '授業(選択と通常）と残り情報をクリアする。

        Dim filter As New EraseCrltFilter(Nothing)
        filter.ScaleFactors = New tblCRLT()
        filter.ScaleFactors.intC = Math.Abs(CInt(Not CReplace))
        filter.ScaleFactors.intR = Math.Abs(CInt(Not RReplace))
        filter.ScaleFactors.intL = Math.Abs(CInt(Not LReplace))
        filter.ScaleFactors.intT = Math.Abs(CInt(Not TReplace))

        ' Array.ConvertAll passes every element, slot 0 included, through the filter method and
        ' the globals are replaced by the new arrays.
        Sentaku = Array.ConvertAll(Of TblAllJYUGYO, TblAllJYUGYO)(Sentaku, AddressOf filter.ApplyDeadOrAliveFilter)
        JUGYO = Array.ConvertAll(Of TblAllJYUGYO, TblAllJYUGYO)(JUGYO, AddressOf filter.ScaleLessonRow)
        AIgogo.NOKORI = Array.ConvertAll(Of AIgogo.tblNOKORI, AIgogo.tblNOKORI)(AIgogo.NOKORI, AddressOf filter.ScaleNokoriLine)

        ' After filtering, intDnum and intHnum are zeroed for every slot of every lesson.
        If gintJyugyo > 0 Then
            For j As Integer = 1 To gintJyugyo
                If JUGYO(j).numMAX = 0 Then Continue For

                For tt As Integer = 1 To JUGYO(j).numMAX
                    JUGYO(j).intDnum(tt) = 0 '空き時数=0
                    JUGYO(j).intHnum(tt) = 0
                Next
            Next
        End If

        If gintSJyugyo > 0 Then
            For j As Integer = 1 To gintSJyugyo
                ' Electives with no CRLT entries keep their counters.
                If Sentaku(j).intCRLTMAX > 0 Then
                    For tt As Integer = 1 To Sentaku(j).numMAX
                        Sentaku(j).intDnum(tt) = 0 '空き時数=0
                        Sentaku(j).intHnum(tt) = 0
                    Next
                End If
            Next

        End If


    End Sub

End Module
