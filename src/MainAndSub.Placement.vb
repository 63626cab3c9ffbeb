' Rebuilds lesson placement state held in the module-wide JUGYO (single lessons) and Sentaku
' (selective joint lessons) arrays. sJSoutALL checks each entry for a missing class, room, subject
' or teacher and writes warnings to the log form. It then replays fixed slots through sJSetKakutei
' or sJSetKakutei2 and clears the rest. SETAllJUGYOSub and SETAllSJYUSub also rebuild iOPT from
' the gintKihon.iNM template, and they send unplaced slots to sJSetTujyo or sJSetTujyo2. The
' counters gintKOMA and gintNOKORI are shared: only sJSoutALL and sJSoutAllZ reset them, so the
' SET routines add onto whatever the caller left.
Option Explicit On

Partial Module MainAndSub
    ''' <summary>
    ''' Validates every lesson and group and replays the slots that are already fixed. For JUGYO a
    ''' slot counts as fixed when intHOPT is above 19, and for Sentaku when it is above 39. Every
    ''' other slot loses its day and period. errJUGYO counts incomplete lessons, and errSJUGYO
    ''' counts incomplete rows inside groups.
    ''' </summary>
    Sub sJSoutALL()
        Dim index As Integer
        Dim index2 As Integer
        Dim i As Integer
        Dim i2 As Integer
        Dim i4 As Integer
        Dim i5 As Integer
        Dim stmp As String
        Dim stmp2 As String
        'エラーカウント
        errJUGYO = 0
        errSJUGYO = 0
        gintKOMA = 0 '授業数
        gintNOKORI = 0
        If gintJyugyo > 0 Then '授業があれば
            For index = 1 To gintJyugyo
                ' A plain lesson keeps its single class, room, subject and teacher set in CRLT(0).
                ' Any zero ID marks the lesson as incomplete.
                If JUGYO(index).CRLT(0).intC = 0 Or JUGYO(index).CRLT(0).intR = 0 _
                    Or JUGYO(index).CRLT(0).intL = 0 Or JUGYO(index).CRLT(0).intT = 0 Then 'エラー表示
                    errJUGYO = errJUGYO + 1
                    ' stmp collects the names of the fields that are set. stmp2 becomes non-empty
                    ' once the first missing field name has been written, so each later missing
                    ' name gets a "、" separator. Example: if class and teacher are missing, the
                    ' log reads クラス、先生が未設定…, and stmp holds 教室=…：科目=….
                    stmp = ""
                    stmp2 = ""
                    If JUGYO(index).CRLT(0).intC = 0 Then
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "クラス"
                        stmp2 = "A"
                    Else
                        stmp = "クラス=" & Trim(Class_Renamed(JUGYO(index).CRLT(0).intC).strName)
                    End If
                    If JUGYO(index).CRLT(0).intR = 0 Then
                        If stmp2 = "" Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "教室"
                            stmp2 = "A"
                        Else
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、教室"
                        End If
                    Else
                        If stmp = "" Then
                            stmp = stmp & "教室=" & Trim(Room(JUGYO(index).CRLT(0).intR).strName)
                        Else
                            stmp = stmp & "：教室=" & Trim(Room(JUGYO(index).CRLT(0).intR).strName)
                        End If
                    End If
                    If JUGYO(index).CRLT(0).intL = 0 Then
                        If stmp2 = "" Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "科目"
                            stmp2 = "A"
                        Else
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、科目"
                        End If
                    Else
                        If stmp = "" Then
                            stmp = stmp & "科目=" & Trim(Lesson(JUGYO(index).CRLT(0).intL).strName)
                        Else
                            stmp = stmp & "：科目=" & Trim(Lesson(JUGYO(index).CRLT(0).intL).strName)
                        End If
                    End If
                    If JUGYO(index).CRLT(0).intT = 0 Then
                        If stmp2 = "" Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生"
                            stmp2 = "A"
                        Else
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、先生"
                        End If
                    Else
                        If stmp = "" Then
                            stmp = stmp & "先生=" & Trim(Teach(JUGYO(index).CRLT(0).intT).strName)
                        Else
                            stmp = stmp & "：先生=" & Trim(Teach(JUGYO(index).CRLT(0).intT).strName)
                        End If
                    End If
                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "が未設定(空白)の授業があります（" & index & "行目： " & stmp & "）" & vbNewLine
                    ' An incomplete lesson gets a fresh iOPT copied from the template. Every slot
                    ' is unplaced and given intHOPT 10, which is below the 19 threshold, so later
                    ' passes treat these slots as unplaced.
                    If JUGYO(index).numMAX = 0 Then
                        JUGYO(index).iOPT = gintKihon.iNM.Clone
                    Else
                        JUGYO(index).iOPT = gintKihon.iNM.Clone
                        For index2 = 1 To JUGYO(index).numMAX
                            JUGYO(index).intDnum(index2) = 0
                            JUGYO(index).intHnum(index2) = 0
                            JUGYO(index).intNKJH(index2).intHOPT = 10
                        Next
                    End If
                Else
                    ' The GoTo goes straight to the day-count check, which a numMAX of 0 never
                    ' triggers.
                    If JUGYO(index).numMAX = 0 Then GoTo Inext1
                    i4 = 0
                    ' i4 holds the intJnum of the previous slot, so sJSetKakutei is called only
                    ' for the first slot of each run of consecutive slots sharing an intJnum. Each
                    ' fixed slot still adds one to gintKOMA. Example: intJnum 1,1,2, all fixed,
                    ' gives two calls and adds 3 to gintKOMA.
                    For index2 = 1 To JUGYO(index).numMAX
                        If JUGYO(index).intNKJH(index2).intHOPT > 19 Then
                            If i4 = JUGYO(index).intNKJH(index2).intJnum Then
                            Else
                                Call sJSetKakutei(index, index2, 0, JUGYO(index).intDnum(index2), JUGYO(index).intHnum(index2))
                            End If
                            i4 = JUGYO(index).intNKJH(index2).intJnum
                            gintKOMA = gintKOMA + 1
                        Else
                            ' An unfixed slot is cleared. It is counted in gintKOMA and gintNOKORI
                            ' only when its intKnum equals its intJnum. i4 is still updated, so a
                            ' following fixed slot with the same intJnum is not replayed.
                            JUGYO(index).intDnum(index2) = 0
                            JUGYO(index).intHnum(index2) = 0
                            i4 = JUGYO(index).intNKJH(index2).intJnum
                            If JUGYO(index).intNKJH(index2).intKnum = JUGYO(index).intNKJH(index2).intJnum Then
                                gintKOMA = gintKOMA + 1
                                gintNOKORI = gintNOKORI + 1
                            End If
                        End If
                    Next
Inext1:
                    ' A lesson with more slots than gintDay triggers a warning when gintONAJI is
                    ' positive and intSpecialP is not 1. The warning is skipped when the subject's
                    ' int2PerDay is positive, AvailableDays is set and numMAX is below twice
                    ' gintDay. Example with gintDay 5: numMAX 6 passes silently under those
                    ' conditions, while numMAX 10 is warned.
                    If JUGYO(index).numMAX > gintDay And gintONAJI > 0 And JUGYO(index).intSpecialP <> 1 Then
                        If JUGYO(index).CRLT(0).intL > 0 AndAlso Lesson(JUGYO(index).CRLT(0).intL).int2PerDay > 0 AndAlso
                            JUGYO(index).AvailableDays IsNot Nothing AndAlso JUGYO(index).numMAX < gintDay * 2 Then
                        Else
                            ' This branch is reached only when all four IDs are nonzero, so every
                            ' name lookup uses a real entry.
                            stmp = "クラス=" & Trim(Class_Renamed(JUGYO(index).CRLT(0).intC).strName)
                            stmp = stmp & "：教室=" & Trim(Room(JUGYO(index).CRLT(0).intR).strName)
                            stmp = stmp & "：科目=" & Trim(Lesson(JUGYO(index).CRLT(0).intL).strName)
                            stmp = stmp & "：先生=" & Trim(Teach(JUGYO(index).CRLT(0).intT).strName)
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業時数が多いため、配置できない授業があります。配置するためにはオプションを変更してください（" & index & "行目： " & stmp & "）" & vbNewLine
                        End If
                    End If
                End If
            Next index
        End If
        If gintSJyugyo > 0 Then '選択合同授業があれば
            For i2 = 1 To gintSJyugyo
                ' i becomes 1 at the first incomplete row. Every incomplete row adds to errSJUGYO,
                ' but only the first one writes a log line. The group is then skipped for
                ' placement, and its slots and iOPT are left as they are.
                i = 0
                If Sentaku(i2).intCRLTMAX > 0 Then
                    For index = 1 To Sentaku(i2).intCRLTMAX
                        If Sentaku(i2).CRLT(index).intC = 0 Or Sentaku(i2).CRLT(index).intR = 0 Or
                            Sentaku(i2).CRLT(index).intL = 0 Or Sentaku(i2).CRLT(index).intT = 0 Then 'エラー表示
                            errSJUGYO = errSJUGYO + 1
                            If i = 0 Then
                                stmp = ""
                                stmp2 = ""
                                If Sentaku(i2).CRLT(index).intC = 0 Then
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "クラス"
                                    stmp2 = "B"
                                Else
                                    stmp = "クラス=" & Trim(Class_Renamed(Sentaku(i2).CRLT(index).intC).strName)
                                End If
                                If Sentaku(i2).CRLT(index).intR = 0 Then
                                    If stmp2 = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "教室"
                                        stmp2 = "B"
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、教室"
                                    End If
                                Else
                                    If stmp = "" Then
                                        stmp = stmp & "教室=" & Trim(Room(Sentaku(i2).CRLT(index).intR).strName)
                                    Else
                                        stmp = stmp & "：教室=" & Trim(Room(Sentaku(i2).CRLT(index).intR).strName)
                                    End If
                                End If
                                If Sentaku(i2).CRLT(index).intL = 0 Then
                                    If stmp2 = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "科目"
                                        stmp2 = "B"
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、科目"
                                    End If
                                Else
                                    If stmp = "" Then
                                        stmp = stmp & "科目=" & Trim(Lesson(Sentaku(i2).CRLT(index).intL).strName)
                                    Else
                                        stmp = stmp & "：科目=" & Trim(Lesson(Sentaku(i2).CRLT(index).intL).strName)
                                    End If
                                End If
                                If Sentaku(i2).CRLT(index).intT = 0 Then
                                    If stmp2 = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生"
                                        stmp2 = "B"
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、先生"
                                    End If
                                Else
                                    If stmp = "" Then
                                        stmp = stmp & "先生=" & Trim(Teach(Sentaku(i2).CRLT(index).intT).strName)
                                    Else
                                        stmp = stmp & "：先生=" & Trim(Teach(Sentaku(i2).CRLT(index).intT).strName)
                                    End If
                                End If
                                ' Groups are identified in the log by their strName, whereas plain
                                ' lessons are identified by their row number.
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "が未設定(空白)の選択合同展開ＴＴ授業があります（" & Trim(Sentaku(i2).strName) & "： " & stmp & "）" & vbNewLine
                            End If
                            i = 1
                        End If
                    Next index
                    If i <> 0 Then GoTo Inext4
                    If Sentaku(i2).numMAX = 0 Then GoTo Inext4
                    i5 = 0
                    ' This mirrors the plain-lesson replay, with threshold 39 and i5 tracking the
                    ' previous intJnum so that sJSetKakutei2 runs once per run of equal intJnum.
                    For index = 1 To Sentaku(i2).numMAX
                        If Sentaku(i2).intNKJH(index).intHOPT > 39 Then
                            If i5 = Sentaku(i2).intNKJH(index).intJnum Then
                            Else
                                Call sJSetKakutei2(i2, index, 0, Sentaku(i2).intDnum(index), Sentaku(i2).intHnum(index))
                            End If
                            i5 = Sentaku(i2).intNKJH(index).intJnum
                            gintKOMA = gintKOMA + 1
                        Else
                            Sentaku(i2).intDnum(index) = 0
                            Sentaku(i2).intHnum(index) = 0
                            i5 = Sentaku(i2).intNKJH(index).intJnum
                            If Sentaku(i2).intNKJH(index).intKnum = Sentaku(i2).intNKJH(index).intJnum Then
                                gintKOMA = gintKOMA + 1
                                gintNOKORI = gintNOKORI + 1
                            End If
                        End If
                    Next
Inext4:
                End If
            Next i2
        End If
    End Sub
    ''' <summary>
    ''' Wipes every placement. Day, period and intHOPT go to zero, and numMAX goes to zero for every
    ''' lesson and group, so later slot loops do nothing until slots are rebuilt. Group slots are
    ''' cleared only when intCRLTMAX is positive, but numMAX is zeroed regardless.
    ''' </summary>
    Sub sJSoutAllZ()
        Dim index As Integer
        Dim index2 As Integer
        Dim i2 As Integer
        'エラーカウント
        errJUGYO = 0
        errSJUGYO = 0
        gintKOMA = 0 '授業数
        gintNOKORI = 0
        If gintJyugyo > 0 Then '授業があれば
            For index = 1 To gintJyugyo
                If JUGYO(index).numMAX = 0 Then GoTo Inext1
                For index2 = 1 To JUGYO(index).numMAX
                    JUGYO(index).intDnum(index2) = 0
                    JUGYO(index).intHnum(index2) = 0
                    JUGYO(index).intNKJH(index2).intHOPT = 0
                Next
Inext1:
                JUGYO(index).numMAX = 0
            Next index
        End If
        If gintSJyugyo > 0 Then '選択合同授業があれば
            For i2 = 1 To gintSJyugyo
                If Sentaku(i2).intCRLTMAX > 0 Then
                    For index = 1 To Sentaku(i2).numMAX
                        Sentaku(i2).intDnum(index) = 0
                        Sentaku(i2).intHnum(index) = 0
                        Sentaku(i2).intNKJH(index).intHOPT = 0
                    Next
                End If
                Sentaku(i2).numMAX = 0
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sorts the NOKORI table by the key pair chosen in index; 0 leaves it unchanged. Before
    ''' sorting, the array is resized to indices 0 to NOKORI(0).intNum, so that field must hold the
    ''' entry count. Each comparator subtracts IDs, which gives a negative, zero or positive order.
    ''' Example for case 1: C=2,L=5 against C=2,L=3 returns 2, so L=3 comes first, and any C=1 entry
    ''' precedes both.
    ''' </summary>
    Sub SsortNokori(index As Integer)
        'ＴＴ科目表用のソート
        Select Case index
            Case 0
            Case 1
                Array.Resize(NOKORI, NOKORI(0).intNum + 1)
                Array.Sort(NOKORI, Function(left As tblNOKORI, right As tblNOKORI) If(left.intC = right.intC, left.intL - right.intL, left.intC - right.intC))
            Case 2
                Array.Resize(NOKORI, NOKORI(0).intNum + 1)
                Array.Sort(NOKORI, Function(left As tblNOKORI, right As tblNOKORI) If(left.intR = right.intR, left.intT - right.intT, left.intR - right.intR))
            Case 3
                Array.Resize(NOKORI, NOKORI(0).intNum + 1)
                Array.Sort(NOKORI, Function(left As tblNOKORI, right As tblNOKORI) If(left.intL = right.intL, left.intC - right.intC, left.intL - right.intL))
            Case 4
                Array.Resize(NOKORI, NOKORI(0).intNum + 1)
                Array.Sort(NOKORI, Function(left As tblNOKORI, right As tblNOKORI) If(left.intT = right.intT, left.intC - right.intC, left.intT - right.intT))
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds each complete lesson's iOPT grid from its slots. It replays fixed slots through
    ''' sJSetKakutei and unplaced ones through sJSetTujyo, and adds onto gintKOMA and gintNOKORI
    ''' without resetting them.
    ''' </summary>
    Public Sub SETAllJUGYOSub()
        Dim index As Integer
        Dim index2 As Integer
        Dim index3 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim i5 As Integer
        Dim i6 As Integer
        If gintJyugyo > 0 Then '授業があれば
            For index = 1 To gintJyugyo
                ' iOPT is reset before the completeness check, so even a skipped lesson ends up
                ' with the template grid.
                JUGYO(index).iOPT = gintKihon.iNM.Clone
                ' Class and subject are always required. A missing room is tolerated when gSPFlg2
                ' is 5 or more, and a missing teacher when gSPFlg is 5 or more.
                If JUGYO(index).CRLT(0).intC = 0 Or
                        (JUGYO(index).CRLT(0).intR = 0 And gSPFlg2 < 5) Or
                        JUGYO(index).CRLT(0).intL = 0 Or
                        (JUGYO(index).CRLT(0).intT = 0 And gSPFlg < 5) Then
                Else
                    If JUGYO(index).numMAX <= 0 Then
                    Else
                        i4 = 0
                        For index2 = 1 To JUGYO(index).numMAX
                            ' The slot's intHOPT is written into iOPT at its day and period before
                            ' the Do loop can lower it. Negative positions are zeroed, so later
                            ' tests only ever see zero or positive values.
                            If JUGYO(index).intDnum(index2) > 0 And JUGYO(index).intHnum(index2) > 0 Then
                                'OPTに反映
                                JUGYO(index).iOPT(JUGYO(index).intDnum(index2), JUGYO(index).intHnum(index2)) = JUGYO(index).intNKJH(index2).intHOPT
                            ElseIf JUGYO(index).intDnum(index2) < 0 Or JUGYO(index).intHnum(index2) < 0 Then
                                JUGYO(index).intDnum(index2) = 0
                                JUGYO(index).intHnum(index2) = 0
                            End If
                            'コマ数
                            i6 = 0
                            ' i6 counts all slots in the list that share this slot's intJnum, and
                            ' it is passed as the count argument. Example: for intJnum 3,3,4, i6
                            ' is 2 for the first two slots and 1 for the third.
                            For index3 = 1 To JUGYO(index).numMAX
                                If JUGYO(index).intNKJH(index2).intJnum = JUGYO(index).intNKJH(index3).intJnum Then
                                    i6 = i6 + 1
                                End If
                            Next
                            ' A slot above 19 that has both a day and a period leaves the loop
                            ' with its position in i3 and i5. One above 19 without a position is
                            ' lowered by 10 on each pass until it reaches 19 or below, for example
                            ' 35 to 25 to 15, and it is then handled as unplaced.
                            Do
                                If JUGYO(index).intNKJH(index2).intHOPT > 19 Then
                                    i3 = JUGYO(index).intDnum(index2)
                                    i5 = JUGYO(index).intHnum(index2)
                                    If i3 <> 0 AndAlso i5 <> 0 Then Exit Do
                                    JUGYO(index).intNKJH(index2).intHOPT -= 10
                                Else
                                    ' Unplaced slots call sJSetTujyo only for the first slot of a
                                    ' run of equal intJnum. The intKnum value is passed along as
                                    ' well.
                                    If i4 = JUGYO(index).intNKJH(index2).intJnum Then GoTo INext5
                                    Call sJSetTujyo(index, index2, i6, JUGYO(index).intDnum(index2), JUGYO(index).intHnum(index2), JUGYO(index).intNKJH(index2).intKnum)
                                    GoTo INext5
                                End If
                            Loop
                            '残し
                            If i4 = JUGYO(index).intNKJH(index2).intJnum Then
                            Else
                                ' This is the fixed path; i3 and i5 were set just before the Do
                                ' loop exited.
                                Call sJSetKakutei(index, index2, i6, i3, i5)
                            End If
                            i4 = JUGYO(index).intNKJH(index2).intJnum
                            '授業数
                            If JUGYO(index).intNKJH(index2).intKnum = JUGYO(index).intNKJH(index2).intJnum Then
                                gintKOMA = gintKOMA + 1
                            End If
                            ' Continue For skips the counting under INext5, which applies only to
                            ' the unplaced path.
                            Continue For
INext5:
                            i4 = JUGYO(index).intNKJH(index2).intJnum
                            '授業数
                            If JUGYO(index).intNKJH(index2).intKnum = JUGYO(index).intNKJH(index2).intJnum Then
                                gintKOMA = gintKOMA + 1
                                ' The position is read after sJSetTujyo has returned. gintNOKORI
                                ' therefore counts only slots that still lack both a day and a
                                ' period at that point.
                                If JUGYO(index).intDnum(index2) = 0 And JUGYO(index).intHnum(index2) = 0 Then
                                    gintNOKORI = gintNOKORI + 1
                                End If
                            End If
                        Next
                    End If
                End If
            Next index
        End If
    End Sub
    ''' <summary>
    ''' Performs the same rebuild for Sentaku groups, with threshold 39 and sJSetKakutei2 or
    ''' sJSetTujyo2, and without passing intKnum. A single incomplete row skips the whole group
    ''' after its iOPT has been reset.
    ''' </summary>
    Public Sub SETAllSJYUSub()
        Dim i, i2, i3, i4, i5, i6, i7, i8, index As Integer
        If gintSJyugyo > 0 Then '選択合同授業があれば
            For i = 1 To gintSJyugyo
                Sentaku(i).iOPT = gintKihon.iNM.Clone
                i2 = 0
                If Sentaku(i).intCRLTMAX > 0 Then
                    For i3 = 1 To Sentaku(i).intCRLTMAX
                        ' Here a missing room or teacher is tolerated whenever gSPFlg2 or gSPFlg
                        ' is nonzero, not from 5 upward. The first failing row ends the scan.
                        If Sentaku(i).CRLT(i3).intC = 0 Or (Sentaku(i).CRLT(i3).intR = 0 And gSPFlg2 = 0) Or Sentaku(i).CRLT(i3).intL = 0 Or (Sentaku(i).CRLT(i3).intT = 0 And gSPFlg = 0) Then
                            i2 = 1
                            Exit For
                        End If
                    Next i3
                    If i2 <> 0 Then
                    Else
                        If Sentaku(i).numMAX = 0 Then
                        Else
                            i6 = 0
                            For index = 1 To Sentaku(i).numMAX
                                If Sentaku(i).intDnum(index) > 0 And Sentaku(i).intHnum(index) > 0 Then
                                    'OPTに反映
                                    Sentaku(i).iOPT(Sentaku(i).intDnum(index), Sentaku(i).intHnum(index)) = Sentaku(i).intNKJH(index).intHOPT
                                ElseIf Sentaku(i).intDnum(index) < 0 Or Sentaku(i).intHnum(index) < 0 Then
                                    Sentaku(i).intDnum(index) = 0
                                    Sentaku(i).intHnum(index) = 0
                                End If
                                'コマ数
                                i8 = 0
                                For i4 = 1 To Sentaku(i).numMAX
                                    If Sentaku(i).intNKJH(index).intJnum = Sentaku(i).intNKJH(i4).intJnum Then
                                        i8 = i8 + 1
                                    End If
                                Next
                                Do
                                    If Sentaku(i).intNKJH(index).intHOPT > 39 Then
                                        i5 = Sentaku(i).intDnum(index)
                                        i7 = Sentaku(i).intHnum(index)
                                        ' Both values must be positive; negatives were already
                                        ' zeroed above, so this matches a nonzero test.
                                        If i5 > 0 AndAlso i7 > 0 Then Exit Do
                                        Sentaku(i).intNKJH(index).intHOPT -= 10
                                    Else
                                        If i6 = Sentaku(i).intNKJH(index).intJnum Then GoTo Inext4
                                        Call sJSetTujyo2(i, index, i8, Sentaku(i).intDnum(index), Sentaku(i).intHnum(index))
                                        GoTo Inext4
                                    End If
                                Loop
                                '残し
                                If i6 = Sentaku(i).intNKJH(index).intJnum Then
                                Else
                                    Call sJSetKakutei2(i, index, i8, i5, i7)
                                End If
                                i6 = Sentaku(i).intNKJH(index).intJnum
                                '授業数
                                If Sentaku(i).intNKJH(index).intKnum = Sentaku(i).intNKJH(index).intJnum Then
                                    gintKOMA = gintKOMA + 1
                                End If
                                Continue For
Inext4:
                                ' i6 records this slot's intJnum, so the next slot with the same
                                ' intJnum does not call sJSetTujyo2 again.
                                i6 = Sentaku(i).intNKJH(index).intJnum
                                '授業数
                                If Sentaku(i).intNKJH(index).intKnum = Sentaku(i).intNKJH(index).intJnum Then
                                    gintKOMA = gintKOMA + 1
                                    If Sentaku(i).intDnum(index) = 0 And Sentaku(i).intHnum(index) = 0 Then
                                        gintNOKORI = gintNOKORI + 1
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Hands each visible MDI child of MainForm that has not been disposed to FrmTHREAD, then
    ''' forces one full garbage collection after all children have been handled.
    ''' </summary>
    Sub sfrmPaintALL()
        Dim mCHILD As Form
        For Each mCHILD In MainForm.Instance.MdiChildren
            With mCHILD
                If .IsDisposed = False Then
                    If .Visible = True Then
                        Call FrmTHREAD(mCHILD)
                    End If
                End If
            End With
        Next
        GC.Collect()
    End Sub
End Module
