' Builds a display name for a Sentaku entry from its matching lessons, looks up intL or intC
' values for an entry, removes duplicate flags, and moves option values and A/B string pairs
' between the globals and the per-user settings store through GetSetting and SaveSetting.
' fstrSSName, intLLgetin and intCCgetin share one scan: walk Sentaku(JJ).CRLT from 1 to intCRLTMAX
' and keep only rows whose jFlg holds "○" at position Jnum. sJIDLoad and sJIDSave are a pair over
' the "OPTJID" section, keyed by a count and numbered strA/strB keys. subSetOptReg and
' subGetOptReg use the section "OPTION" plus gstrOptReg, so gstrOptReg must name the wanted set
' before either is called.
Partial Module MainAndSub

    ''' <summary>
    ''' Returns Sentaku(SS).strName unless marked rows yield lesson names, in which case it returns
    ''' those names joined by "、". TT is used if it lies in 1..gintTeach, else CC in 1..gintClass,
    ''' else RR in 1..gintRoom, and only that one selector filters the rows. gintSSName 1, 2 or 3
    ''' picks strName, strName1 or strName2 of Lesson. Example: TT=0, CC=2 and two marked rows with
    ''' intC=2 naming "数学" and "理科" give "数学、理科".
    ''' </summary>
    Public Function fstrSSName(ByRef SS As Integer, ByRef Jnum As Integer, ByRef TT As Integer, ByRef CC As Integer, ByRef RR As Integer) As String
        fstrSSName = Trim(Sentaku(SS).strName)
        ' And binds tighter than Or, so this exits when gintSSName or Jnum is not positive, or
        ' when TT, CC and RR are all not positive. A single positive selector is enough to
        ' continue, for example TT=0, CC=3, RR=0.
        If gintSSName <= 0 Or Jnum <= 0 Or TT <= 0 And CC <= 0 And RR <= 0 Then
            Exit Function
        End If
        Dim i, L As Integer
        Dim names, lessonName As String

        names = ""
        For i = 1 To Sentaku(SS).intCRLTMAX
            ' Only rows whose jFlg has "○" at character Jnum take part; Mid returns an empty
            ' string when Jnum is past the end of jFlg, so such rows are skipped.
            If Mid(Sentaku(SS).CRLT(i).jFlg, Jnum, 1) = "○" Then
                ' A TT outside 1..gintTeach does not stop the search; control falls through to the
                ' CC test and then to the RR test.
                If TT > 0 And TT <= gintTeach Then
                    If TT = Sentaku(SS).CRLT(i).intT Then
                        L = Sentaku(SS).CRLT(i).intL
                        Select Case gintSSName
                            Case 1
                                lessonName = Trim$(Lesson(L).strName)
                            Case 2
                                lessonName = Trim$(Lesson(L).strName1)
                            Case 3
                                lessonName = Trim$(Lesson(L).strName2)
                        End Select
                        If names = "" Then
                            names = lessonName
                        Else
                            ' InStr tests for a substring, so a name already present anywhere in
                            ' names is not appended, even inside a longer name. For example, with
                            ' names "英語A", a lessonName of "英語" is skipped. An empty lessonName is
                            ' never appended, because InStr finds an empty string at position 1.
                            If InStr(1, names, Trim$(lessonName)) <= 0 Then
                                names = names + "、" + lessonName
                            End If
                        End If
                    End If
                ElseIf CC > 0 And CC <= gintClass Then
                    If CC = Sentaku(SS).CRLT(i).intC Then
                        L = Sentaku(SS).CRLT(i).intL
                        Select Case gintSSName
                            Case 1
                                lessonName = Trim$(Lesson(L).strName)
                            Case 2
                                lessonName = Trim$(Lesson(L).strName1)
                            Case 3
                                lessonName = Trim$(Lesson(L).strName2)
                        End Select
                        If names = "" Then
                            names = lessonName
                        Else
                            If InStr(1, names, Trim$(lessonName)) <= 0 Then
                                names = names + "、" + lessonName
                            End If
                        End If
                    End If
                ElseIf RR > 0 And RR <= gintRoom Then
                    If RR = Sentaku(SS).CRLT(i).intR Then
                        L = Sentaku(SS).CRLT(i).intL
                        Select Case gintSSName
                            Case 1
                                lessonName = Trim$(Lesson(L).strName)
                            Case 2
                                lessonName = Trim$(Lesson(L).strName1)
                            Case 3
                                lessonName = Trim$(Lesson(L).strName2)
                        End Select
                        If names = "" Then
                            names = lessonName
                        Else
                            If InStr(1, names, Trim$(lessonName)) <= 0 Then
                                names = names + "、" + lessonName
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' When no row matched, names stays empty and the strName set at the start is returned.
        If names <> "" Then
            fstrSSName = names
        End If
    End Function

    ''' <summary>
    ''' Treats intFlg as an array indexed 0 to 4: slots 1..4 hold values and slot 0 receives the
    ''' count of distinct positive values among them. The first slot holding a value keeps it and
    ''' every other slot with the same value is set to 0; a slot zeroed this way is skipped when the
    ''' outer loop reaches it. Example: slots 1..4 = 3, 5, 3, 0 become 3, 5, 0, 0 and slot 0 becomes
    ''' 2.
    ''' </summary>
    Public Sub sDBLCheck(ByRef intFlg As Object)
        ' With On Error Resume Next, a failing access such as an index past the array's bounds
        ' does not raise; execution continues at the next statement.
        On Error Resume Next

        Dim i, j, jj As Integer

        jj = 0
        For j = 1 To 4
            If intFlg(j) > 0 Then
                jj = jj + 1
                For i = 1 To 4
                    If i <> j Then
                        If intFlg(j) = intFlg(i) Then
                            intFlg(i) = 0
                        End If
                    End If
                Next
            End If
        Next
        If intFlg(0) <> jj Then intFlg(0) = jj

    End Sub


    ''' <summary>
    ''' Reads the count first, then that many strA/strB pairs into columns 1 and 2 of gstrAtoB rows
    ''' 1..count, so gstrAtoB must have at least that many rows.
    ''' </summary>
    Public Sub sJIDLoad()
        Dim i As Integer
        Dim ss As String

        ' A missing count defaults to 0, which makes the loop below run zero times; CShort raises
        ' if the stored text is not a number in Short range.
        gintAtoBMAX = CShort(GetSetting("rensaTorT", "OPTJID", "AtoBMAX", 0))
        ' Clearing first sets every cell to Nothing, so rows beyond the new count do not keep
        ' pairs from an earlier load.
        Array.Clear(gstrAtoB, 0, gstrAtoB.Length)
        For i = 1 To gintAtoBMAX
            ' Trim$ turns i into digits with no padding, giving keys such as strA1 and strB1,
            ' which sJIDSave builds the same way.
            ss = Trim$(i)
            gstrAtoB(i, 1) = GetSetting("rensaTorT", "OPTJID", "strA" & ss, "")
            gstrAtoB(i, 2) = GetSetting("rensaTorT", "OPTJID", "strB" & ss, "")
        Next

    End Sub

    ''' <summary>
    ''' Writes the count and each row's pair under the same keys sJIDLoad reads.
    ''' </summary>
    Public Sub sJIDSave()
        Dim i As Integer
        Dim ss As String

        SaveSetting("rensaTorT", "OPTJID", "AtoBMAX", gintAtoBMAX)
        For i = 1 To gintAtoBMAX
            ss = Trim$(i)
            ' A cell left as Nothing is not written, so any value already stored under that key
            ' stays; keys above the count from an earlier, longer save also stay, but sJIDLoad
            ' never reads past the count.
            If gstrAtoB(i, 1) IsNot Nothing Then SaveSetting("rensaTorT", "OPTJID", "strA" & ss, gstrAtoB(i, 1))
            If gstrAtoB(i, 2) IsNot Nothing Then SaveSetting("rensaTorT", "OPTJID", "strB" & ss, gstrAtoB(i, 2))
        Next

    End Sub

    ''' <summary>
    ''' Returns an intL value, or 0 when nothing matches. For hOPT below 30 it reads
    ''' JUGYO(JJ).CRLT(0) directly; otherwise it scans the marked Sentaku(JJ) rows and returns the
    ''' intL of the first row whose field chosen by CRLflg equals iCRLNo.
    ''' </summary>
    Public Function intLLgetin(ByRef JJ As Integer, ByRef hOPT As Object, ByRef Jnum As Integer, ByRef knum As Integer, ByRef CRLflg As Integer, ByRef iCRLNo As Integer) As Integer
        Dim i As Integer

        intLLgetin = 0
        ' hOPT is declared as Object, so this comparison is late-bound.
        If hOPT < 30 Then
            If JJ <= gintJyugyo And JJ > 0 Then intLLgetin = JUGYO(JJ).CRLT(0).intL
        Else
            If JJ <= gintSJyugyo And JJ > 0 Then
                For i = 1 To Sentaku(JJ).intCRLTMAX
                    If Mid(Sentaku(JJ).CRLT(i).jFlg, Jnum, 1) = "○" Then
                        ' CRLflg 1 compares intC, 2 compares intR and 4 compares intT; any other
                        ' value matches no row and the result stays 0. Example: CRLflg=2 and
                        ' iCRLNo=7 return the intL of the first marked row with intR=7.
                        Select Case CRLflg
                            Case 1
                                If Sentaku(JJ).CRLT(i).intC = iCRLNo Then
                                    intLLgetin = Sentaku(JJ).CRLT(i).intL
                                    Exit Function
                                End If
                            Case 2
                                If Sentaku(JJ).CRLT(i).intR = iCRLNo Then
                                    intLLgetin = Sentaku(JJ).CRLT(i).intL
                                    Exit Function
                                End If
                            Case 4
                                If Sentaku(JJ).CRLT(i).intT = iCRLNo Then
                                    intLLgetin = Sentaku(JJ).CRLT(i).intL
                                    Exit Function
                                End If
                        End Select
                    End If
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Counterpart of intLLgetin that returns intC: JUGYO(JJ).CRLT(0).intC when hOPT is below 30,
    ''' else the intC of the first marked Sentaku(JJ) row matched through CRLflg, or 0.
    ''' </summary>
    Public Function intCCgetin(ByRef JJ As Integer, ByRef hOPT As Object, ByRef Jnum As Integer, ByRef knum As Integer, ByRef CRLflg As Integer, ByRef iCRLNo As Integer) As Integer
        Dim i As Integer

        intCCgetin = 0
        If hOPT < 30 Then
            If JJ <= gintJyugyo And JJ > 0 Then intCCgetin = JUGYO(JJ).CRLT(0).intC
        Else
            If JJ <= gintSJyugyo And JJ > 0 Then
                For i = 1 To Sentaku(JJ).intCRLTMAX
                    If Mid(Sentaku(JJ).CRLT(i).jFlg, Jnum, 1) = "○" Then
                        ' Here 2 compares intR, 3 compares intL and 4 compares intT; CRLflg 1
                        ' matches no row.
                        Select Case CRLflg
                            Case 2
                                If Sentaku(JJ).CRLT(i).intR = iCRLNo Then
                                    intCCgetin = Sentaku(JJ).CRLT(i).intC
                                    Exit Function
                                End If
                            Case 3
                                If Sentaku(JJ).CRLT(i).intL = iCRLNo Then
                                    intCCgetin = Sentaku(JJ).CRLT(i).intC
                                    Exit Function
                                End If
                            Case 4
                                If Sentaku(JJ).CRLT(i).intT = iCRLNo Then
                                    intCCgetin = Sentaku(JJ).CRLT(i).intC
                                    Exit Function
                                End If
                        End Select
                    End If
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Stores the option globals under the section "OPTION" followed by gstrOptReg, using the key
    ''' names subGetOptReg reads back.
    ''' </summary>
    Public Sub subSetOptReg()

        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "SIKO", gintSIKO)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "ONAJI", gintONAJI)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "ONAJIJS", gintONAJIJS)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "ONAJIJSEN", gintONAJIJSEN)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "ABC", gintABC)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "NOTNDM", gintNoTndm)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "NOOVHIRUYASUMI", GintNoOverHiruyasumi)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTMAX", gintOPTMAX)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTREN", gintOPTREN)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTRENBRK", gintOPTRENBRK)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPT1JKN", gintOPT1JKN)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPT1JKI", gintOPT1JKI)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTGOZEN", gintOPTGOZEN)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTTCLSREN", gintTCLSRen)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTYOKO", gintOPTYOKO)

        gintMASK.Initialize()
        ' gintMASK is stored as a single string built by fstriNMComp; subGetOptReg turns it back
        ' with fstriNMExpand.
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTMASK", fstriNMComp(gintMASK))
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTMASKT", gintTeachMASK)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "SMASK", gintSMASK)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OBIFLG", gintOBIFLG)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "NIDOBI", gintNIDOBI)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OSIDASIR", gintOSIDASIRoom)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO)
        SaveSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)
    End Sub

    ''' <summary>
    ''' Loads a named option set from the "OPTION" plus gstrOptReg section, then writes most of the
    ''' loaded values under the plain "OPTION" section.
    ''' </summary>
    Public Sub subGetOptReg()
        ' Each default is the global's current value, so an absent key leaves that global
        ' unchanged; CShort raises on stored text that is not a number within Short range.
        gintSIKO = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "SIKO", gintSIKO))
        gintONAJI = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "ONAJI", gintONAJI))
        gintONAJIJS = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "ONAJIJS", gintONAJIJS))
        gintONAJIJSEN = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "ONAJIJSEN", gintONAJIJSEN))
        GintNoOverHiruyasumi = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "NOOVHIRUYASUMI", GintNoOverHiruyasumi))
        gintABC = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "ABC", gintABC))
        gintNoTndm = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "NOTNDM", gintNoTndm))
        gintOPTMAX = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTMAX", gintOPTMAX))
        gintOPTREN = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTREN", gintOPTREN))
        gintOPTRENBRK = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTRENBRK", gintOPTRENBRK))
        gintOPT1JKN = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPT1JKN", gintOPT1JKN))
        gintOPT1JKI = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPT1JKI", gintOPT1JKI))
        gintOPTGOZEN = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTGOZEN", gintOPTGOZEN))
        gintTCLSRen = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTTCLSREN", gintTCLSRen))
        gintOPTYOKO = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTYOKO", gintOPTYOKO))

        ' Unlike the keys around it, OPTMASK falls back to "0" and OSIDASIR falls back to 1 rather
        ' than to the current value, so an absent key resets gintMASK or gintOSIDASIRoom.
        gintMASK = fstriNMExpand(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTMASK", "0"))
        gintTeachMASK = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTMASKT", gintTeachMASK))
        gintSMASK = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "SMASK", gintSMASK))

        gintOBIFLG = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OBIFLG", gintOBIFLG))
        gintNIDOBI = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "NIDOBI", gintNIDOBI))
        gintOSIDASI = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI))
        gintOSIDASIRoom = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OSIDASIR", 1))
        gintTEIAN = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN))

        gintOPTCHO = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO))

        gintTryLIMIT = CShort(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT))

        ' SetteiName is read into gstrOptionSettei; subSetOptReg does not write this key.
        gstrOptionSettei = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "SetteiName", "")

        ' The copy under the plain "OPTION" section uses the same key names as the named set, but
        ' it does not write NOTNDM, NOOVHIRUYASUMI or SetteiName.
        SaveSetting("rensaTorT", "OPTION", "SIKO", gintSIKO)
        SaveSetting("rensaTorT", "OPTION", "ONAJI", gintONAJI)
        SaveSetting("rensaTorT", "OPTION", "ONAJIJS", gintONAJIJS)
        SaveSetting("rensaTorT", "OPTION", "ONAJIJSEN", gintONAJIJSEN)
        SaveSetting("rensaTorT", "OPTION", "ABC", gintABC)
        SaveSetting("rensaTorT", "OPTION", "OPTMAX", gintOPTMAX)
        SaveSetting("rensaTorT", "OPTION", "OPTREN", gintOPTREN)
        SaveSetting("rensaTorT", "OPTION", "OPTRENBRK", gintOPTRENBRK)
        SaveSetting("rensaTorT", "OPTION", "OPT1JKN", gintOPT1JKN)
        SaveSetting("rensaTorT", "OPTION", "OPT1JKI", gintOPT1JKI)
        SaveSetting("rensaTorT", "OPTION", "OPTGOZEN", gintOPTGOZEN)
        SaveSetting("rensaTorT", "OPTION", "OPTTCLSREN", gintTCLSRen)
        SaveSetting("rensaTorT", "OPTION", "OPTYOKO", gintOPTYOKO)

        SaveSetting("rensaTorT", "OPTION", "OPTMASK", fstriNMComp(gintMASK))
        SaveSetting("rensaTorT", "OPTION", "OPTMASKT", gintTeachMASK)
        SaveSetting("rensaTorT", "OPTION", "SMASK", gintSMASK)

        SaveSetting("rensaTorT", "OPTION", "OBIFLG", gintOBIFLG)
        SaveSetting("rensaTorT", "OPTION", "NIDOBI", gintNIDOBI)
        SaveSetting("rensaTorT", "OPTION", "OSIDASI", gintOSIDASI)
        SaveSetting("rensaTorT", "OPTION", "OSIDASIR", gintOSIDASIRoom)
        SaveSetting("rensaTorT", "OPTION", "TEIAN", gintTEIAN)
        SaveSetting("rensaTorT", "OPTION", "OPTCHOU", gintOPTCHO)
        SaveSetting("rensaTorT", "OPTION", "OPTTRYLIMIT", gintTryLIMIT)

    End Sub
End Module
