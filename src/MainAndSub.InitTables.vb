' Sets up the program's global tables and restores saved user settings. It fills fixed lookup
' tables for weekday names, grade labels, colours and letters, and resets the class, lesson, room,
' teacher, lesson-slot and selection tables to a single blank entry. It then reads the rest of its
' state from the registry through GetSetting under the "rensaTorT" application name: school-type
' flags, view sizes and positions, font ratios, schedule-item options, print flags and band
' settings. Some entries read as zero are replaced by fallbacks and written back with SaveSetting.
' gintDay, gintHour, gstrCSVReg and gstrPrtReg must already hold their values, because the
' defaults, loops and registry section names below depend on them.
Option Strict Off
Option Explicit On

Partial Module MainAndSub


    ''' <summary>
    ''' Takes no arguments and returns nothing; all its results go into module-level globals, so any
    ''' code that reads these tables expects this routine to have run first.
    ''' </summary>
    Sub subInitTBL()
        Dim I As Integer
        Dim J As Integer
        ' Any statement that raises an error is skipped and the routine carries on, so a registry
        ' value that fails to convert leaves that global holding its earlier value rather than
        ' stopping start-up.
        On Error Resume Next

        gintKihon.Initialize()
        gintMASK.Initialize()

        TenaWK1.Initialize()
        Tenawk2.Initialize()

        TenaARI.Initialize()

        ' A shared black brush, and a pen built from it, for drawing.
        PBrush = Brushes.Black
        PPen = New Pen(PBrush)

        ' Indexes 0 to 14 run Sunday through Saturday twice and then Sunday again, so a start day
        ' plus an offset of up to 14 days can index this table directly; for example index 9 is
        ' Tuesday.
        gstrYOUBI(0) = "日曜日"
        gstrYOUBI(1) = "月曜日"
        gstrYOUBI(2) = "火曜日"
        gstrYOUBI(3) = "水曜日"
        gstrYOUBI(4) = "木曜日"
        gstrYOUBI(5) = "金曜日"
        gstrYOUBI(6) = "土曜日"
        gstrYOUBI(7) = "日曜日"
        gstrYOUBI(8) = "月曜日"
        gstrYOUBI(9) = "火曜日"
        gstrYOUBI(10) = "水曜日"
        gstrYOUBI(11) = "木曜日"
        gstrYOUBI(12) = "金曜日"
        gstrYOUBI(13) = "土曜日"
        gstrYOUBI(14) = "日曜日"

        ' Grade labels by code: 0 is empty, 1 to 6 are years one to six, 7 to 9 the three
        ' lower-secondary years, 10 to 13 upper-secondary years, 14 and 15 short-course years, 16
        ' "other", and 17 to 19 years seven to nine.
        gstrNEN(0) = "" : gstrNEN(1) = "１年" : gstrNEN(2) = "２年" : gstrNEN(3) = "３年" : gstrNEN(4) = "４年" : gstrNEN(5) = "５年" : gstrNEN(6) = "６年" : gstrNEN(7) = "中１年"
        gstrNEN(8) = "中２年" : gstrNEN(9) = "中３年" : gstrNEN(10) = "高１年" : gstrNEN(11) = "高２年" : gstrNEN(12) = "高３年" : gstrNEN(13) = "高４年"
        gstrNEN(14) = "短１年" : gstrNEN(15) = "短２年" : gstrNEN(16) = "ほか" : gstrNEN(17) = "７年" : gstrNEN(18) = "８年" : gstrNEN(19) = "９年"

        ' Colour per grade code in the same order as gstrNEN; code 0 is black (0), and codes 17 to
        ' 19 take the same colours as 7 to 9.
        glngNENColor(0) = 0

        glngNENColor(1) = RGB(0, 128, 255)
        glngNENColor(2) = RGB(255, 0, 128)
        glngNENColor(3) = RGB(0, 128, 0)

        glngNENColor(4) = RGB(128, 0, 255)
        glngNENColor(5) = RGB(255, 0, 0)
        glngNENColor(6) = RGB(0, 144, 16)

        glngNENColor(7) = RGB(0, 0, 255)
        glngNENColor(8) = RGB(192, 0, 192)
        glngNENColor(9) = RGB(0, 192, 192)

        glngNENColor(10) = RGB(128, 128, 0)
        glngNENColor(11) = RGB(0, 64, 0)
        glngNENColor(12) = RGB(192, 0, 64)
        glngNENColor(13) = RGB(0, 96, 16)

        glngNENColor(14) = RGB(255, 128, 0)
        glngNENColor(15) = RGB(0, 128, 0)
        glngNENColor(16) = RGB(128, 0, 0)

        glngNENColor(17) = RGB(0, 0, 255)
        glngNENColor(18) = RGB(192, 0, 192)
        glngNENColor(19) = RGB(0, 192, 192)

        ' A general colour table with 33 entries (0 to 32). Entries 1 to 5 match the grade
        ' colours, and index 0 is again black.
        glngColorTBL(0) = 0

        glngColorTBL(1) = RGB(0, 128, 255)
        glngColorTBL(2) = RGB(255, 0, 128)
        glngColorTBL(3) = RGB(0, 128, 0)

        glngColorTBL(4) = RGB(128, 0, 255)
        glngColorTBL(5) = RGB(255, 0, 0)
        glngColorTBL(6) = RGB(0, 64, 16)

        glngColorTBL(7) = RGB(0, 0, 255)
        glngColorTBL(8) = RGB(192, 0, 192)
        glngColorTBL(9) = RGB(0, 192, 192)

        glngColorTBL(10) = RGB(128, 128, 0)
        glngColorTBL(11) = RGB(0, 64, 0)
        glngColorTBL(12) = RGB(192, 0, 48)

        glngColorTBL(13) = RGB(0, 96, 16)

        glngColorTBL(14) = RGB(255, 128, 0)
        glngColorTBL(15) = RGB(0, 128, 0)
        glngColorTBL(16) = RGB(128, 0, 0)

        glngColorTBL(17) = RGB(0, 64, 255)
        glngColorTBL(18) = RGB(255, 0, 64)
        glngColorTBL(19) = RGB(32, 64, 0)

        glngColorTBL(20) = RGB(64, 0, 255)
        glngColorTBL(21) = RGB(64, 0, 0)
        glngColorTBL(22) = RGB(0, 128, 32)

        glngColorTBL(23) = RGB(0, 0, 64)
        glngColorTBL(24) = RGB(64, 0, 64)
        glngColorTBL(25) = RGB(0, 64, 64)

        glngColorTBL(26) = RGB(64, 64, 0)
        glngColorTBL(27) = RGB(0, 32, 0)
        glngColorTBL(28) = RGB(192, 0, 32)

        glngColorTBL(29) = RGB(0, 16, 32)
        glngColorTBL(30) = RGB(255, 64, 0)
        glngColorTBL(31) = RGB(0, 32, 0)

        glngColorTBL(32) = RGB(32, 0, 0)

        gstrGakkoFLG = "　　　　　　"
        If GetSetting("rensaTorT", "USER", "SYOU", 0) = 1 Then
            Mid(gstrGakkoFLG, 1, 1) = "小"
        End If
        If GetSetting("rensaTorT", "USER", "TYUU", 0) = 1 Then
            Mid(gstrGakkoFLG, 2, 1) = "中"
        End If
        If GetSetting("rensaTorT", "USER", "KOUK", 0) = 1 Then
            Mid(gstrGakkoFLG, 3, 1) = "高"
        End If
        If GetSetting("rensaTorT", "USER", "TANK", 0) = 1 Then
            Mid(gstrGakkoFLG, 4, 1) = "高専"
        End If
        If GetSetting("rensaTorT", "USER", "DAIG", 0) = 1 Then
            Mid(gstrGakkoFLG, 5, 1) = "大"
        End If

        ' Each master table is reset the same way: its count goes to zero, it is resized to
        ' entries 0 and 1 (discarding any earlier contents), it is initialised, and entry 0 gets
        ' empty names.
        gintClass = 0
        pC1416FLG = 0
        ReDim Class_Renamed(1)
        InitTbClass(Class_Renamed)
        Class_Renamed(0).strName = ""
        Class_Renamed(0).strName1 = ""
        Class_Renamed(0).strName2 = ""

        gintLesson = 0
        pL1416FLG = 0
        ReDim Lesson(1)
        InitTbLesson(Lesson)
        Lesson(0).strName = ""
        Lesson(0).strName1 = ""
        Lesson(0).strName2 = ""

        gintRoom = 0
        pR1416FLG = 0
        ReDim Room(1)
        ' Room is initialised with the same routine as the class table.
        InitTbClass(Room)
        Room(0).strName = ""
        Room(0).strName1 = ""
        Room(0).strName2 = ""
        ' Entry 0's intLEN depends on a mode flag: 20 when gSPFlg2 is positive, otherwise 1. The
        ' teacher table below does the same with gSPFlg, using 10 or 1.
        If gSPFlg2 > 0 Then
            Room(0).intLEN = 20
        Else
            Room(0).intLEN = 1
        End If
        gintTeach = 0
        pT1416FLG = 0
        ReDim Teach(1)
        InitTbTeach(Teach)
        Teach(0).strName = ""
        Teach(0).strName1 = ""
        Teach(0).strName2 = ""
        If gSPFlg > 0 Then
            Teach(0).intLEN = 10
        Else
            Teach(0).intLEN = 1
        End If

        gintJyugyo = 0
        ReDim JUGYO(1)
        InitTbJYUGYO(JUGYO)
        JUGYO(0).strName = ""
        JUGYO(0).strName1 = ""
        JUGYO(0).strName2 = ""

        gintSJyugyo = 0
        ReDim Sentaku(1)
        InitTbGOUDO(Sentaku)
        Sentaku(0).strName = ""
        Sentaku(0).strName1 = ""
        Sentaku(0).strName2 = ""

        ' The remaining work tables start with two entries (0 and 1), and the four "2020" tables
        ' have both entries initialised in the loop below.
        ReDim NOKORI(1)
        ReDim InClass2020(1)
        ReDim InRoom2020(1)
        ReDim InLesson2020(1)
        ReDim InTeach2020(1)

        For I = 0 To 1
            InClass2020(I).Initialize()
            InRoom2020(I).Initialize()
            InLesson2020(I).Initialize()
            InTeach2020(I).Initialize()
        Next
        ' Each Itte array gets 11 entries (0 to 10), and each entry is initialised before use.
        ReDim ItteK(10)
        ReDim ItteO(10)
        ReDim ItteC(10)
        ReDim ItteC1(10)

        ReDim ItteR(10)
        ReDim ItteR1(10)

        ReDim ItteL(10)
        ReDim ItteL1(10)

        ReDim ItteT(10)
        ReDim ItteT1(10)

        ReDim ItteJ(10)

        ReDim ItteS(10)

        For I = 0 To 10
            ItteK(I).Initialize()
            ItteO(I).Initialize()

            ItteC(I).Initialize()
            ItteC1(I).Initialize()
            ItteR(I).Initialize()
            ItteR1(I).Initialize()
            ItteL(I).Initialize()
            ItteL1(I).Initialize()
            ItteT(I).Initialize()
            ItteT1(I).Initialize()


            ItteJ(I).Initialize()
            ItteS(I).Initialize()

        Next

        ' ReDim without Preserve replaces ItteJ with 51 fresh entries (0 to 50), so each one is
        ' initialised again in the loop below.
        ReDim ItteJ(50)

        For I = 0 To 50
            ItteJ(I).Initialize()
        Next

        ReDim TenatblV(2)

        ' Limits for the Itte arrays. They are set apart from the current array sizes: 50 for K
        ' and O, 400 for C, R and L, 600 for T, 500 for S and 2500 for J.
        ItteKMAX = 50
        ItteOMAX = 50

        ItteCMAX = 400
        ItteRMAX = 400
        ItteLMAX = 400
        ItteTMAX = 600
        ItteSMAX = 500
        ItteJMAX = 2500
        ' Full-width letter per number: 1 to 25 give A to Y, and both 0 and 26 give Z.
        gstrNumABC(0) = "Ｚ"
        gstrNumABC(1) = "Ａ"
        gstrNumABC(2) = "Ｂ"
        gstrNumABC(3) = "Ｃ"
        gstrNumABC(4) = "Ｄ"
        gstrNumABC(5) = "Ｅ"
        gstrNumABC(6) = "Ｆ"
        gstrNumABC(7) = "Ｇ"
        gstrNumABC(8) = "Ｈ"
        gstrNumABC(9) = "Ｉ"
        gstrNumABC(10) = "Ｊ"
        gstrNumABC(11) = "Ｋ"
        gstrNumABC(12) = "Ｌ"
        gstrNumABC(13) = "Ｍ"
        gstrNumABC(14) = "Ｎ"
        gstrNumABC(15) = "Ｏ"
        gstrNumABC(16) = "Ｐ"
        gstrNumABC(17) = "Ｑ"
        gstrNumABC(18) = "Ｒ"
        gstrNumABC(19) = "Ｓ"
        gstrNumABC(20) = "Ｔ"
        gstrNumABC(21) = "Ｕ"
        gstrNumABC(22) = "Ｖ"
        gstrNumABC(23) = "Ｗ"
        gstrNumABC(24) = "Ｘ"
        gstrNumABC(25) = "Ｙ"
        gstrNumABC(26) = "Ｚ"
        ' Run-state flags start cleared, and TenaFLG starts at 1.
        gflgDO = 0
        gintCHUDAN = 0
        gintUpdateFlg = 0
        TenaFLG = 1

        ' Saved window sizes and positions are read from the SIZE section, with 0 when a key is
        ' absent.
        ViewXpC = GetSetting("rensaTorT", "SIZE", "ViewXpC", 0)
        ViewXFC = GetSetting("rensaTorT", "SIZE", "ViewXFC", 0)
        ViewXpC2 = GetSetting("rensaTorT", "SIZE", "ViewXpC2", 0)
        ViewXFC2 = GetSetting("rensaTorT", "SIZE", "ViewXFC2", 0)

        ViewXpR = GetSetting("rensaTorT", "SIZE", "ViewXpR", 0)
        ViewXFR = GetSetting("rensaTorT", "SIZE", "ViewXFR", 0)

        ViewXpL = GetSetting("rensaTorT", "SIZE", "ViewXpL", 0)
        ViewXFL = GetSetting("rensaTorT", "SIZE", "ViewXFL", 0)

        ViewXpT = GetSetting("rensaTorT", "SIZE", "ViewXpT", 0)
        ViewXFT = GetSetting("rensaTorT", "SIZE", "ViewXFT", 0)
        ViewXpT2 = GetSetting("rensaTorT", "SIZE", "ViewXpT2", 0)
        ViewXFT2 = GetSetting("rensaTorT", "SIZE", "ViewXFT2", 0)
        ' ViewXFT3 falls back to ViewXFT when its key is missing. If the stored value is 0, it is
        ' set to ViewXFT and that value is saved, so later runs read a nonzero value once ViewXFT
        ' is nonzero.
        ViewXFT3 = GetSetting("rensaTorT", "SIZE", "ViewXFT3", ViewXFT)

        ViewXpL2 = GetSetting("rensaTorT", "SIZE", "ViewXpL2", 0)
        ViewYpL2 = GetSetting("rensaTorT", "SIZE", "ViewYpL2", 0)
        ViewXFL2 = GetSetting("rensaTorT", "SIZE", "ViewXFL2", 0)
        ViewYFL2 = GetSetting("rensaTorT", "SIZE", "ViewYFL2", 0)

        ViewXpR2 = GetSetting("rensaTorT", "SIZE", "ViewXpR2", 0)
        ViewYpR2 = GetSetting("rensaTorT", "SIZE", "ViewYpR2", 0)
        ViewXFR2 = GetSetting("rensaTorT", "SIZE", "ViewXFR2", 0)
        ViewYFR2 = GetSetting("rensaTorT", "SIZE", "ViewYFR2", 0)

        If ViewXFT3 = 0 Then
            ViewXFT3 = ViewXFT
            SaveSetting("rensaTorT", "SIZE", "ViewXFT3", ViewXFT)
        End If

        ViewXpTK = GetSetting("rensaTorT", "SIZE", "ViewXpTK", 0)
        ViewXFTK = GetSetting("rensaTorT", "SIZE", "ViewXFTK", 0)

        ' Note the key mapping: ViewXpTV and ViewXFTV are read from the keys ending in "TV3",
        ' while ViewXpT3V is read from key "ViewXpTV". Any change to these names must keep the
        ' reads and the SaveSetting calls below matched.
        ViewXpTV = GetSetting("rensaTorT", "SIZE", "ViewXpTV3", ViewXpTV)
        ViewXFTV = GetSetting("rensaTorT", "SIZE", "ViewXFTV3", ViewXFTV)
        ViewXpT3V = GetSetting("rensaTorT", "SIZE", "ViewXpTV", gintDay * 200)

        If ViewXpTV = 0 Then
            ViewXpTV = ViewXpTV
            SaveSetting("rensaTorT", "SIZE", "ViewXpTV3", ViewXpTV)
        End If
        If ViewXFTV = 0 Then
            ViewXFTV = ViewXFTV
            SaveSetting("rensaTorT", "SIZE", "ViewXFTV3", ViewXFTV)
        End If
        ' A stored zero is replaced by gintDay * 200 and saved. For example, with gintDay = 6 this
        ' stores 1200.
        If ViewXpT3V = 0 Then
            ViewXpT3V = gintDay * 200
            SaveSetting("rensaTorT", "SIZE", "ViewXpTV", gintDay * 200)
        End If
        ViewXFT3V = GetSetting("rensaTorT", "SIZE", "ViewXFTV", 0)

        ViewXpV = GetSetting("rensaTorT", "SIZE", "ViewXpV", 0)
        ViewXFV = GetSetting("rensaTorT", "SIZE", "ViewXFV", 0)

        ViewXpVT = GetSetting("rensaTorT", "SIZE", "ViewXpVT", 0)
        ViewXFVT = GetSetting("rensaTorT", "SIZE", "ViewXFVT", 0)

        ViewXpS = GetSetting("rensaTorT", "SIZE", "ViewXpS", 0)
        ViewXFS = GetSetting("rensaTorT", "SIZE", "ViewXFS", 0)

        ViewYpC = GetSetting("rensaTorT", "SIZE", "ViewYpC", 0)
        ViewYFC = GetSetting("rensaTorT", "SIZE", "ViewYFC", 0)
        ViewYpC2 = GetSetting("rensaTorT", "SIZE", "ViewYpC2", 0)
        ViewYFC2 = GetSetting("rensaTorT", "SIZE", "ViewYFC2", 0)

        ViewYpR = GetSetting("rensaTorT", "SIZE", "ViewYpR", 0)
        ViewYFR = GetSetting("rensaTorT", "SIZE", "ViewYFR", 0)

        ViewYpL = GetSetting("rensaTorT", "SIZE", "ViewYpL", 0)
        ViewYFL = GetSetting("rensaTorT", "SIZE", "ViewYFL", 0)

        ViewYpT = GetSetting("rensaTorT", "SIZE", "ViewYpT", 0)
        ViewYFT = GetSetting("rensaTorT", "SIZE", "ViewYFT", 0)
        ViewYpT2 = GetSetting("rensaTorT", "SIZE", "ViewYpT2", 0)
        ViewYFT2 = GetSetting("rensaTorT", "SIZE", "ViewYFT2", 0)
        ' The "3" variants default to the matching base value, and a stored zero is replaced by
        ' the base value and saved back, the same way ViewXFT3 is handled above.
        ViewYpT3 = GetSetting("rensaTorT", "SIZE", "ViewYpT3", ViewYpT)
        ViewYFT3 = GetSetting("rensaTorT", "SIZE", "ViewYFT3", ViewYFT)

        If ViewYpT3 = 0 Then
            ViewYpT3 = ViewYpT
            SaveSetting("rensaTorT", "SIZE", "ViewYpT3", ViewYpT)
        End If
        If ViewYFT3 = 0 Then
            ViewYFT3 = ViewYFT
            SaveSetting("rensaTorT", "SIZE", "ViewYFT3", ViewYFT)
        End If


        ViewYpTK = GetSetting("rensaTorT", "SIZE", "ViewYpTK", 0)
        ViewYFTK = GetSetting("rensaTorT", "SIZE", "ViewYFTK", 0)

        ViewYpTV = GetSetting("rensaTorT", "SIZE", "ViewYpTV", 0)
        ViewYFTV = GetSetting("rensaTorT", "SIZE", "ViewYFTV", 0)
        ViewYpT3V = GetSetting("rensaTorT", "SIZE", "ViewYpT3V", ViewYpTV)
        ViewYFT3V = GetSetting("rensaTorT", "SIZE", "ViewYFT3V", ViewYFTV)

        If ViewYpT3V = 0 Then
            ViewYpT3V = ViewYpTV
            SaveSetting("rensaTorT", "SIZE", "ViewYpT3V", ViewYpTV)
        End If
        If ViewYFT3V = 0 Then
            ViewYFT3V = ViewYFTV
            SaveSetting("rensaTorT", "SIZE", "ViewYFT3V", ViewYFTV)
        End If

        ViewYpV = GetSetting("rensaTorT", "SIZE", "ViewYpV", 0)
        ViewYFV = GetSetting("rensaTorT", "SIZE", "ViewYFV", 0)
        ViewYpVT = GetSetting("rensaTorT", "SIZE", "ViewYpVT", 0)
        ViewYFVT = GetSetting("rensaTorT", "SIZE", "ViewYFVT", 0)

        ViewYpS = GetSetting("rensaTorT", "SIZE", "ViewYpS", 0)
        ViewYFS = GetSetting("rensaTorT", "SIZE", "ViewYFS", 0)

        ' Built-in defaults apply when a key is missing: 3980 and 2720 for the picture size and 6
        ' for the font setting. SViewFLG comes from the OPTION section instead of SIZE.
        ViewSXPic = GetSetting("rensaTorT", "SIZE", "ViewSXPic", 3980)
        ViewSYPic = GetSetting("rensaTorT", "SIZE", "ViewSYPic", 2720)
        ViewNFont = GetSetting("rensaTorT", "SIZE", "ViewNFont", 6)
        SViewFLG = GetSetting("rensaTorT", "OPTION", "SVIEWFLG", 0)

        ' Both font ratios default to 10 when no value has been saved.
        gintFontRatio = GetSetting("rensaTorT", "SIZE", "FontRatio", 10)
        gintFontRatiov2 = GetSetting("rensaTorT", "SIZE", "FontRatiov2", 10)

        ' The Moj flags always start at 0 on each run, whereas the matching Ryak flags are
        ' restored from the registry.
        MojFLGC = 0
        MojFLGR = 0
        MojFLGL = 0
        MojFLGT = 0
        RyakFLGC = GetSetting("rensaTorT", "SIZE", "RyakFLGC", 0)
        RyakFLGR = GetSetting("rensaTorT", "SIZE", "RyakFLGR", 0)
        RyakFLGL = GetSetting("rensaTorT", "SIZE", "RyakFLGL", 0)
        RyakFLGT = GetSetting("rensaTorT", "SIZE", "RyakFLGT", 0)

        GstrNameOfHelpP = GetSetting("rensaTorT", "USER", "NameOfHelp", "")

        ' Popup indices and cut flags for every table start cleared, so nothing is pending when
        ' the program begins.
        popCINDEX = 0
        popRINDEX = 0
        popLINDEX = 0
        popTINDEX = 0
        popJINDEX = 0
        popSINDEX = 0

        popSAINDEX = 0
        popSENNO = 0

        cutCFLG = 0
        cutRFLG = 0
        cutLFLG = 0
        cutTFLG = 0
        cutJFLG = 0

        cutSFLG = 0
        cutSAFLG = 0

        ' -1 is the starting value for gintNOKORISJ, set apart from the zero used for the other
        ' counters.
        gintNOKORISJ = -1

        ' User-facing messages: a printer error asking the user to clear it and retry,
        ' confirmation that file output has finished, and a file-processing error that stops
        ' output.
        printErr = "印刷の際にプリンタでエラーが発生しました。エラーを解除してから再試行してください"
        printEnd = "ファイルへの出力が終了しました"
        printErr2 = "ファイルの処理でエラーが発生しました。出力を中止します"

        ' Reads 18 order values from the section "GAKUJI" plus gstrCSVReg, keyed "1" to "18". Each
        ' positive value sets FLG to 1 and adds one to the count kept in entry 0's iNum; zero or a
        ' negative value clears both FLG and iJUN.
        gintGakujiOpt(0).iNum = 0
        For I = 1 To 18
            gintGakujiOpt(I).iJUN = GetSetting("rensaTorT", "GAKUJI" + gstrCSVReg, Trim(CStr(I)), "0")
            If gintGakujiOpt(I).iJUN > 0 Then
                gintGakujiOpt(I).FLG = 1
                gintGakujiOpt(0).iNum = gintGakujiOpt(0).iNum + 1
            Else
                gintGakujiOpt(I).FLG = 0
                gintGakujiOpt(I).iJUN = 0
            End If
        Next
        ' When no item is enabled, a default set is used: items 1 and 3 to 8 are given orders 1 to
        ' 7 and the count is set to 7. Item 2 and items 9 to 18 stay off.
        If gintGakujiOpt(0).iNum = 0 Then
            gintGakujiOpt(0).iNum = 7
            gintGakujiOpt(1).iJUN = 1
            gintGakujiOpt(1).FLG = 1
            gintGakujiOpt(3).iJUN = 2
            gintGakujiOpt(3).FLG = 1
            gintGakujiOpt(4).iJUN = 3
            gintGakujiOpt(4).FLG = 1
            gintGakujiOpt(5).iJUN = 4
            gintGakujiOpt(5).FLG = 1
            gintGakujiOpt(6).iJUN = 5
            gintGakujiOpt(6).FLG = 1
            gintGakujiOpt(7).iJUN = 6
            gintGakujiOpt(7).FLG = 1
            gintGakujiOpt(8).iJUN = 7
            gintGakujiOpt(8).FLG = 1
        End If
        ' Entry 0's FLG holds the RENZOKU option, separate from the per-item flags in entries 1 to
        ' 18.
        gintGakujiOpt(0).FLG = GetSetting("rensaTorT", "GAKUJI" + gstrCSVReg, "RENZOKU", "0")

        ' Print flags come from a section whose name includes gstrPrtReg, so each value of
        ' gstrPrtReg keeps its own saved print settings.
        gintFRAME = GetSetting("rensaTorT", "Print" + gstrPrtReg, "FRAME", 0)
        gintSenflg = GetSetting("rensaTorT", "Print" + gstrPrtReg, "Senflg", 0)
        gintSenClsflg = GetSetting("rensaTorT", "Print" + gstrPrtReg, "SenClsflg", 0)

        ' Band settings have the defaults 1 (start), 5 (day) and 6 (hour) when nothing has been
        ' saved.
        gintObiStart = GetSetting("rensaTorT", "OBI", "Start", 1)
        gintObiDay = GetSetting("rensaTorT", "OBI", "Day", 5)
        gintObiHour = GetSetting("rensaTorT", "OBI", "Hour", 6)

        ' Numbers, in order, each day/hour cell whose gintKihon.iNM is positive, going across the
        ' hours of each day before moving to the next day. For example, with 2 days of 3 hours and
        ' positive cells (1,1), (1,3) and (2,2), these get 1, 2 and 3, and gintObiMax ends at 3.
        ' Cells that are not positive are left unchanged in gintobiNum.
        gintObiMax = 0
        For I = 1 To gintDay
            For J = 1 To gintHour
                If gintKihon.iNM(I, J) > 0 Then
                    gintObiMax = gintObiMax + 1
                    gintobiNum(I, J) = gintObiMax
                End If
            Next
        Next

        ' Six saved band slots are read, each with a day (FD), an hour (FH) and a text (FJ). Slots
        ' that have not been saved get 0, 0 and an empty string.
        gintObiFD(1) = GetSetting("rensaTorT", "OBI", "FD1", 0)
        gintObiFH(1) = GetSetting("rensaTorT", "OBI", "FH1", 0)
        gstrObiFL(1) = GetSetting("rensaTorT", "OBI", "FJ1", "")
        gintObiFD(2) = GetSetting("rensaTorT", "OBI", "FD2", 0)
        gintObiFH(2) = GetSetting("rensaTorT", "OBI", "FH2", 0)
        gstrObiFL(2) = GetSetting("rensaTorT", "OBI", "FJ2", "")
        gintObiFD(3) = GetSetting("rensaTorT", "OBI", "FD3", 0)
        gintObiFH(3) = GetSetting("rensaTorT", "OBI", "FH3", 0)
        gstrObiFL(3) = GetSetting("rensaTorT", "OBI", "FJ3", "")
        gintObiFD(4) = GetSetting("rensaTorT", "OBI", "FD4", 0)
        gintObiFH(4) = GetSetting("rensaTorT", "OBI", "FH4", 0)
        gstrObiFL(4) = GetSetting("rensaTorT", "OBI", "FJ4", "")
        gintObiFD(5) = GetSetting("rensaTorT", "OBI", "FD5", 0)
        gintObiFH(5) = GetSetting("rensaTorT", "OBI", "FH5", 0)
        gstrObiFL(5) = GetSetting("rensaTorT", "OBI", "FJ5", "")

        gintObiFD(6) = GetSetting("rensaTorT", "OBI", "FD6", 0)
        gintObiFH(6) = GetSetting("rensaTorT", "OBI", "FH6", 0)
        gstrObiFL(6) = GetSetting("rensaTorT", "OBI", "FJ6", "")

        ' Six more saved slots, each with a day (GD) and a text (GJ) but no hour.
        gintObiGD(1) = GetSetting("rensaTorT", "OBI", "GD1", 0)
        gstrObiGL(1) = GetSetting("rensaTorT", "OBI", "GJ1", "")
        gintObiGD(2) = GetSetting("rensaTorT", "OBI", "GD2", 0)
        gstrObiGL(2) = GetSetting("rensaTorT", "OBI", "GJ2", "")
        gintObiGD(3) = GetSetting("rensaTorT", "OBI", "GD3", 0)
        gstrObiGL(3) = GetSetting("rensaTorT", "OBI", "GJ3", "")
        gintObiGD(4) = GetSetting("rensaTorT", "OBI", "GD4", 0)
        gstrObiGL(4) = GetSetting("rensaTorT", "OBI", "GJ4", "")
        gintObiGD(5) = GetSetting("rensaTorT", "OBI", "GD5", 0)
        gstrObiGL(5) = GetSetting("rensaTorT", "OBI", "GJ5", "")
        gintObiGD(6) = GetSetting("rensaTorT", "OBI", "GD6", 0)
        gstrObiGL(6) = GetSetting("rensaTorT", "OBI", "GJ6", "")

        ' The icon resource is drawn onto a bitmap the size of the default cursor, and a cursor is
        ' created from that bitmap's icon handle and stored in CurBring.
        CURico = My.Resources._2004point3

        Dim bmp As New Bitmap(Cursors.Default.Size.Width, Cursors.Default.Size.Height)
        '変換したいIconをBitmapのGraphicsに描画する
        Graphics.FromImage(bmp).DrawImage(
            CURico.ToBitmap(),
            0,
            0,
            Cursors.Default.Size.Width,
            Cursors.Default.Size.Height
        )
        'CurBringにBitmapからCursorを作成して代入する
        CurBring = New Cursor(bmp.GetHicon())


    End Sub

End Module
