' Resets the scheduling options to their off state and sizes the day and hour arrays. Some options
' are reloaded from registry settings stored under "OPTION" plus gstrOptReg, while the rest are
' cleared or negated.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    Public Sub subGetOptOFF()
        ' The current value is the default, so it is kept when no key is stored.
        gintSIKO = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "SIKO", gintSIKO)
        gintONAJI = 0
        gintONAJIJS = 0
        gintONAJIJSEN = 0
        gintABC = 0
        gintNoTndm = 0
        GintNoOverHiruyasumi = 0
        ' Forces the value to zero or below while keeping its size, so 3 and -3 both become -3.
        gintOPTMAX = 0 - Math.Abs(gintOPTMAX)
        gintOPTREN = 0 - Math.Abs(gintOPTREN)
        gintOPTRENBRK = 0
        gintOPT1JKN = 0 - Math.Abs(gintOPT1JKN)
        gintOPT1JKI = 0 - Math.Abs(gintOPT1JKI)
        gintOPTGOZEN = 0
        gintTCLSRen = 0   '02/02/13ADC
        gintOPTYOKO = 0
        gintMASK = fstriNMExpand("0")
        gintTeachMASK = 0
        gintSMASK = 0
        gintOBIFLG = 0 - Math.Abs(gintOBIFLG)
        gintNIDOBI = 0
        gintOSIDASI = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI)
        ' Unlike the other reloads, this one defaults to 1 rather than the current value.
        gintOSIDASIRoom = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OSIDASIR", 1)
        gintTEIAN = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN)
        gintOPTCHO = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO)
        gintTryLIMIT = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)
        gstrOptionSettei = GetSetting("rensaTorT", "OPTION" & gstrOptReg, "SetteiName", "全解除")
    End Sub

    Function InitDayAndHour() As Boolean
        '-------------------------------------
        '初期化（時限数，日数）
        If gintDay > 16 OrElse gintHour > 16 Then If gintDay > gintHour Then ReDim gintobiNum(gintDay, gintDay + 1) Else ReDim gintobiNum(gintHour, gintHour + 1)
        ' Preserve keeps the existing entries while the arrays grow past 14 days.
        If gintDay > 14 Then ReDim Preserve gstrDay(gintDay), gstrPrintDATE(gintDay), gstrCSVDATE(gintDay)
        If gintHour > 16 Then ReDim Preserve gstrHour(gintHour)
        TENAOSI.TenaARI.Initialize()
        '---基本マスクのクリア---
        gintMASK.Initialize()

    End Function

End Module
