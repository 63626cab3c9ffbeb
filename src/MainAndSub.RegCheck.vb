' Reads the program's saved settings from the per-user "rensaTorT" store into shared global
' variables, with a typed default for each key that has never been saved. Values come first from
' the base "OPTION" and "USER" sections, and the result of LicRegCheck decides whether a further
' group is loaded and two popup items on MainForm are shown. A selected option profile then
' overrides a subset of the base values. A few keys are read last from the base section only. The
' caller receives LicRegCheck's result, with 6 turned into 0.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Module MainAndSub
    ''' <summary>
    ''' Loads saved preferences from the rensaTorT settings store and applies any selected option
    ''' profile. It returns the licence check result.
    ''' </summary>
    Public Function fiRegCheck() As Integer
        Dim i As Integer

        ' Start at 0 so the function returns 0 if the LicRegCheck call below raises an error and
        ' its assignment is skipped.
        i = 0

        ' From here on, a statement that fails is skipped. A stored value that cannot convert to
        ' the target's type leaves that global unchanged and does not stop the rest of the load.
        On Error Resume Next

        i = LicRegCheck
        ' Option Strict Off lets each string returned by GetSetting be converted implicitly into
        ' the numeric global it is assigned to.
        gintItteFLG = GetSetting("rensaTorT", "USER", "ITTE", "1")
        gintItteView = GetSetting("rensaTorT", "OPTION", "ITTEVIEW", "0")
        gintSaveAuto = GetSetting("rensaTorT", "OPTION", "SAVEAUTO", "3")
        ' When nothing has been saved, the backup path defaults to a fixed file name on the
        ' current user's desktop.
        gstrSavePath = GetSetting("rensaTorT", "OPTION", "SAVEPATH", Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "自動バックアップ.idex"))
        GIntSortTypeOfNokori = GetSetting("rensaTorT", "OPTION", "NOKORITYPE", "0")
        gintSIKO = GetSetting("rensaTorT", "OPTION", "SIKO", "4")
        gintABC = GetSetting("rensaTorT", "OPTION", "ABC", "0")
        gintNoTndm = GetSetting("rensaTorT", "OPTION", "NOTNDM", "0")
        GintNoOverHiruyasumi = GetSetting("rensaTorT", "OPTION", "NOOVHIRUYASUMI", "0")
        gintONAJI = GetSetting("rensaTorT", "OPTION", "ONAJI", "1")
        gintONAJIJS = GetSetting("rensaTorT", "OPTION", "ONAJIJS", "0")
        gintONAJIJSEN = GetSetting("rensaTorT", "OPTION", "ONAJIJSEN", "0")
        gintOPTMAX = GetSetting("rensaTorT", "OPTION", "OPTMAX", "-5")
        gintOPTREN = GetSetting("rensaTorT", "OPTION", "OPTREN", "-4")
        gintOPTRENBRK = GetSetting("rensaTorT", "OPTION", "OPTRENBRK", "0")
        gintOPTDBLV = GetSetting("rensaTorT", "OPTION", "OPTDBLV", "0")
        gintOPTGOZEN = GetSetting("rensaTorT", "OPTION", "OPTGOZEN", "0")
        gintOPTYOKO = GetSetting("rensaTorT", "OPTION", "OPTYOKO", "0")
        gintRENDO = GetSetting("rensaTorT", "OPTION", "RENDO", "0")
        gintAIRENDO = GetSetting("rensaTorT", "OPTION", "AIRENDO", "1")
        gintOBIFLG = GetSetting("rensaTorT", "OPTION", "OBIFLG", "-4")
        gintOSIDASI = GetSetting("rensaTorT", "OPTION", "OSIDASI", "1")
        gintOSIDASIRoom = GetSetting("rensaTorT", "OPTION", "OSIDASIR", "1")
        gintTEIAN = GetSetting("rensaTorT", "OPTION", "TEIAN", "0")
        gintOPTCHO = GetSetting("rensaTorT", "OPTION", "OPTCHOU", "0")
        gintTryLIMIT = GetSetting("rensaTorT", "OPTION", "OPTTRYLIMIT", "5")
        gintTEIANV = GetSetting("rensaTorT", "OPTION", "TEIANV", "1")
        gintSINTYOK = GetSetting("rensaTorT", "OPTION", "SINTYOK", "1")
        gintOPT1JKN = GetSetting("rensaTorT", "OPTION", "OPT1JKN", "0")
        gintOPT1JKI = GetSetting("rensaTorT", "OPTION", "OPT1JKI", "1")
        gintJOHOV = GetSetting("rensaTorT", "OPTION", "JOHOV", "1")
        gintNIDOBI = GetSetting("rensaTorT", "OPTION", "NIDOBI", "1")
        gintTEIANColor = GetSetting("rensaTorT", "OPTION", "OPTTEICOLOR", "0")
        gintLCNT = GetSetting("rensaTorT", "OPTION", "OPTLCNT", "0")
        gintLSPCNT = GetSetting("rensaTorT", "OPTION", "OPTLSPCNT", "1")
        gintSSName = GetSetting("rensaTorT", "OPTION", "SSName", "-1")
        gintGuideMSG = GetSetting("rensaTorT", "OPTION", "GUIDEMSG", "0")
        gintGuideMSGB = GetSetting("rensaTorT", "OPTION", "GUIDEMSGB", "0")
        gintTCLSRen = GetSetting("rensaTorT", "OPTION", "OPTTCLSREN", "0")
        GintMoveWithXButtonWheel = GetSetting("rensaTorT", "OPTION", "MXButtonW", "0")
        GintTiltWheel = GetSetting("rensaTorT", "OPTION", "TiltWheel", "0")
        ' The fallback is whatever gstrUserID already holds, so that global has to be set before
        ' this function runs.
        gstrUsrID = GetSetting("rensaTorT", "OPTION", "OID", gstrUserID)

        ' The flags in this branch are read from storage only when gintUsers equals 5. Otherwise
        ' they are forced to 0, so stale saved values have no effect. The two Kakikae popups are
        ' shown or hidden to match.
        If gintUsers = 5 Then
            gSPFlg = GetSetting("rensaTorT", "OPTION", "GSPFLG", "0")
            gSPFlg2 = GetSetting("rensaTorT", "OPTION", "GSPFLG2", "0")
            gSPFlgS = GetSetting("rensaTorT", "OPTION", "GSPFLGS", "0")
            gSPFlgDG = GetSetting("rensaTorT", "OPTION", "GSPFLGDG", "0")
            gintIdoSel = GetSetting("rensaTorT", "OPTION", "IDOSEL", "0")
            gintSPv3 = GetSetting("rensaTorT", "OPTION", "SPv3", "0")
            gintSWide = GetSetting("rensaTorT", "OPTION", "SWIDE", "0")
            gintClassMASK = GetSetting("rensaTorT", "OPTION", "OPTMASKC", "0")
            gintLessonMASK = GetSetting("rensaTorT", "OPTION", "OPTMASKL", "0")
            MainForm.Instance.pop1Kakikae.Visible = True
            MainForm.Instance.pop2Kakikae.Visible = True
        Else
            gSPFlg = 0
            gSPFlg2 = 0
            gSPFlgS = 0
            gSPFlgDG = 0
            gintIdoSel = 0
            gintSPv3 = 0
            gintClassMASK = 0
            gintLessonMASK = 0
            MainForm.Instance.pop1Kakikae.Visible = False
            MainForm.Instance.pop2Kakikae.Visible = False
        End If
        TenaVFLGC = GetSetting("rensaTorT", "OPTION", "TenaVFLGC", "1")
        TenaVFLGR = GetSetting("rensaTorT", "OPTION", "TenaVFLGR", "0")
        TenaVFLGL = GetSetting("rensaTorT", "OPTION", "TenaVFLGL", "0")
        TenaVFLGT = GetSetting("rensaTorT", "OPTION", "TenaVFLGT", "1")

        ' The mask string goes through fstriNMExpand before being assigned, here and again in the
        ' profile block.
        gintMASK = fstriNMExpand(GetSetting("rensaTorT", "OPTION", "OPTMASK", "0"))
        gintTeachMASK = GetSetting("rensaTorT", "OPTION", "OPTMASKT", "0")
        gintSMASK = GetSetting("rensaTorT", "OPTION", "SMASK", "0")
        gintSEIGEN = GetSetting("rensaTorT", "OPTION", "SEIGEN", "300")

        gintHiruyasumi = GetSetting("rensaTorT", "USER", "HIRUYASUMI", "4")
        ' A stored value that is not below gintHour is reset to 0. For example, a stored 4 with
        ' gintHour = 4 becomes 0.
        If gintHiruyasumi >= gintHour Then gintHiruyasumi = 0

        Dim intI As Integer
        ' These are fixed values rather than saved ones: indices 1 through 6 get 1 and index 0
        ' gets 5.
        For intI = 1 To 6
            SAViewFLG(intI) = 1
        Next
        SAViewFLG(0) = 5

        gstrAplPath = GetSetting("rensaTorT", "USER", "AplPath", CurDir())
        ' Guarantees a trailing backslash so later code can append a file name directly. For
        ' example, "C:\Data" becomes "C:\Data\".
        If Right(gstrAplPath, 1) <> "\" Then
            gstrAplPath = gstrAplPath & "\"
        End If
        ' A result of 6 from LicRegCheck is returned as 0.
        If i = 6 Then
            i = 0
        End If

        ' Each print table is recreated with indices 0 and 1, and any earlier contents are
        ' discarded.
        ReDim WKPrnTable(1)
        ReDim WKPrnTableC(1)
        ReDim WKPrnTableT(1)

        ' Option Settings
        gstrOptReg = GetSetting("rensaTorT", "USER", "gstrOptReg", "0")
        ' A stored profile of "4" is replaced by the value saved under gstrPRVOptReg. That value
        ' is written back to gstrOptReg, so the next load reads it directly.
        If gstrOptReg = "4" Then
            gstrOptReg = GetSetting("rensaTorT", "USER", "gstrPRVOptReg", "0")
            SaveSetting("rensaTorT", "USER", "gstrOptReg", gstrOptReg)
        End If
        ' Profile n lives in section "OPTION" & n, for example "OPTION2" when gstrOptReg is "2".
        ' Most keys default to the base value just loaded, so a key missing from the profile keeps
        ' that value. OSIDASIR and OPTMASK are exceptions: they fall back to the literals "1" and
        ' "0" instead.
        If gstrOptReg <> "0" Then
            gintSIKO = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "SIKO", CStr(gintSIKO))
            gintONAJI = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "ONAJI", CStr(gintONAJI))
            gintONAJIJS = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "ONAJIJS", CStr(gintONAJIJS))
            gintONAJIJSEN = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "ONAJIJSEN", CStr(gintONAJIJSEN))
            gintABC = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "ABC", CStr(gintABC))
            gintOPTMAX = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTMAX", CStr(gintOPTMAX))
            gintOPTREN = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTREN", CStr(gintOPTREN))
            gintOPTRENBRK = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTRENBRK", CStr(gintOPTRENBRK))
            gintOPT1JKN = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPT1JKN", CStr(gintOPT1JKN))
            gintOPT1JKI = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPT1JKI", CStr(gintOPT1JKI))
            gintOPTGOZEN = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTGOZEN", CStr(gintOPTGOZEN))
            gintTCLSRen = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTTCLSREN", CStr(gintTCLSRen))
            gintOPTYOKO = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTYOKO", CStr(gintOPTYOKO))
            gintMASK = fstriNMExpand(GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTMASK", "0"))
            gintTeachMASK = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTMASKT", CStr(gintTeachMASK))
            gintSMASK = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "SMASK", CStr(gintSMASK))
            gintOBIFLG = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OBIFLG", CStr(gintOBIFLG))
            gintNIDOBI = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "NIDOBI", CStr(gintNIDOBI))
            gintOSIDASI = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OSIDASI", CStr(gintOSIDASI))
            gintOSIDASIRoom = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OSIDASIR", "1")
            gintTEIAN = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "TEIAN", CStr(gintTEIAN))
            gintOPTCHO = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTCHOU", CStr(gintOPTCHO))
            gintTryLIMIT = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", CStr(gintTryLIMIT))
        End If

        ' These keys come only from the base section and are read after the profile block, so a
        ' profile never changes them.
        gintOPTMAdd = GetSetting("rensaTorT", "OPTION", "OPTMAdd", "1")
        gintOPTMSAdd = GetSetting("rensaTorT", "OPTION", "OPTMSAdd", "1")
        gintOPTDbl = GetSetting("rensaTorT", "OPTION", "OPTDbl", "1")
        gintOPTMdbl = GetSetting("rensaTorT", "OPTION", "OPTMdbl", "1")
        gintOPTMC = GetSetting("rensaTorT", "OPTION", "OPTMC", "1")
        gintOPTMR = GetSetting("rensaTorT", "OPTION", "OPTMR", "1")
        gintOPTML = GetSetting("rensaTorT", "OPTION", "OPTML", "1")
        gintOPTMT = GetSetting("rensaTorT", "OPTION", "OPTMT", "1")

        ' Error handling is restored, so errors after this point are raised to the caller again.
        On Error GoTo 0

        ' Returns the LicRegCheck result, 0 if that call failed, with 6 already mapped to 0.
        fiRegCheck = i
    End Function

End Module
