' Chooses a file path for the caller, either silently as a scratch file kept across runs or by
' showing one of MainForm's two shared file dialogs, set up per request code. When
' Printing.GBolTextFile is not True, the path stored in the registry is reused if that file still
' exists, a new temp file is made otherwise, and the path is returned without any dialog.
' Otherwise intSEL picks the title, filters and default extension. Codes 0 to 14 other than 11
' show the open dialog, while 11 and the negative codes show the save dialog. After a choice both
' dialogs hold the same FileName, and that name is also passed on to fill Define.gstrGetPath and
' Define.gstrGetFile.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Module MainAndSub

    ''' <summary>
    ''' Returns the chosen full path, or "" when the user cancels, when intSEL matches no case, or
    ''' when any exception is raised. strFilename is only read: it seeds the dialogs' FileName and,
    ''' for some save codes, the starting folder and format.
    ''' </summary>
    Public Function fstrGetPathName(ByVal intSEL As Integer, ByRef strFilename As String) As String

        ' Any value other than True takes the no-dialog branch, so intSEL and strFilename are
        ' ignored there.
        If Printing.GBolTextFile <> True Then
            ' Reads the scratch path kept from an earlier call under section OPTION, key TEMPPATH,
            ' with "" as the default on first use.
            Printing.TempFileN = GetSetting("rensaTorT", "OPTION", "TEMPPATH", "")

            ' A new scratch file is needed both on first use (empty setting) and when the stored
            ' file has been deleted since. Otherwise the same file is reused on every call.
            If Printing.TempFileN = "" OrElse File.Exists(Printing.TempFileN) = False Then
                ' GetTempFileName creates a zero-byte file with a unique name in the user's temp
                ' folder and returns its full path, so the file exists at once.
                Printing.TempFileN = System.IO.Path.GetTempFileName()
                ' Fallback for an empty or "0" result: a randomly named file inside a fixed
                ' subfolder of the temp folder.
                If Printing.TempFileN = "" OrElse Printing.TempFileN = "0" Then
                    Printing.TempFileN = System.IO.Path.GetTempPath & "Welsano\"
                    ' CreateDirectory does nothing if the folder is already there, so repeated
                    ' fallbacks don't fail on it.
                    Directory.CreateDirectory(Printing.TempFileN)
                    Printing.TempFileN = Printing.TempFileN & System.IO.Path.GetRandomFileName()
                    ' The empty file is created and its handle closed right away, so the
                    ' File.Exists test on later calls finds it and the file is not left open.
                    File.CreateText(Printing.TempFileN).Close()
                End If
            End If

            ' Written back on every call, even when unchanged, so the registry always names the
            ' file that was just returned.
            SaveSetting("rensaTorT", "OPTION", "TEMPPATH", Printing.TempFileN)

            ' Returns before the dialog code and the Try block, so Define.gstrGetPath and
            ' Define.gstrGetFile keep whatever values they had before.
            fstrGetPathName = Printing.TempFileN
            Exit Function
        End If

        ' Cleared first so that cancel, an unmatched intSEL, or an error part-way all leave ""
        ' unless a case assigns a path.
        fstrGetPathName = "" : Define.gstrGetPath = "" : Define.gstrGetFile = ""

        Try
            ' Both dialogs are long-lived members of the form. Any property a case doesn't set
            ' (FilterIndex, InitialDirectory, DefaultExt) keeps the value left by an earlier call.
            With MainForm.Instance
                Select Case intSEL

                    ' Code 0: any file type, and the file must already exist.
                    Case 0
                        .CmnDialogOpen.Title = "ファイルを指定"
                        .CmnDialogSave.Title = "ファイルを指定"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ""
                        .CmnDialogSave.DefaultExt = ""
                        .CmnDialogOpen.Filter = "すべてのファイル (*.*)|*.*"
                        .CmnDialogSave.Filter = "すべてのファイル (*.*)|*.*"
                        ' With these checks the open dialog refuses names of files or folders that
                        ' don't exist, so an OK result always names an existing file.
                        .CmnDialogOpen.CheckFileExists = True
                        .CmnDialogOpen.CheckPathExists = True
                        .CmnDialogOpen.ShowReadOnly = False
                        ' Any result other than Cancel counts as a choice. The save dialog is
                        ' given the same name so a later save starts from the file just opened.
                        If .CmnDialogOpen.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code 1: opens an existing file in the older .idd format only.
                    Case 1
                        .CmnDialogOpen.Title = "古いバージョンの時間割データファイルを指定してください"
                        .CmnDialogSave.Title = "古いバージョンの時間割データファイルを指定してください"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".idd"
                        .CmnDialogSave.DefaultExt = ".idd"
                        .CmnDialogOpen.Filter = "以前の時間割データ (*.idd)|*.idd"
                        .CmnDialogSave.Filter = "以前の時間割データ (*.idd)|*.idd"
                        .CmnDialogOpen.CheckFileExists = True
                        .CmnDialogOpen.CheckPathExists = True
                        .CmnDialogOpen.ShowReadOnly = False
                        If .CmnDialogOpen.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName
                    ' Code 2: opens an existing .idex or .ide file. Which of the two entries is
                    ' preselected depends on the FilterIndex left by earlier calls.
                    Case 2
                        .CmnDialogOpen.Title = "時間割データファイル名を指定（入力）"
                        .CmnDialogSave.Title = "時間割データファイル名を指定（入力）"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".ide"
                        .CmnDialogSave.DefaultExt = ".ide"
                        .CmnDialogOpen.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                        .CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                        .CmnDialogOpen.CheckFileExists = True
                        .CmnDialogOpen.CheckPathExists = True
                        .CmnDialogOpen.ShowReadOnly = False
                        If .CmnDialogOpen.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName
                    ' Code 3: the first filter entry combines both current extensions, and a later
                    ' entry adds .idd, so one dialog can open every timetable format.
                    Case 3
                        .CmnDialogOpen.Title = "時間割データファイル名を指定（入力）"
                        .CmnDialogSave.Title = "時間割データファイル名を指定（入力）"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".ide"
                        .CmnDialogSave.DefaultExt = ".ide"
                        .CmnDialogOpen.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide|以前の時間割データ (*.idd)|*.idd"
                        .CmnDialogSave.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide|以前の時間割データ (*.idd)|*.idd"
                        .CmnDialogOpen.CheckFileExists = True
                        .CmnDialogOpen.CheckPathExists = True
                        .CmnDialogOpen.ShowReadOnly = False
                        If .CmnDialogOpen.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code 4: opens an existing .idx setup file, with plain text and all-files
                    ' entries as alternatives.
                    Case 4
                        .CmnDialogOpen.Title = "授業の簡単設定データファイル名を指定（入力）"
                        .CmnDialogSave.Title = "授業の簡単設定データファイル名を指定（入力）"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.Filter = "授業簡単設定データ (*.idx)|*.idx|テキストデータ (*.txt)|*.txt|すべてのファイル (*.*)|*.*"
                        .CmnDialogSave.Filter = "授業簡単設定データ (*.idx)|*.idx|テキストデータ (*.txt)|*.txt|すべてのファイル (*.*)|*.*"
                        .CmnDialogOpen.DefaultExt = ".idx"
                        .CmnDialogSave.DefaultExt = ".idx"
                        .CmnDialogOpen.CheckFileExists = True
                        .CmnDialogOpen.CheckPathExists = True
                        .CmnDialogOpen.ShowReadOnly = False
                        If .CmnDialogOpen.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code 8: the open dialog is shown with both existence checks off, so a typed
                    ' name for a file that doesn't exist yet is returned unchecked.
                    Case 8
                        .CmnDialogOpen.Title = "テキスト（CSV形式）ファイル名を指定（入力）"
                        .CmnDialogSave.Title = "テキスト（CSV形式）ファイル名を指定（入力）"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".txt"
                        .CmnDialogSave.DefaultExt = ".txt"
                        ' FilterIndex is 1-based; 1 selects the first entry, *.txt.
                        .CmnDialogSave.FilterIndex = 1
                        .CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv"
                        .CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                        .CmnDialogOpen.CheckFileExists = False
                        .CmnDialogOpen.CheckPathExists = False
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogSave.OverwritePrompt = True
                        If .CmnDialogOpen.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code 9: in the open dialog .dat and .txt share one filter entry, while the
                    ' save dialog lists them separately with an all-files entry added.
                    Case 9
                        .CmnDialogOpen.Title = "教室テキストデータファイル名を指定（入力）"
                        .CmnDialogSave.Title = "教室テキストデータファイル名を指定（入力）"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".dat"
                        .CmnDialogSave.DefaultExt = ".dat"
                        .CmnDialogOpen.Filter = "教室テキストデータ (*.dat;*.txt)|*.dat;*.txt|CSV形式データ (*.csv)|*.csv"
                        .CmnDialogSave.Filter = "教室テキストデータ (*.dat)|*.dat|テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"

                        .CmnDialogOpen.CheckFileExists = False
                        .CmnDialogOpen.CheckPathExists = False
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogSave.OverwritePrompt = True
                        If .CmnDialogOpen.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code 10: same pattern as code 8, with .dat and all-files entries added to
                    ' the open filter.
                    Case 10
                        .CmnDialogOpen.Title = "先生順テキストデータファイル名を指定（入力）"
                        .CmnDialogSave.Title = "先生順テキストデータファイル名を指定（入力）"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".txt"
                        .CmnDialogSave.DefaultExt = ".txt"
                        .CmnDialogSave.FilterIndex = 1
                        .CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|教室テキストデータ (*.dat)|*.dat|すべてのファイル (*.*)|*.*"
                        .CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|教室テキストデータ (*.dat)|*.dat|すべてのファイル (*.*)|*.*"
                        .CmnDialogOpen.CheckFileExists = False
                        .CmnDialogOpen.CheckPathExists = False
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogSave.OverwritePrompt = True
                        If .CmnDialogOpen.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code 11: only the save dialog is shown, so only it gets the .bmp filter and
                    ' extension; the open dialog just receives the final name.
                    Case 11
                        .CmnDialogOpen.Title = "保存する画像ファイル名を指定（入力）"
                        .CmnDialogSave.Title = "保存する画像ファイル名を指定（入力）"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogSave.DefaultExt = ".bmp"
                        .CmnDialogSave.Filter = "Bitmap形式画像ファイル (*.bmp)|*.bmp"
                        .CmnDialogOpen.CheckFileExists = False
                        .CmnDialogOpen.CheckPathExists = False
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogSave.OverwritePrompt = True
                        ' The reverse of the open cases: the save dialog's choice is copied into
                        ' the open dialog, whose FileName is what gets returned and then split
                        ' below.
                        If .CmnDialogSave.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogOpen.FileName = .CmnDialogSave.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code 13: opens an existing .idex or .ide file to combine; the save dialog is
                    ' only given the .ide filter.
                    Case 13
                        .CmnDialogOpen.Title = "結合する時間割データファイル名を指定（入力）"
                        .CmnDialogSave.Title = "結合する時間割データファイル名を指定（入力）"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".ide"
                        .CmnDialogSave.DefaultExt = ".ide"
                        .CmnDialogOpen.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                        .CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"
                        .CmnDialogOpen.CheckFileExists = True
                        .CmnDialogOpen.CheckPathExists = True
                        .CmnDialogOpen.ShowReadOnly = False
                        If .CmnDialogOpen.ShowDialog() = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName
                    ' Code 14: like code 13, but no DefaultExt is set, so both dialogs keep the
                    ' extension left by the previous call.
                    Case 14
                        .CmnDialogOpen.Title = "連結する時間割データファイル名を指定（入力）"
                        .CmnDialogSave.Title = "連結する時間割データファイル名を指定（入力）"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename

                        .CmnDialogOpen.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                        .CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"
                        .CmnDialogOpen.CheckFileExists = True
                        .CmnDialogOpen.CheckPathExists = True
                        .CmnDialogOpen.ShowReadOnly = False
                        If .CmnDialogOpen.ShowDialog() = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogSave.FileName = .CmnDialogOpen.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code -2: save a timetable file, starting in strFilename's folder and
                    ' preselecting the format of its extension.
                    Case -2

                        .CmnDialogOpen.Title = "出力先のファイル名を指定"
                        .CmnDialogSave.Title = "出力先のファイル名を指定"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        ' InitialDirectory changes only when strFilename has a folder part that
                        ' exists. For a bare "a.ide", GetDirectoryName gives "" and
                        ' Directory.Exists("") is False, so the folder from an earlier call stays.
                        If strFilename <> "" AndAlso Directory.Exists(IO.Path.GetDirectoryName(strFilename)) Then .CmnDialogSave.InitialDirectory = IO.Path.GetDirectoryName(strFilename)
                        If strFilename <> "" AndAlso Directory.Exists(IO.Path.GetDirectoryName(strFilename)) Then .CmnDialogOpen.InitialDirectory = IO.Path.GetDirectoryName(strFilename)
                        .CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                        ' Example: "C:\data\a.ide" gives ".ide", so DefaultExt becomes ".ide" and
                        ' FilterIndex 2 selects the *.ide entry. "", "a.idex" or "A.IDE" take the
                        ' Else branch (*.idex), since the comparison is case-sensitive.
                        If strFilename IsNot Nothing AndAlso strFilename <> "" AndAlso IO.Path.GetExtension(strFilename) = ".ide" Then
                            .CmnDialogSave.DefaultExt = IO.Path.GetExtension(strFilename)
                            .CmnDialogSave.FilterIndex = 2
                        Else
                            .CmnDialogSave.DefaultExt = ".idex"
                            .CmnDialogSave.FilterIndex = 1
                        End If
                        .CmnDialogOpen.CheckFileExists = False
                        .CmnDialogOpen.CheckPathExists = False
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogSave.OverwritePrompt = True
                        ' The save dialog rejects names in folders that don't exist, and
                        ' OverwritePrompt asks before replacing an existing file.
                        .CmnDialogSave.CheckPathExists = True
                        If .CmnDialogSave.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogOpen.FileName = .CmnDialogSave.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code -20: like -2, but the save filter is cut to the single format of
                    ' strFilename, so the user cannot switch between .ide and .idex.
                    Case -20
                        .CmnDialogOpen.Title = "出力先のファイル名を指定"
                        .CmnDialogSave.Title = "出力先のファイル名を指定"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename

                        If strFilename <> "" AndAlso Directory.Exists(IO.Path.GetDirectoryName(strFilename)) Then .CmnDialogSave.InitialDirectory = IO.Path.GetDirectoryName(strFilename)
                        If strFilename <> "" AndAlso Directory.Exists(IO.Path.GetDirectoryName(strFilename)) Then .CmnDialogOpen.InitialDirectory = IO.Path.GetDirectoryName(strFilename)

                        .CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                        ' Example: "x.ide" leaves only the *.ide entry with DefaultExt ".ide"; any
                        ' other name, or "", leaves only *.idex. Either way FilterIndex 1 is the
                        ' only entry.
                        If strFilename IsNot Nothing AndAlso strFilename <> "" AndAlso IO.Path.GetExtension(strFilename) = ".ide" Then
                            .CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"
                            .CmnDialogSave.DefaultExt = ".ide"
                            .CmnDialogSave.FilterIndex = 1
                        Else
                            .CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex"
                            .CmnDialogSave.DefaultExt = ".idex"
                            .CmnDialogSave.FilterIndex = 1
                        End If

                        .CmnDialogOpen.CheckFileExists = False
                        .CmnDialogOpen.CheckPathExists = False
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogSave.OverwritePrompt = True
                        .CmnDialogSave.CheckPathExists = True
                        If .CmnDialogSave.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogOpen.FileName = .CmnDialogSave.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code -4: save an .idx setup file; the open dialog is set up the same way but
                    ' only the save dialog is shown.
                    Case -4
                        .CmnDialogOpen.Title = "出力先のファイル名を指定"
                        .CmnDialogSave.Title = "出力先のファイル名を指定"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.Filter = "授業簡単設定データ (*.idx)|*.idx"
                        .CmnDialogSave.Filter = "授業簡単設定データ (*.idx)|*.idx"
                        .CmnDialogOpen.DefaultExt = ".idx"
                        .CmnDialogSave.DefaultExt = ".idx"
                        .CmnDialogOpen.CheckFileExists = True
                        .CmnDialogOpen.CheckPathExists = True
                        .CmnDialogOpen.ShowReadOnly = False

                        .CmnDialogSave.OverwritePrompt = True
                        If .CmnDialogSave.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogOpen.FileName = .CmnDialogSave.FileName : fstrGetPathName = .CmnDialogOpen.FileName

                    ' Code -8: save a text export, defaulting to .txt, with CSV and all-files
                    ' entries as alternatives.
                    Case -8
                        .CmnDialogOpen.Title = "出力先のテキストファイル名を指定"
                        .CmnDialogSave.Title = "出力先のテキストファイル名を指定"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".txt"
                        .CmnDialogSave.DefaultExt = ".txt"
                        .CmnDialogSave.FilterIndex = 1
                        .CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                        .CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                        .CmnDialogOpen.CheckFileExists = False
                        .CmnDialogOpen.CheckPathExists = False
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogSave.OverwritePrompt = True
                        If .CmnDialogSave.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogOpen.FileName = .CmnDialogSave.FileName : fstrGetPathName = .CmnDialogOpen.FileName
                    ' Code -10: same save setup as -8 under a different title.
                    Case -10
                        .CmnDialogOpen.Title = "出力先の先生順テキストデータファイル名を指定"
                        .CmnDialogSave.Title = "出力先の先生順テキストデータファイル名を指定"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".txt"
                        .CmnDialogSave.DefaultExt = ".txt"
                        .CmnDialogSave.FilterIndex = 1
                        .CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                        .CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                        .CmnDialogOpen.CheckFileExists = False
                        .CmnDialogOpen.CheckPathExists = False
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogSave.OverwritePrompt = True
                        If .CmnDialogSave.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogOpen.FileName = .CmnDialogSave.FileName : fstrGetPathName = .CmnDialogOpen.FileName
                    ' Code -12: neither dialog's FileName is set from strFilename, so the save
                    ' dialog shows the name left by the previous call. strFilename only decides
                    ' whether .ide (index 2) or .idex (index 1) is preselected, as in -2.
                    Case -12

                        .CmnDialogOpen.Title = "分割して出力する先のファイル名を指定"
                        .CmnDialogSave.Title = "分割して出力する先のファイル名を指定"

                        .CmnDialogOpen.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                        .CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                        If strFilename IsNot Nothing AndAlso strFilename <> "" AndAlso IO.Path.GetExtension(strFilename) = ".ide" Then
                            .CmnDialogSave.DefaultExt = IO.Path.GetExtension(strFilename)
                            .CmnDialogSave.FilterIndex = 2
                        Else
                            .CmnDialogSave.DefaultExt = ".idex"
                            .CmnDialogSave.FilterIndex = 1
                        End If
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogOpen.CheckFileExists = True
                        .CmnDialogOpen.CheckPathExists = True
                        .CmnDialogSave.OverwritePrompt = True

                        If .CmnDialogSave.ShowDialog() = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogOpen.FileName = .CmnDialogSave.FileName : fstrGetPathName = .CmnDialogOpen.FileName
                    ' Code -16: save an HTML export, defaulting to .html, with .htm and all-files
                    ' entries as alternatives.
                    Case -16

                        .CmnDialogOpen.Title = "出力先のHTMLファイル名を指定"
                        .CmnDialogSave.Title = "出力先のHTMLファイル名を指定"

                        .CmnDialogOpen.FileName = strFilename
                        .CmnDialogSave.FileName = strFilename
                        .CmnDialogOpen.DefaultExt = ".html"
                        .CmnDialogSave.DefaultExt = ".html"
                        .CmnDialogOpen.Filter = "HTML形式データ (*.html)|*.html|HTML形式データ (*.htm)|*.htm|すべてのファイル (*.*)|*.*"
                        .CmnDialogSave.Filter = "HTML形式データ (*.html)|*.html|HTML形式データ (*.htm)|*.htm|すべてのファイル (*.*)|*.*"
                        .CmnDialogOpen.CheckFileExists = False
                        .CmnDialogOpen.CheckPathExists = False
                        .CmnDialogOpen.ShowReadOnly = False
                        .CmnDialogSave.OverwritePrompt = True
                        If .CmnDialogSave.ShowDialog(MainForm.Instance) = DialogResult.Cancel Then fstrGetPathName = "" Else .CmnDialogOpen.FileName = .CmnDialogSave.FileName : fstrGetPathName = .CmnDialogOpen.FileName
                End Select
                ' Runs after every case, including cancel and an unmatched intSEL. It always reads
                ' the open dialog, which each case has synced with the save dialog after a choice;
                ' after a cancel it holds whatever name it had before.
                SeparatePathAndFile(.CmnDialogOpen.FileName, Define.gstrGetPath, Define.gstrGetFile)
            End With
            'ファイルを見つけられない場合、何もしない
        Catch ex As Exception
            ' Any exception in the dialog code (for example from setting a property or from
            ' SeparatePathAndFile) sets the globals to the current directory and the caller's name
            ' and returns "", so callers cannot tell an error from a cancel by the return value.
            Define.gstrGetPath = CurDir() : Define.gstrGetFile = strFilename : fstrGetPathName = ""
        End Try
    End Function

End Module
