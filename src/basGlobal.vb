Option Strict Off
Option Explicit On

''' <summary>The program's global tables, counters, options and view settings.</summary>
Module basGlobal
    Public Const NO0 As Integer = 0
    Public Const NO1 As Integer = 1
    ''' <summary>Grades above this number all take the grade attribute gstrNEN(16).</summary>
    Public Const GintNEN_MAX As Integer = 6

    ' The tables and their counts.
    Public Class_Renamed() As tblMASTER
    ''' <summary>
    ''' Master tables are used from index 1 to their count. AddMaster grows a table to count + 1 and
    ''' initializes that spare top slot, so index 0 and count + 1 hold empty records. Each class
    ''' read from an .idd file gets a room of the same name, and the class keeps that room's number
    ''' in intRoom.
    ''' </summary>
    Public Room() As tblMASTER
    Public Lesson() As tblMASTER
    Public Teach() As tblMASTER
    ''' <summary>
    ''' A lesson keeps its class, room, subject and teacher in CRLT(0). Its slots 1 to numMAX carry
    ''' a day and hour in intDnum and intHnum, and a group number in intJnum. PlaceGroup puts the
    ''' slots of one group on consecutive hours of one day.
    ''' </summary>
    Public JUGYO() As TblAllJYUGYO
    ''' <summary>
    ''' A joint lesson lists its members in CRLT(1 to intCRLTMAX). Each row's jFlg has one character
    ''' per slot, and a row's cells get only the slots marked ○.
    ''' </summary>
    Public Sentaku() As TblAllJYUGYO
    ''' <summary>
    ''' These are the day/hour cells rebuilt by sJSSETALL, where index n belongs to record n of the
    ''' matching master table. A cell keeps at most 10 distinct entries in IntNKJH_AR(1 to
    ''' IntNumZero). An entry with intHOPT above 29 refers to Sentaku; any other entry refers to
    ''' JUGYO.
    ''' </summary>
    Public InClass2020() As tblIN2020
    Public InRoom2020() As tblIN2020
    Public InLesson2020() As tblIN2020
    Public InTeach2020() As tblIN2020
    ''' <summary>
    ''' Each count is the highest used index of its table, and reading an .idd file resets each
    ''' count to 0 before adding records.
    ''' </summary>
    Public gintClass As Integer
    Public gintRoom As Integer
    Public gintLesson As Integer
    Public gintTeach As Integer
    Public gintJyugyo As Integer
    Public gintSJyugyo As Integer
    ''' <summary>
    ''' frmGridBase makes gintDay x gintHour columns and puts cell (d, h) in column (d - 1) x
    ''' gintHour + h - 1. For example, with 6 hours, day 2 hour 3 goes to column 8.
    ''' </summary>
    Public gintDay As Integer
    Public gintHour As Integer
    ''' <summary>
    ''' This is the basic pattern from the H line of an .idd file, and it is saved with the tables
    ''' in .ide files.
    ''' </summary>
    Public gintKihon As OptionTable
    Public gintMASK As OptionTable
    ''' <summary>
    ''' sJSSETALL sets both counts to 0 before it refills the cells. The report shows gintKOMA -
    ''' gintNOKORI as placed, so 120 periods with 7 unplaced give 113.
    ''' </summary>
    Public gintKOMA As Integer
    Public gintNOKORI As Integer
    Public gintNOKORISJ As Integer
    Public errJUGYO As Integer
    Public errSJUGYO As Integer
    Public Tjikan(,) As Integer
    Public gintOPTKam(3, 200) As Integer
    Public gintOPTKamMAX As Integer
    Public gintGakujiOpt(18) As tblGAKUJI
    ''' <summary>
    ''' It is written as the last element of an .ide file and read back from it; reading an .idd
    ''' file sets it to 0.
    ''' </summary>
    Public GintFileState As Integer
    Public BackFLG As Integer
    Public gintDAME As Integer
    Public pC1416FLG As Integer
    Public pR1416FLG As Integer
    Public pL1416FLG As Integer
    Public pT1416FLG As Integer

    ' Names, numbers and colours.
    Public gstrYOUBI(14) As String
    ''' <summary>
    ''' These are grade attributes 0 to 19, and every grade above GintNEN_MAX shares entry 16.
    ''' </summary>
    Public gstrNEN(19) As String
    Public glngNENColor(19) As Integer
    Public glngColorTBL(32) As Integer
    Public gstrColor(32) As String
    Public gstrNumABC(26) As String
    ''' <summary>
    ''' gstrNumNM(n) is n in full-width digits and gstrNumGN(n) is n in kanji, for n from 0 to 26.
    ''' For example, index 12 gives "１２" and "十二".
    ''' </summary>
    Public gstrNumNM() As String = {"０", "１", "２", "３", "４", "５", "６", "７", "８", "９", "１０", "１１", "１２", "１３",
        "１４", "１５", "１６", "１７", "１８", "１９", "２０", "２１", "２２", "２３", "２４", "２５", "２６"}
    Public gstrNumGN() As String = {"〇", "一", "二", "三", "四", "五", "六", "七", "八", "九", "十", "十一", "十二", "十三",
        "十四", "十五", "十六", "十七", "十八", "十九", "二十", "二十一", "二十二", "二十三", "二十四", "二十五", "二十六"}
    ''' <summary>
    ''' In the grid header, a day name is followed by the hour number.
    ''' </summary>
    Public gstrDay(14) As String
    Public gstrHour(16) As String
    Public gstrPrintDATE(14) As String
    Public gstrCSVDATE(14) As String
    Public gstrGakkoFLG As String
    Public GSTRLHRname As String
    ''' <summary>
    ''' An array declared (n) has indexes 0 to n, so this holds 201 rows of 3 strings.
    ''' </summary>
    Public gstrAtoB(200, 2) As String
    Public gintAtoBMAX As Integer

    ' Files, paths and the recent-file list.
    Public gstrAplPath As String
    Public gstrDataPathName As String
    Public gstrDataFileName As String
    Public gstrDESTPATH As String
    Public gstrSavePath As String
    Public gstrUsrID As String
    Public gstrOptReg As String
    Public gstrOptionSettei As String
    Public GstrNameOfHelpP As String
    Public PRCHelp As Process
    Public PINFHelp As ProcessStartInfo
    Public giRecentNumber As Integer
    Public giRecentNumMAX As Integer
    Public printErr As String
    Public printEnd As String
    Public printErr2 As String

    ' State and options.
    Public gintModeFLG As Integer
    Public gintUpdateFlg As Integer
    Public gflgDO As Integer
    Public gintCHUDAN As Integer
    Public gintCores As Integer
    Public gintResolution As Integer
    Public GSngSysFntHRatio As Single
    Public gintPrinter As Integer
    Public gintGuideFLG As Integer
    Public gintGuideNum As Integer
    Public gstrGuideMES(20) As String
    Public gintGuideMSG As Integer
    Public gintGuideMSGB As Integer
    Public gSPFlg As Integer
    Public gSPFlg2 As Integer
    Public gSPFlgS As Integer
    Public gSPFlgDG As Integer
    Public gintSaveAuto As Integer
    Public GIntSortTypeOfNokori As Integer
    Public gintSIKO As Integer
    Public gintABC As Integer
    Public gintNoTndm As Integer
    Public GintNoOverHiruyasumi As Integer
    Public gintONAJI As Integer
    Public gintONAJIJS As Integer
    Public gintONAJIJSEN As Integer
    Public gintOPTMAX As Integer
    Public gintOPTREN As Integer
    Public gintOPTRENBRK As Integer
    Public gintOPTDBLV As Integer
    Public gintOPTGOZEN As Integer
    Public gintOPTYOKO As Integer
    Public gintRENDO As Integer
    Public gintAIRENDO As Integer
    Public gintOBIFLG As Integer
    Public gintOSIDASI As Integer
    Public gintOSIDASIRoom As Integer
    Public gintTEIAN As Integer
    Public gintOPTCHO As Integer
    Public gintTryLIMIT As Integer
    Public gintTEIANV As Integer
    Public gintSINTYOK As Integer
    Public gintOPT1JKN As Integer
    Public gintOPT1JKI As Integer
    Public gintJOHOV As Integer
    Public gintNIDOBI As Integer
    Public gintTEIANColor As Integer
    Public gintLCNT As Integer
    Public gintLSPCNT As Integer
    Public gintSSName As Integer
    Public gintTCLSRen As Integer
    Public GintMoveWithXButtonWheel As Integer
    Public GintTiltWheel As Integer
    Public gintIdoSel As Integer
    Public gintSPv3 As Integer
    Public gintSWide As Integer
    Public gintClassMASK As Integer
    Public gintLessonMASK As Integer
    Public gintTeachMASK As Integer
    Public gintSMASK As Integer
    Public gintSEIGEN As Integer
    Public gintHiruyasumi As Integer
    Public gintOPTMAdd As Integer
    Public gintOPTMSAdd As Integer
    Public gintOPTDbl As Integer
    Public gintOPTMdbl As Integer
    Public gintOPTMC As Integer
    Public gintOPTMR As Integer
    Public gintOPTML As Integer
    Public gintOPTMT As Integer
    Public gintFRAME As Integer
    Public gintSenflg As Integer
    Public gintSenClsflg As Integer
    Public gintObiStart As Integer
    Public gintObiDay As Integer
    Public gintObiHour As Integer
    Public gintObiMax As Integer
    Public gintobiNum(16, 17) As Integer
    Public gintObiFD(6) As Integer
    Public gintObiFH(6) As Integer
    Public gstrObiFL(6) As String
    Public gintObiGD(6) As Integer
    Public gstrObiGL(6) As String

    ' View sizes and flags.
    Public SAViewFLG(6) As Integer
    Public SViewFLG As Integer
    Public TeianYSize As Integer
    Public JyugyoYSize As Integer
    Public SentakYSize As Integer
    Public gintFontRatio As Integer
    Public gintFontRatiov2 As Integer
    ''' <summary>
    ''' One As clause after a list of names gives every name that type, so all four are Integer.
    ''' </summary>
    Public MojFLGC, MojFLGR, MojFLGL, MojFLGT As Integer
    Public RyakFLGC, RyakFLGR, RyakFLGL, RyakFLGT As Integer
    Public ViewXpC, ViewXFC, ViewXpC2, ViewXFC2, ViewXpR, ViewXFR, ViewXpL, ViewXFL As Integer
    Public ViewXpT, ViewXFT, ViewXpT2, ViewXFT2, ViewXFT3, ViewXpL2, ViewYpL2, ViewXFL2, ViewYFL2 As Integer
    Public ViewXpR2, ViewYpR2, ViewXFR2, ViewYFR2, ViewXpTK, ViewXFTK, ViewXpTV, ViewXFTV As Integer
    Public ViewXpT3V, ViewXFT3V, ViewXpV, ViewXFV, ViewXpVT, ViewXFVT, ViewXpS, ViewXFS As Integer
    Public ViewYpC, ViewYFC, ViewYpC2, ViewYFC2, ViewYpR, ViewYFR, ViewYpL, ViewYFL As Integer
    Public ViewYpT, ViewYFT, ViewYpT2, ViewYFT2, ViewYpT3, ViewYFT3, ViewYpTK, ViewYFTK As Integer
    Public ViewYpTV, ViewYFTV, ViewYpT3V, ViewYFT3V, ViewYpV, ViewYFV, ViewYpVT, ViewYFVT, ViewYpS, ViewYFS As Integer
    Public ViewSXPic, ViewSYPic, ViewNFont As Integer

    ' Drawing.
    Public PBrush As Brush
    Public PPen As Pen
    Public ClsO(63) As Bitmap
    Public SinG(7) As Bitmap
    Public SinK(7) As Bitmap
    Public CURico As Icon
    Public CurBring As Cursor
    Public PictIcnDrg As Cursor
    Public PictIcnMou As Cursor
End Module
