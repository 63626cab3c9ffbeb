' Renumbers the JUGYO, Sentaku and Lesson entries to consecutive positions 1..n and rewrites every
' stored reference to their old numbers. The references live in the day/hour cells of classes,
' rooms, lessons and teachers, and in the lesson cross-references. Each renumbering builds the
' shared module array TranTBL as an old-number-to-new-position map, applies it and sets it back to
' Nothing, so TranTBL holds data only during one call. Each one holds gintDAME at NO1 while it
' works, restores the saved value and finishes with sJSSETALL(True). The module also holds a
' space-stripping helper, a cell lookup that feeds an eight-slot move-to-front history, and a
' class colour assigner.
Partial Module MainAndSub

    ''' <summary>
    ''' Renumbers JUGYO(1..gintJyugyo) so each intNum equals its position. It then remaps the
    ''' non-merged entries in every cell, drops those that map to 0 and packs the rest to the front
    ''' of the cell.
    ''' </summary>
    Public Sub ReNumJyugyo()

        ' Per-cell scratch: iCTN(0) counts the kept entries (at most 10) and iCTN(1..) holds their
        ' original positions in IntNKJH_AR.
        Dim iCTN(20) As Integer

        Dim i, k As Integer
        Dim Pr, Pr2 As Integer
        Dim j As Integer

        ' Keeps the caller's gintDAME so it can be restored once the cells are rewritten.
        Dim gintDAME_cp As Integer

        gintDAME_cp = gintDAME
        gintDAME = NO1
        ' The sItteJ(0) step runs only when BackFLG is 0; otherwise the renumbering starts
        ' directly.
        If BackFLG = 0 Then
            sItteJ(0)
        End If

        '--------------------
        'コマ順入れ替え対応表做成
        '--------------------
        ReDim TranTBL(gintJyugyo + NO1)

        ' Highest old number the table covers. Example: gintJyugyo = 3 with intNum 2, 7, 1 raises
        ' TranCrr to 7 and gives TranTBL(2)=1, TranTBL(7)=2, TranTBL(1)=3, with every other slot
        ' 0.
        Dim TranCrr As Integer
        TranCrr = gintJyugyo + 1

        For j = 1 To gintJyugyo

            ' The table is widened before the write below, so an old number above the initial size
            ' does not index past the end.
            If JUGYO(j).intNum > TranCrr Then
                TranCrr = JUGYO(j).intNum
                ReDim Preserve TranTBL(TranCrr + NO1)
            End If
            ' The old number must be recorded before intNum is overwritten with the new position
            ' on the next line.
            TranTBL(JUGYO(j).intNum) = j
            JUGYO(j).intNum = j
        Next

        '--------------------
        'コマ順入れ替え対応表使用
        '--------------------
        '授業
        For Pr = 1 To gintDay
            For k = 1 To gintHour
                For j = 1 To gintClass
                    ' Cleared for every cell, because the kept count in iCTN(0) must restart at
                    ' zero.
                    Array.Clear(iCTN, 0, iCTN.Length)
                    If InClass2020(j).DDHH(Pr)(k).IntNumZero > 0 Then
                        Pr2 = InClass2020(j).DDHH(Pr)(k).IntNumZero
                        For i = 1 To Pr2
                            ' Only entries with intHOPT below 29 are remapped here; those above 29
                            ' are handled by ReNumSJyugyo, and an entry of exactly 29 is remapped
                            ' by neither.
                            If InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT < 29 Then  '合併以外
                                ' A number past the table's end has nothing to map to and is set
                                ' to 0. The filter below drops it, and it drops numbers the table
                                ' maps to 0 in the same way.
                                If InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > TranCrr Then
                                    InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = 0
                                Else
                                    InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = TranTBL(InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum)
                                End If
                            End If
                            If InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > 0 Then
                                ' In Visual Basic CType(True, Integer) is -1, so subtracting it
                                ' adds one while the count is under 10. At 10 the count stays put,
                                ' and any later kept entry overwrites iCTN(10).
                                iCTN(0) -= CType(iCTN(0) < 10, Integer)
                                iCTN(iCTN(0)) = i
                            End If
                        Next
                        ' Packs the kept entries into slots 1..count in their original order.
                        ' Since iCTN(i) >= i, step i never reads a slot an earlier step already
                        ' wrote. Example: four entries with the second mapped to 0 give iCTN(1..3)
                        ' = 1, 3, 4, so slot 2 takes entry 3 and slot 3 takes entry 4. Slot 4
                        ' keeps its old contents, and IntNumZero is not changed here.
                        If iCTN(0) > 0 Then
                            Pr2 = iCTN(0)
                            For i = 1 To Pr2
                                InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intNum
                                InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intKnum = InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intKnum
                                InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intJnum = InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intJnum
                                InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT = InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intHOPT
                            Next
                        End If
                    End If
                Next
                ' Rooms, lessons and teachers below follow the same remap, filter and pack steps
                ' as the class cells.
                For j = 1 To gintRoom
                    Array.Clear(iCTN, 0, iCTN.Length)
                    If InRoom2020(j).DDHH(Pr)(k).IntNumZero > 0 Then
                        Pr2 = InRoom2020(j).DDHH(Pr)(k).IntNumZero
                        For i = 1 To Pr2
                            If InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT < 29 Then  '合併以外
                                If InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > TranCrr Then
                                    InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = 0
                                Else
                                    InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = TranTBL(InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum)
                                End If
                            End If
                            If InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > 0 Then
                                iCTN(0) -= CType(iCTN(0) < 10, Integer)
                                iCTN(iCTN(0)) = i
                            End If
                        Next
                        If iCTN(0) > 0 Then
                            Pr2 = iCTN(0)
                            For i = 1 To Pr2
                                InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intNum
                                InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intKnum = InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intKnum
                                InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intJnum = InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intJnum
                                InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT = InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intHOPT
                            Next
                        End If
                    End If
                Next
                For j = 1 To gintLesson
                    Array.Clear(iCTN, 0, iCTN.Length)
                    If InLesson2020(j).DDHH(Pr)(k).IntNumZero > 0 Then
                        Pr2 = InLesson2020(j).DDHH(Pr)(k).IntNumZero
                        For i = 1 To Pr2

                            If InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT < 29 Then  '合併以外
                                If InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > TranCrr Then
                                    InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = 0
                                Else
                                    InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = TranTBL(InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum)
                                End If
                            End If
                            If InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > 0 Then
                                iCTN(0) -= CType(iCTN(0) < 10, Integer)
                                iCTN(iCTN(0)) = i
                            End If
                        Next
                        If iCTN(0) > 0 Then
                            Pr2 = iCTN(0)
                            For i = 1 To Pr2
                                InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intNum
                                InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intKnum = InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intKnum
                                InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intJnum = InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intJnum
                                InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT = InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intHOPT
                            Next
                        End If
                    End If
                Next
                '教師 *******************************************************
                For j = 1 To gintTeach
                    ' Teacher cells use the same per-cell rules as the class cells above.
                    Array.Clear(iCTN, 0, iCTN.Length)
                    If InTeach2020(j).DDHH(Pr)(k).IntNumZero > 0 Then
                        Pr2 = InTeach2020(j).DDHH(Pr)(k).IntNumZero
                        For i = 1 To Pr2
                            If InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT < 29 Then  '合併以外
                                If InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > TranCrr Then
                                    InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = 0
                                Else
                                    InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = TranTBL(InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum)
                                End If
                            End If
                            If InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > 0 Then
                                iCTN(0) -= CType(iCTN(0) < 10, Integer)
                                iCTN(iCTN(0)) = i
                            End If
                        Next
                        If iCTN(0) > 0 Then
                            Pr2 = iCTN(0)
                            For i = 1 To Pr2
                                InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intNum
                                InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intKnum = InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intKnum
                                InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intJnum = InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intJnum
                                InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT = InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intHOPT
                            Next
                        End If
                    End If
                Next
            Next
        Next
        ' The table is released before sJSSETALL(True) runs, and gintDAME is restored first, so
        ' that call sees the caller's value.
        TranTBL = Nothing
        gintDAME = gintDAME_cp
        sJSSETALL(True)
    End Sub

    ''' <summary>
    ''' Renumbers Sentaku(1..BintSjyugyo) the same way and remaps only the merged cell entries
    ''' (intHOPT above 29). Non-merged entries keep their numbers, but any entry whose number is 0
    ''' is still dropped by the packing step.
    ''' </summary>
    Public Sub ReNumSJyugyo(ByRef BintSjyugyo As Integer)

        Dim iCTN(20) As Integer

        Dim i, k As Integer
        Dim Pr, Pr2, JJH As Integer
        Dim j As Integer

        Dim gintDAME_cp As Integer

        gintDAME_cp = gintDAME
        gintDAME = NO1
        ' The sItteS(0) step runs only when BackFLG is 0.
        If BackFLG = 0 Then
            sItteS(0)
        End If

        '--------------------
        'コマ順入れ替え対応表做成
        '--------------------
        ReDim TranTBL(BintSjyugyo + NO1)

        For j = 1 To BintSjyugyo

            ' The table starts with BintSjyugyo + NO1 as its upper bound and grows to fit any
            ' larger old number. Old numbers that no entry holds stay 0 and are therefore dropped
            ' from the cells.
            If Sentaku(j).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Sentaku(j).intNum + NO1)
            End If
            TranTBL(Sentaku(j).intNum) = j
            Sentaku(j).intNum = j
        Next

        '--------------------
        'コマ順入れ替え対応表使用
        '--------------------
        '授業
        For Pr = 1 To gintDay
            For k = 1 To gintHour
                For j = 1 To gintClass
                    Array.Clear(iCTN, 0, iCTN.Length)
                    If InClass2020(j).DDHH(Pr)(k).IntNumZero > 0 Then
                        Pr2 = InClass2020(j).DDHH(Pr)(k).IntNumZero
                        For i = 1 To Pr2

                            ' There is no upper-bound check here, unlike ReNumJyugyo, so a merged
                            ' entry's old number must lie within TranTBL.
                            If InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT > 29 Then  '合併
                                InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = TranTBL(InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum)
                            End If
                            If InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > 0 Then
                                ' Same capped counter as in ReNumJyugyo: iCTN(0) rises by one per
                                ' kept entry until it reaches 10.
                                iCTN(0) -= CType(iCTN(0) < 10, Integer)
                                iCTN(iCTN(0)) = i
                            End If
                        Next
                        ' Packs the kept entries to the front of the cell in their original order,
                        ' as in ReNumJyugyo.
                        If iCTN(0) > 0 Then
                            Pr2 = iCTN(0)
                            For i = 1 To Pr2

                                InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intNum
                                InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intKnum = InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intKnum
                                InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intJnum = InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intJnum
                                InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT = InClass2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intHOPT
                            Next
                        End If

                    End If
                Next
                For j = 1 To gintRoom
                    Array.Clear(iCTN, 0, iCTN.Length)
                    If InRoom2020(j).DDHH(Pr)(k).IntNumZero > 0 Then
                        Pr2 = InRoom2020(j).DDHH(Pr)(k).IntNumZero
                        For i = 1 To Pr2
                            If InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT > 29 Then  '合併
                                InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = TranTBL(InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum)
                            End If
                            If InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > 0 Then
                                iCTN(0) -= CType(iCTN(0) < 10, Integer)
                                iCTN(iCTN(0)) = i
                            End If
                        Next

                        If iCTN(0) > 0 Then
                            Pr2 = iCTN(0)
                            For i = 1 To Pr2

                                InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intNum
                                InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intKnum = InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intKnum
                                InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intJnum = InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intJnum
                                InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT = InRoom2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intHOPT
                            Next
                        End If
                    End If
                Next
                For j = 1 To gintLesson
                    Array.Clear(iCTN, 0, iCTN.Length)
                    If InLesson2020(j).DDHH(Pr)(k).IntNumZero > 0 Then
                        Pr2 = InLesson2020(j).DDHH(Pr)(k).IntNumZero
                        For i = 1 To Pr2

                            If InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT > 29 Then  '合併
                                InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = TranTBL(InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum)
                            End If
                            If InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > 0 Then
                                iCTN(0) -= CType(iCTN(0) < 10, Integer)
                                iCTN(iCTN(0)) = i
                            End If
                        Next

                        If iCTN(0) > 0 Then
                            Pr2 = iCTN(0)
                            For i = 1 To Pr2

                                InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intNum
                                InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intKnum = InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intKnum
                                InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intJnum = InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intJnum
                                InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT = InLesson2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intHOPT
                            Next
                        End If

                    End If
                Next
                '教師 *******************************************************
                For j = 1 To gintTeach
                    Array.Clear(iCTN, 0, iCTN.Length)
                    If InTeach2020(j).DDHH(Pr)(k).IntNumZero > 0 Then
                        ' JJH plays the role Pr2 has in the other loops: first the cell's entry
                        ' count, then the kept count.
                        JJH = InTeach2020(j).DDHH(Pr)(k).IntNumZero
                        For i = 1 To JJH
                            If InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT > 29 Then  '合併
                                InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = TranTBL(InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum)
                            End If
                            If InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum > 0 Then
                                iCTN(0) -= CType(iCTN(0) < 10, Integer)
                                iCTN(iCTN(0)) = i
                            End If
                        Next
                        If iCTN(0) > 0 Then
                            JJH = iCTN(0)
                            For i = 1 To JJH

                                InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intNum = InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intNum
                                InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intKnum = InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intKnum
                                InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intJnum = InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intJnum
                                InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(i).intHOPT = InTeach2020(j).DDHH(Pr)(k).IntNKJH_AR(iCTN(i)).intHOPT
                            Next
                        End If

                    End If
                Next
            Next
        Next
        ' The table is freed and gintDAME restored before sJSSETALL(True) runs.
        TranTBL = Nothing
        gintDAME = gintDAME_cp
        sJSSETALL(True)

    End Sub

    ''' <summary>
    ''' Renumbers Lesson(1..gintLesson) to consecutive positions and carries the new numbers into
    ''' the JUGYO and Sentaku cross-references, the gintOPTKam table and any open frmLessonS child
    ''' forms.
    ''' </summary>
    Public Sub ReNumLesson()

        Dim j, m As Integer
        Dim gintDAME_cp As Integer
        gintDAME_cp = gintDAME
        gintDAME = NO1
        ' When BackFLG is 0, sItteL runs first, then sItteJ and sItteS only if entries of that
        ' kind exist, then sItteO.
        If BackFLG = 0 Then
            sItteL(0)
            If gintJyugyo > 0 Then
                sItteJ(0)
            End If
            If gintSJyugyo > 0 Then
                sItteS(0)
            End If
            sItteO()
        End If

        '--------------------
        'コマ順入れ替え対応表做成
        '--------------------
        ReDim TranTBL(gintLesson + NO1)

        For j = 1 To gintLesson
            ' The table grows to fit any old lesson number above its initial bound; old numbers no
            ' lesson holds map to 0.
            If Lesson(j).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Lesson(j).intNum + NO1)
            End If
            TranTBL(Lesson(j).intNum) = j
            Lesson(j).intNum = j
        Next
        If gintJyugyo > 0 Then
            For j = 1 To gintJyugyo
                ' Only slot 0 of each JUGYO CRLT array carries a lesson reference; Sentaku below
                ' uses slots 1..intCRLTMAX.
                JUGYO(j).CRLT(0).intL = TranTBL(JUGYO(j).CRLT(0).intL)
            Next
        End If

        If gintSJyugyo > 0 Then
            For j = 1 To gintSJyugyo
                For m = 1 To Sentaku(j).intCRLTMAX
                    Sentaku(j).CRLT(m).intL = TranTBL(Sentaku(j).CRLT(m).intL)
                Next
            Next
        End If
        If gintOPTKamMAX > 0 Then
            For j = 1 To gintOPTKamMAX
                ' Row 1 may hold a negative number; its sign is kept while the magnitude is
                ' mapped. Example: -5 with TranTBL(5) = 2 becomes -2, while 0 maps through
                ' TranTBL(0).
                If gintOPTKam(1, j) >= 0 Then
                    gintOPTKam(1, j) = TranTBL(gintOPTKam(1, j))
                Else
                    gintOPTKam(1, j) = -TranTBL(Math.Abs(gintOPTKam(1, j)))
                End If
                ' Rows 2 and 3 are mapped directly, so they must hold non-negative numbers within
                ' the table.
                gintOPTKam(2, j) = TranTBL(gintOPTKam(2, j))
                gintOPTKam(3, j) = TranTBL(gintOPTKam(3, j))

            Next
        End If

        ' Declared without a type, so CHILDFRM is Object and the members used below are resolved
        ' at run time. Any child named "frmLessonS" must therefore expose lblLesson and a callable
        ' frmLessonS_DoubleClick.
        Dim CHILDFRM
        For Each CHILDFRM In MainForm.Instance.MdiChildren
            Select Case CHILDFRM.Name
                Case "frmLessonS"
                    ' The number shown on the form is mapped to its new value, e.g. "5" becomes
                    ' "2" when TranTBL(5) = 2. The handler is then called directly with the form
                    ' as sender. This must happen before TranTBL is set to Nothing below.
                    CHILDFRM.lblLesson.Text = CStr(TranTBL(CType(Val(CHILDFRM.lblLesson.Text), Integer)))
                    CHILDFRM.frmLessonS_DoubleClick(CHILDFRM, New System.EventArgs())
                Case Else
            End Select
        Next
        TranTBL = Nothing

        gintDAME = gintDAME_cp

        sJSSETALL(True)


    End Sub

    Public Function fsMTrim(ByVal strS As String) As String
        Dim i As Integer
        Dim stT As String
        fsMTrim = ""
        Dim IntLen As Integer

        IntLen = Len(strS)
        If IntLen = 0 Then Exit Function



        For i = 1 To IntLen
            stT = Mid(strS, i, 1)
            ' Mid with a length of 1 inside the string always yields one character, so the
            ' empty-string test never excludes anything here.
            If stT <> "　" And stT <> " " And stT <> "" Then
                fsMTrim = fsMTrim & stT
            End If
        Next


    End Function

    ''' <summary>
    ''' Walks the entries of one cell and writes the class, room, lesson, teacher, JUGYO and Sentaku
    ''' numbers of each into the ByRef outputs. iCRLTFlg selects which number is returned and pushed
    ''' into the optional iCTN history. The return value is 0 if no branch assigns it.
    ''' </summary>
    Friend Function subiCTNSet(ByRef inTCR As tblINDH2020, ByVal vRoomNo(,) As Integer, ByRef iCRLTFlg As Integer, ByRef CC As Integer, ByRef RR As Integer, ByRef LL As Integer, ByRef TT As Integer, ByRef JJ As Integer, ByRef SS As Integer, Optional ByRef iCTN() As Integer = Nothing) As Integer

        Dim i, m, Cr2, RS As Integer
        Dim Pr2 As Integer

        ' RS is set in mode 4 but never returned or passed out.
        RS = NO1
        ' Keeps the incoming TT, because the loop overwrites TT and mode 4 needs the original
        ' value to index vRoomNo.
        Cr2 = TT
        Pr2 = inTCR.IntNumZero
        ' Entries are walked from last to first, so the outputs and the return value end up
        ' reflecting the lowest-numbered entry that assigns them.
        For i = Pr2 To 1 Step -1
            ' Non-merged entry: every output comes from the JUGYO entry's CRLT(0), and SS is set
            ' to NO0 to mark that no Sentaku entry applies.
            If inTCR.IntNKJH_AR(i).intHOPT < 29 Then
                JJ = inTCR.IntNKJH_AR(i).intNum
                CC = JUGYO(JJ).CRLT(0).intC
                RR = JUGYO(JJ).CRLT(0).intR
                LL = JUGYO(JJ).CRLT(0).intL
                TT = JUGYO(JJ).CRLT(0).intT
                SS = NO0
                ' Mode 1 returns the class number and modes 3 and 4 return the teacher number;
                ' mode 2 only fills the outputs.
                Select Case iCRLTFlg
                    Case 1
                        If iCTN IsNot Nothing Then
                            subiCTNINC(CC, iCTN)
                        End If
                        subiCTNSet = CC

                    Case 2

                    Case 3

                        If iCTN IsNot Nothing Then
                            subiCTNINC(TT, iCTN)
                        End If
                        subiCTNSet = TT
                    Case 4
                        If iCTN IsNot Nothing Then
                            subiCTNINC(TT, iCTN)
                        End If
                        subiCTNSet = TT
                        ' Vilable: mode 4 also reads vRoomNo row 2 at the teacher number held on
                        ' entry, not the one just loaded.
                        RS = vRoomNo(2, Cr2)

                End Select
            Else

                '合併の場合の一コマ
                SS = inTCR.IntNKJH_AR(i).intNum
                For m = Sentaku(SS).intCRLTMAX To 1 Step -1
                    ' A CRLT row applies only if its jFlg has "○" at the character position given
                    ' by the entry's intKnum.
                    If Mid(Sentaku(SS).CRLT(m).jFlg, inTCR.IntNKJH_AR(i).intKnum, 1) = "○" Then
                        JJ = NO0
                        Select Case iCRLTFlg
                            Case 1
                                CC = Sentaku(SS).CRLT(m).intC
                                RR = Sentaku(SS).CRLT(m).intR
                                LL = Sentaku(SS).CRLT(m).intL
                                JJ = NO0

                                If iCTN IsNot Nothing Then
                                    subiCTNINC(CC, iCTN)
                                End If
                                ' In mode 1 a row's class number is returned only if its teacher
                                ' matches the current TT. Mode 3 tests the class instead, and mode
                                ' 4 tests the room. All outputs are still overwritten whether or
                                ' not the test matches.
                                If TT = Sentaku(SS).CRLT(m).intT Then
                                    subiCTNSet = CC
                                End If
                            Case 2

                            Case 3

                                RR = Sentaku(SS).CRLT(m).intR
                                LL = Sentaku(SS).CRLT(m).intL
                                TT = Sentaku(SS).CRLT(m).intT
                                JJ = NO0

                                If iCTN IsNot Nothing Then
                                    subiCTNINC(TT, iCTN)
                                End If
                                If CC = Sentaku(SS).CRLT(m).intC Then
                                    subiCTNSet = TT
                                End If
                            Case 4

                                CC = Sentaku(SS).CRLT(m).intC
                                LL = Sentaku(SS).CRLT(m).intL
                                TT = Sentaku(SS).CRLT(m).intT
                                JJ = NO0
                                If iCTN IsNot Nothing Then
                                    subiCTNINC(TT, iCTN)
                                End If
                                If RR = Sentaku(SS).CRLT(m).intR Then
                                    subiCTNSet = TT
                                End If
                        End Select
                    End If
                Next
            End If
        Next

    End Function

    ''' <summary>
    ''' Keeps iCTN(1..8) as a most-recent-first history of non-zero numbers. A number already
    ''' present moves to the front; a new number is inserted at the front and the value in slot 8 is
    ''' lost. iCTN must have an upper bound of at least 8.
    ''' </summary>
    Friend Sub subiCTNINC(ByRef j As Integer, ByRef iCTN() As Integer)
        Dim k, k2 As Integer
        ' Zero is never recorded.
        If j = 0 Then Exit Sub
        ' Slot 0 stages the incoming number, so the shift below can copy it into slot 1. It stays
        ' in slot 0 afterwards.
        iCTN(NO0) = j
        ' Already at the front: with k2 at NO0 the shift loop does not run.
        If iCTN(NO0) = iCTN(NO1) Then
            k2 = NO0
        Else
            ' If no match is found, k2 stays at 8 and slots 1..7 shift down. The search runs from
            ' 8 toward 1, so with duplicates the highest matching slot is taken.
            k2 = 8
            For k = 8 To 1 Step -1
                If iCTN(NO0) = iCTN(k) Then
                    k2 = k
                    Exit For
                End If
            Next
        End If
        ' Example: slots 1..4 = 5, 3, 7, 2 and j = 7 give k2 = 3; the shift sets slot 3 to 3, slot
        ' 2 to 5 and slot 1 to 7, leaving 7, 5, 3, 2.
        For k = k2 To 1 Step -1
            iCTN(k) = iCTN(k - 1)
        Next
    End Sub


    ''' <summary>
    ''' Sets each class's lngColor in two passes. A class whose trimmed strZoku1 matches gstrNEN(i)
    ''' takes glngNENColor(i). Every class still at NO0 then takes an entry from glngColorTBL chosen
    ''' by the first character of its name.
    ''' </summary>
    Friend Sub subColCset()
        Dim i, j, C3 As Integer
        Dim ZkStuR As String

        For j = 1 To gintClass
            Class_Renamed(j).lngColor = NO0
            If Trim(Class_Renamed(j).strZoku1) <> "" Then
                i = NO1
                ' Checks gstrNEN from NO1 through 19 and stops at the first match; a class with no
                ' match stays at NO0 for the second pass.
                Do
                    If Trim(Class_Renamed(j).strZoku1) = gstrNEN(i) Then
                        Class_Renamed(j).lngColor = glngNENColor(i)
                        Exit Do
                    End If
                    i += NO1
                Loop Until i > 19
            End If
        Next

        '        Color tbl
        ZkStuR = ""
        ' Index into glngColorTBL. It advances only when an uncoloured class's first character
        ' differs from that of the previous uncoloured class.
        C3 = NO0
        For j = 1 To gintClass
            If Class_Renamed(j).lngColor = NO0 Then
                ' Only adjacent uncoloured classes are compared, so "A1", "A2" share one colour,
                ' "B1" gets the next, and a later "A3" gets a new one again. An empty name before
                ' any other leaves C3 at NO0.
                If Left(Class_Renamed(j).strName, NO1) <> ZkStuR Then
                    ZkStuR = Left(Class_Renamed(j).strName, NO1)
                    C3 += NO1
                    ' After 32 colours the index wraps back to NO1.
                    If C3 > 32 Then C3 = NO1
                End If
                Class_Renamed(j).lngColor = glngColorTBL(C3)
            End If
        Next

    End Sub

End Module
