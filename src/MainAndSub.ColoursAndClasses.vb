' Assigns display colours to rooms, lessons, teachers and classes, builds class and room records
' in bulk from grade and class counts, selects a text box's contents, and numbers each lesson's
' occurrences. The colour routines first match an attribute field against a lookup table (gstrNEN
' or gstrColor), then give still-uncoloured records a colour from glngColorTBL that advances
' whenever the name's first character changes. subMakeClassRoom and subMakeClassRoomTK append to
' Class_Renamed, InClass2020, Room and InRoom2020 while advancing gintClass and gintRoom, and the
' other routines use those counters as the upper bounds of their 1-based loops.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module MainAndSub
    ''' <summary>
    ''' Colours every room in Room(1..gintRoom), first from its strZoku1 attribute and then, for
    ''' rooms left at 0, from glngColorTBL by the name's initial.
    ''' </summary>
    Friend Sub subColRset()
        Dim i As Integer
        Dim k As Integer
        Dim strWK As String

        ' Each colour is reset to 0 first, so 0 means "not yet coloured" for the fallback pass
        ' below.
        For i = 1 To gintRoom
            Room(i).lngColor = 0
            ' Blank attributes skip the lookup. A match whose glngNENColor entry is itself 0 also
            ' leaves the room for the fallback pass.
            If VB.Trim(Room(i).strZoku1) <> "" Then
                For k = 1 To 19
                    If VB.Trim(Room(i).strZoku1) = gstrNEN(k) Then
                        Room(i).lngColor = glngNENColor(k)
                        Exit For
                    End If
                Next k
            End If
        Next i


        ' The fallback moves to the next table slot only when an uncoloured room's initial differs
        ' from the previous uncoloured room's initial. For example, initials A, A, B, A give slots
        ' 1, 1, 2, 3, so only consecutive rooms share a colour. A room with an empty name seen
        ' before any named one keeps k at 0 and gets glngColorTBL(0).
        strWK = ""
        k = 0
        For i = 1 To gintRoom
            If Room(i).lngColor = 0 Then
                If VB.Left(Room(i).strName, 1) <> strWK Then
                    strWK = VB.Left(Room(i).strName, 1)
                    k = k + 1
                    ' Slots 1..32 are cycled, so the 33rd distinct run of initials reuses slot 1.
                    If k > 32 Then
                        k = 1
                    End If
                End If

                Room(i).lngColor = glngColorTBL(k)
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Colours lessons by grouping equal trimmed strZoku2 values into shared glngColorTBL slots,
    ''' then falls back to initial-based colours for lessons with a blank strZoku2.
    ''' </summary>
    Friend Sub subColLset()
        Dim i As Integer
        Dim k As Integer
        Dim strWK As String
        Dim n As Integer

        ' n counts the distinct strZoku2 values stored so far in gstrColor(1..n).
        n = 0
        ' gstrColor is shared with subColTset, so after either routine it holds only the values of
        ' the most recent call.
        For k = 0 To 32
            gstrColor(k) = ""
        Next k

        For i = 1 To gintLesson
            Lesson(i).lngColor = 0
            If VB.Trim(Lesson(i).strZoku2) <> "" Then
                ' Slot 0 stays empty, and a trimmed non-blank value never equals it, so matches
                ' come only from slots 1..n.
                For k = 0 To n
                    If VB.Trim(Lesson(i).strZoku2) = gstrColor(k) Then
                        Lesson(i).lngColor = glngColorTBL(k)
                        Exit For
                    End If
                Next k
                ' A value not seen before takes the next slot. For example, the values X, Y, X
                ' give slots 1, 2, 1.
                If Lesson(i).lngColor = 0 Then
                    ' Once 32 distinct values are stored, n stays at 32, and each further new
                    ' value overwrites slot 32 and shares glngColorTBL(32).
                    If n < 32 Then
                        n = n + 1
                    End If
                    gstrColor(n) = VB.Trim(Lesson(i).strZoku2)
                    Lesson(i).lngColor = glngColorTBL(n)
                End If
            End If
        Next i


        strWK = ""
        ' Starting at n makes the fallback colours follow on from the attribute colours. With 3
        ' distinct values, the first fallback lesson gets glngColorTBL(4). After slot 32 the
        ' counter wraps to 1, which overlaps the attribute colours.
        k = n
        For i = 1 To gintLesson
            If Lesson(i).lngColor = 0 Then
                If VB.Left(Lesson(i).strName, 1) <> strWK Then
                    strWK = VB.Left(Lesson(i).strName, 1)
                    k = k + 1
                    If k > 32 Then
                        k = 1
                    End If
                End If

                Lesson(i).lngColor = glngColorTBL(k)
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Does for Teach(1..gintTeach) what subColLset does for lessons. It groups equal trimmed
    ''' strZoku2 values into glngColorTBL slots and continues the initial-based fallback from the
    ''' last slot used.
    ''' </summary>
    Friend Sub subColTset()
        Dim i As Integer
        Dim k As Integer
        Dim strWK As String
        Dim n As Integer

        n = 0
        For k = 0 To 32
            gstrColor(k) = ""
        Next k

        ' gstrColor was just cleared, so teacher groups never reuse lesson groups even when the
        ' strZoku2 text is the same.
        For i = 1 To gintTeach
            Teach(i).lngColor = 0
            If VB.Trim(Teach(i).strZoku2) <> "" Then
                For k = 0 To n
                    If VB.Trim(Teach(i).strZoku2) = gstrColor(k) Then
                        Teach(i).lngColor = glngColorTBL(k)
                        Exit For
                    End If
                Next k

                ' New values claim slots 1..32 in order of first appearance. Slot 32 is reused for
                ' every new value after the 32nd.
                If Teach(i).lngColor = 0 Then
                    If n < 32 Then
                        n = n + 1
                    End If
                    gstrColor(n) = VB.Trim(Teach(i).strZoku2)
                    Teach(i).lngColor = glngColorTBL(n)
                End If
            End If
        Next i


        strWK = ""
        ' The fallback counter starts after the attribute slots, as in subColLset.
        k = n
        For i = 1 To gintTeach
            If Teach(i).lngColor = 0 Then
                If VB.Left(Teach(i).strName, 1) <> strWK Then
                    strWK = VB.Left(Teach(i).strName, 1)
                    k = k + 1
                    If k > 32 Then
                        k = 1
                    End If
                End If

                Teach(i).lngColor = glngColorTBL(k)
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Recolours classes and then rooms, each by strZoku1 lookup in gstrNEN and then by
    ''' initial-based fallback. This is the same logic as subColRset, run once per table.
    ''' </summary>
    Friend Sub subColCRset()
        Dim i As Integer
        Dim j As Integer
        Dim strWK As String

        For i = 1 To gintClass
            Class_Renamed(i).lngColor = 0
            If VB.Trim(Class_Renamed(i).strZoku1) <> "" Then
                ' Only gstrNEN(1..19) is searched. A strZoku1 outside that range leaves the class
                ' for the fallback pass.
                For j = 1 To 19
                    If VB.Trim(Class_Renamed(i).strZoku1) = gstrNEN(j) Then
                        Class_Renamed(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If
        Next i


        strWK = ""
        ' The class fallback counter starts at 0. Its first new initial therefore takes
        ' glngColorTBL(1).
        j = 0
        For i = 1 To gintClass
            If Class_Renamed(i).lngColor = 0 Then
                If VB.Left(Class_Renamed(i).strName, 1) <> strWK Then
                    strWK = VB.Left(Class_Renamed(i).strName, 1)
                    j = j + 1
                    If j > 32 Then
                        j = 1
                    End If
                End If

                Class_Renamed(i).lngColor = glngColorTBL(j)
            End If
        Next i


        ' The room pass repeats subColRset's lookup over Room(1..gintRoom).
        For i = 1 To gintRoom
            Room(i).lngColor = 0
            If VB.Trim(Room(i).strZoku1) <> "" Then
                For j = 1 To 19
                    If VB.Trim(Room(i).strZoku1) = gstrNEN(j) Then
                        Room(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If
        Next i


        strWK = ""
        ' j is reset, so room fallback colours start again at glngColorTBL(1) and do not continue
        ' from the classes' position.
        j = 0
        For i = 1 To gintRoom
            If Room(i).lngColor = 0 Then
                If VB.Left(Room(i).strName, 1) <> strWK Then
                    strWK = VB.Left(Room(i).strName, 1)
                    j = j + 1
                    If j > 32 Then
                        j = 1
                    End If
                End If

                Room(i).lngColor = glngColorTBL(j)
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Appends iNen × iCls class records and, when replaceRoom is True, one matching room per
    ''' class. Each record is named from the grade tables, the separator strH and the class tables.
    ''' For example, iNen 2 and iCls 3 add six classes.
    ''' </summary>
    Sub subMakeClassRoom(ByVal iNen As Integer, ByVal iCls As Integer, ByVal strH As String, ByVal istrN As Integer, ByVal istrC As Integer, ByVal Narrowornot As Boolean, Optional ByVal replaceRoom As Boolean = True)
        Dim i As Integer
        Dim j As Integer
        Dim strName As String
        Dim strCls As String

        ' Any failing statement is skipped and execution continues. A bad index, such as a grade
        ' or class number past the end of a name table, therefore yields a record with missing
        ' fields instead of an exception.
        On Error Resume Next

        ' When no classes exist yet, InClass2020 is restarted and the index-0 class names are
        ' blanked before appending.
        If gintClass = 0 Then
            ReDim InClass2020(1)
            InitTbINand2(InClass2020)
            Class_Renamed(0).strName = ""
            Class_Renamed(0).strName1 = ""
            Class_Renamed(0).strName2 = ""
        End If

        ' The Room tables are restarted only when rooms are wanted and none exist, so existing
        ' rooms are kept otherwise.
        If replaceRoom AndAlso gintRoom = 0 Then
            ReDim Room(1)
            InitTbClass(Room)
            ReDim InRoom2020(1)
            InitTbINand2(InRoom2020)
            Room(0).strName = ""
            Room(0).strName1 = ""
            Room(0).strName2 = ""
        End If

        ' The class array is sized to the current count before the appends below grow it one
        ' element at a time.
        ReDim Preserve Class_Renamed(gintClass)
        InitTbClass(Class_Renamed)

        For i = 1 To iNen '学年
            strName = ""
            ' istrN picks the grade part: 1 uses gstrNumNM, 2 uses gstrNumGN, and 3 concatenates
            ' both. Any other value leaves the grade part empty.
            If istrN = 1 Or istrN = 3 Then '年
                strName = strName & gstrNumNM(i)
            End If
            If istrN = 2 Or istrN = 3 Then '年
                strName = strName & gstrNumGN(i)
            End If
            For j = 1 To iCls '組
                strCls = ""
                ' istrC acts as a bit set: 1 adds gstrNumNM, 2 adds gstrNumGN and 4 adds
                ' gstrNumABC. For example, 5 gives the NM form followed by the AB form, and 0 gives
                ' no class part.
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    strCls = strCls & gstrNumNM(j)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    strCls = strCls & gstrNumGN(j)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    strCls = strCls & gstrNumABC(j)
                End If
                ' gintClass is advanced before use, so class indices stay 1-based and contiguous.
                ' InClass2020 is grown in step with Class_Renamed.
                gintClass = gintClass + 1

                ReDim Preserve Class_Renamed(gintClass)
                Class_Renamed(gintClass).Initialize()
                ReDim Preserve InClass2020(gintClass)
                InClass2020(gintClass).Initialize()

                Class_Renamed(gintClass).intNum = gintClass

                ' strName is the grade part, then strH, then the class part. It is narrowed only
                ' when Narrowornot is True. strName1 is the narrow form of strName in both cases,
                ' and strName2 is the narrow form without strH.
                Class_Renamed(gintClass).strName = strName & strH & strCls
                If Narrowornot = True Then
                    Class_Renamed(gintClass).strName = StrConv(strName & strH & strCls, vbNarrow)
                End If
                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, vbNarrow)
                Class_Renamed(gintClass).strName2 = StrConv(strName & strCls, vbNarrow)
                ' The class's room index is set to its own class index.
                Class_Renamed(gintClass).intRoom = gintClass
                Class_Renamed(gintClass).intLEN = 1

                ' Grades above GintNEN_MAX all share gstrNEN(16). subColCRset later matches these
                ' strZoku1 values to pick colours.
                If i <= GintNEN_MAX Then
                    Class_Renamed(gintClass).strZoku1 = gstrNEN(i)
                Else
                    Class_Renamed(gintClass).strZoku1 = gstrNEN(16)
                End If
                Class_Renamed(gintClass).strZoku2 = ""
                Class_Renamed(gintClass).strZoku3 = ""
                Class_Renamed(gintClass).strsCHOOL = gstrGakkoFLG

                ' Clone gives each record its own copy of the gintKihon.iNM defaults, replacing
                ' the array allocated just before.
                ReDim Class_Renamed(gintClass).iOPT.iNM(gintKihon.iNM.GetUpperBound(0), gintKihon.iNM.GetUpperBound(1))
                Class_Renamed(gintClass).iOPT.iNM = gintKihon.iNM.Clone


                ' The room mirrors the class but is numbered by gintRoom. Room and class indices
                ' therefore match only when gintClass and gintRoom were equal on entry.
                If replaceRoom Then '部屋
                    gintRoom = gintRoom + 1
                    ReDim Preserve Room(gintRoom)
                    Room(gintRoom).Initialize()
                    ReDim Preserve InRoom2020(gintRoom)
                    InRoom2020(gintRoom).Initialize()

                    Room(gintRoom).intNum = gintRoom
                    Room(gintRoom).strName = strName & strH & strCls
                    If Narrowornot = True Then
                        Room(gintRoom).strName = StrConv(strName & strH & strCls, vbNarrow)
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, vbNarrow)
                    Room(gintRoom).strName2 = StrConv(strName & strCls, vbNarrow)
                    Room(gintRoom).intRoom = gintRoom
                    Room(gintRoom).intLEN = 1

                    If i <= GintNEN_MAX Then
                        Room(gintRoom).strZoku1 = gstrNEN(i)
                    Else
                        Room(gintRoom).strZoku1 = gstrNEN(16)
                    End If
                    Room(gintRoom).strZoku2 = ""
                    Room(gintRoom).strZoku3 = ""
                    Room(gintRoom).strsCHOOL = gstrGakkoFLG

                    ReDim Room(gintRoom).iOPT.iNM(gintKihon.iNM.GetUpperBound(0), gintKihon.iNM.GetUpperBound(1))
                    Room(gintRoom).iOPT.iNM = gintKihon.iNM.Clone
                End If

            Next j
        Next i

        ' Restores normal error handling, so errors after this point raise again.
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Appends two blocks of three grades, each with iCls classes. The first block uses strZoku1
    ''' gstrNEN(7..9) and one fixed strsCHOOL string, and the second uses gstrNEN(10..12) and
    ''' another. Rooms are added per class when replaceRoom is True. Errors are skipped as in
    ''' subMakeClassRoom.
    ''' </summary>
    Sub subMakeClassRoomTK(ByVal iNen As Integer, ByVal iCls As Integer, ByVal strH As String, ByVal istrN As Integer, ByVal istrC As Integer, ByVal Narrowornot As Boolean, Optional ByVal replaceRoom As Boolean = True)
        Dim i As Integer
        Dim j As Integer
        Dim strName As String
        Dim strCls As String

        On Error Resume Next

        ' Unlike subMakeClassRoom, the index-0 name fields are not blanked here.
        If gintClass = 0 Then
            ReDim InClass2020(1)
            InitTbINand2(InClass2020)
        End If

        If replaceRoom AndAlso gintRoom = 0 Then
            ReDim Room(1)
            InitTbClass(Room)
            ReDim InRoom2020(1)
            InitTbINand2(InRoom2020)
        End If

        ReDim Preserve Class_Renamed(gintClass)
        InitTbClass(Class_Renamed)

        ' The grade count is fixed at three for this block.
        For i = 1 To 3
            strName = ""
            ' In this block istrN 1 gives "M" plus the gstrNumNM entry, 2 gives "M" plus the
            ' gstrNumGN entry, and 3 gives the gstrNumNM entry with no prefix.
            If istrN = 1 Then '年
                strName = "M" & gstrNumNM(i)
            End If
            If istrN = 2 Then '年
                strName = "M" & gstrNumGN(i)
            End If
            If istrN = 3 Then '年
                strName = gstrNumNM(i)
            End If

            For j = 1 To iCls '組
                strCls = ""
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    strCls = strCls & gstrNumNM(j)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    strCls = strCls & gstrNumGN(j)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    strCls = strCls & gstrNumABC(j)
                End If
                gintClass = gintClass + 1

                ReDim Preserve InClass2020(gintClass)
                InClass2020(gintClass).Initialize()

                ReDim Preserve Class_Renamed(gintClass)
                Class_Renamed(gintClass).Initialize()

                Class_Renamed(gintClass).intNum = gintClass

                Class_Renamed(gintClass).strName = strName & strH & strCls
                If Narrowornot = True Then
                    Class_Renamed(gintClass).strName = StrConv(strName & strH & strCls, vbNarrow)
                End If
                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, vbNarrow)
                Class_Renamed(gintClass).strName2 = StrConv(strName & strCls, vbNarrow)
                Class_Renamed(gintClass).intRoom = gintClass
                Class_Renamed(gintClass).intLEN = 1

                ' Grades 1..3 of this block map to gstrNEN(7), (8) and (9).
                Class_Renamed(gintClass).strZoku1 = gstrNEN(6 + i)
                Class_Renamed(gintClass).strZoku2 = ""
                Class_Renamed(gintClass).strZoku3 = ""
                Class_Renamed(gintClass).strsCHOOL = "　中　　　　"

                ReDim Class_Renamed(gintClass).iOPT.iNM(gintKihon.iNM.GetUpperBound(0), gintKihon.iNM.GetUpperBound(1))
                Class_Renamed(gintClass).iOPT.iNM = gintKihon.iNM.Clone


                ' The room copy follows the same naming and index rules as in subMakeClassRoom.
                If replaceRoom Then '部屋
                    gintRoom = gintRoom + 1
                    ReDim Preserve Room(gintRoom)
                    Room(gintRoom).Initialize()
                    ReDim Preserve InRoom2020(gintRoom)
                    InRoom2020(gintRoom).Initialize()

                    Room(gintRoom).intNum = gintRoom
                    Room(gintRoom).strName = strName & strH & strCls
                    If Narrowornot = True Then
                        Room(gintRoom).strName = StrConv(strName & strH & strCls, vbNarrow)
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, vbNarrow)
                    Room(gintRoom).strName2 = StrConv(strName & strCls, vbNarrow)
                    Room(gintRoom).intRoom = gintRoom
                    Room(gintRoom).intLEN = 1

                    Room(gintRoom).strZoku1 = gstrNEN(6 + i)
                    Room(gintRoom).strZoku2 = ""
                    Room(gintRoom).strZoku3 = ""
                    Room(gintRoom).strsCHOOL = "　中　　　　"

                    ReDim Room(gintRoom).iOPT.iNM(gintKihon.iNM.GetUpperBound(0), gintKihon.iNM.GetUpperBound(1))
                    Room(gintRoom).iOPT.iNM = gintKihon.iNM.Clone
                End If

            Next j
        Next i

        ' In the second block, istrN 1 gives the gstrNumNM entry, and 2 or 3 gives the gstrNumGN
        ' entry, with no prefix.
        For i = 1 To 3 '高１～3
            strName = ""
            If istrN = 1 Then '年
                strName = gstrNumNM(i)
            End If
            If istrN = 2 Or istrN = 3 Then '年
                strName = gstrNumGN(i)
            End If
            For j = 1 To iCls '組
                strCls = ""
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    strCls = strCls & gstrNumNM(j)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    strCls = strCls & gstrNumGN(j)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    strCls = strCls & gstrNumABC(j)
                End If
                gintClass = gintClass + 1

                ReDim Preserve InClass2020(gintClass)
                InClass2020(gintClass).Initialize()

                ReDim Preserve Class_Renamed(gintClass)
                Class_Renamed(gintClass).Initialize()

                Class_Renamed(gintClass).intNum = gintClass

                Class_Renamed(gintClass).strName = strName & strH & strCls
                If Narrowornot = True Then
                    Class_Renamed(gintClass).strName = StrConv(strName & strH & strCls, vbNarrow)
                End If
                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, vbNarrow)
                Class_Renamed(gintClass).strName2 = StrConv(strName & strCls, vbNarrow)
                Class_Renamed(gintClass).intRoom = gintClass
                Class_Renamed(gintClass).intLEN = 1

                ' Grades 1..3 of this block map to gstrNEN(10), (11) and (12), which follow
                ' directly after the first block's entries.
                Class_Renamed(gintClass).strZoku1 = gstrNEN(9 + i)
                Class_Renamed(gintClass).strZoku2 = ""
                Class_Renamed(gintClass).strZoku3 = ""
                Class_Renamed(gintClass).strsCHOOL = "　　高　　　"

                ReDim Class_Renamed(gintClass).iOPT.iNM(gintKihon.iNM.GetUpperBound(0), gintKihon.iNM.GetUpperBound(1))
                Class_Renamed(gintClass).iOPT.iNM = gintKihon.iNM.Clone


                If replaceRoom Then '部屋
                    gintRoom = gintRoom + 1
                    ReDim Preserve Room(gintRoom)
                    Room(gintRoom).Initialize()
                    ReDim Preserve InRoom2020(gintRoom)
                    InRoom2020(gintRoom).Initialize()

                    Room(gintRoom).intNum = gintRoom
                    Room(gintRoom).strName = strName & strH & strCls
                    If Narrowornot = True Then
                        Room(gintRoom).strName = StrConv(strName & strH & strCls, vbNarrow)
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, vbNarrow)
                    Room(gintRoom).strName2 = StrConv(strName & strCls, vbNarrow)
                    Room(gintRoom).intRoom = gintRoom
                    Room(gintRoom).intLEN = 1

                    Room(gintRoom).strZoku1 = gstrNEN(9 + i)
                    Room(gintRoom).strZoku2 = ""
                    Room(gintRoom).strZoku3 = ""
                    Room(gintRoom).strsCHOOL = "　　高　　　"

                    ReDim Room(gintRoom).iOPT.iNM(gintKihon.iNM.GetUpperBound(0), gintKihon.iNM.GetUpperBound(1))
                    Room(gintRoom).iOPT.iNM = gintKihon.iNM.Clone
                End If

            Next j
        Next i


        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Selects all of the box's text so that typing replaces it, then gives the box focus.
    ''' </summary>
    Sub Text_Sel(ByRef TextA As REMOVEcrlfTextBox)
        ' An empty box gets no selection change, only focus.
        If TextA.Text <> "" Then
            TextA.SelectionStart = 0
            TextA.SelectionLength = Len(TextA.Text)
        End If
        TextA.Focus()
    End Sub
    ''' <summary>
    ''' Gives every occurrence of each lesson a running sequence number intSQ, starting at 1 per
    ''' lesson. Occurrences in JUGYO slot 0 are numbered first, then those in Sentaku slots
    ''' 1..intCRLTMAX.
    ''' </summary>
    Sub sLessonSQSet()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim M As Integer

        ' With no lessons there is nothing to number.
        If gintLesson <= 0 Then
            Exit Sub
        End If

        ' M restarts for each lesson, so intSQ ranks occurrences within one lesson only.
        For k = 1 To gintLesson
            M = 0
            ' Both tables are scanned from index 0. Entries whose intL lies outside 1..gintLesson
            ' keep their previous intSQ.
            For i = 0 To gintJyugyo
                If JUGYO(i).CRLT(0).intL = k Then
                    M = M + 1
                    JUGYO(i).CRLT(0).intSQ = M
                End If
            Next i
            ' Numbering continues from the JUGYO count. For example, if lesson 2 appears in
            ' JUGYO(3), JUGYO(7) and Sentaku(1).CRLT(2), those entries get 1, 2 and 3.
            For j = 0 To gintSJyugyo
                With Sentaku(j)
                    For i = 1 To .intCRLTMAX
                        If .CRLT(i).intL = k Then
                            M = M + 1
                            .CRLT(i).intSQ = M
                        End If
                    Next i
                End With
            Next j
        Next k

    End Sub

End Module
