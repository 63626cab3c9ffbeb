' Keeps a most-recent-first list of file paths in the per-user settings store, under the "Recent"
' section: "Num" holds the count, and the keys 1 to Num hold the entries. It also mirrors that
' list as items in the File menu. subPutRecentFiles moves or inserts a path at slot 1, and
' subCutRecentFiles removes one after asking the user; both change only the stored settings.
' RegSort deletes a stored slot by number, clears the menu items from index 11 on, and calls
' subGetRecentFiles to rebuild them from the store. The "LastFile" setting is written when a path
' is added and cleared when that path is removed.
Partial Module MainAndSub

    Public Sub subGetRecentFiles()

        On Error Resume Next

        ' Because of the error handler above, any step that fails is skipped and the next one
        ' runs, so a bad entry or menu position does not stop the rest from loading.
        giRecentNumber = GetSetting("rensaTorT", "Recent", "Num", 0)

        If giRecentNumber = 0 Then

        Else

            ' Caps the count at 20 and writes the capped value back, so later reads of "Num" also
            ' see at most 20.
            If giRecentNumber > 20 Then
                giRecentNumber = 20
                SaveSetting("rensaTorT", "Recent", "Num", giRecentNumber.ToString)
            End If

            Dim i As Short
            Dim strRecent As String

            For i = 1 To giRecentNumber

                strRecent = GetSetting("rensaTorT", "Recent", i)

                ' Recent items start at menu index 11 (i + 10), after the fixed items at indexes 0
                ' to 10; RegSort relies on this position when it removes them.
                MainForm.Instance.menuFile.DropDownItems.Insert(i + 10, New ToolStripMenuItem(strRecent))
                MainForm.Instance.menuFile.DropDownItems.Item(i + 10).MergeIndex = i
                MainForm.Instance.menuFile.DropDownItems.Item(i + 10).Name = "MRecent" & i.ToString
                ' Removing the handler before adding it keeps exactly one Click subscription per
                ' item, even if the item already had the handler.
                RemoveHandler MainForm.Instance.menuFile.DropDownItems.Item(i + 10).Click, AddressOf MainForm.Instance.MRecent_Click
                AddHandler MainForm.Instance.menuFile.DropDownItems.Item(i + 10).Click, AddressOf MainForm.Instance.MRecent_Click

                MainForm.Instance.MRecent.Visible = False

            Next i

            RemoveHandler MainForm.Instance.menuFile.DropDown.KeyUp, AddressOf MainForm.Instance.MRecent_Keydown
            AddHandler MainForm.Instance.menuFile.DropDown.KeyUp, AddressOf MainForm.Instance.MRecent_Keydown

        End If

    End Sub


    Public Sub subPutRecentFiles(ByVal sAddFile As String)
        Dim i As Short
        Dim strRecent As String
        Dim sTemp As String
        ' Shifts entries down one slot, starting at slot 1. Example: with [A, B, C], adding B
        ' writes B, then A, and stops on reading B, giving [B, A, C]; adding D gives [D, A, B],
        ' and the displaced C is appended as slot 4 after the loop.
        giRecentNumber = GetSetting("rensaTorT", "Recent", "Num", 0)
        If sAddFile = "" Then Exit Sub

        SaveSetting("rensaTorT", "USER", "LastFile", sAddFile)

        sTemp = sAddFile

        For i = 1 To giRecentNumber

            strRecent = GetSetting("rensaTorT", "Recent", i, "")

            SaveSetting("rensaTorT", "Recent", i, sTemp)

            If strRecent = sAddFile Then Exit Sub '既存のファイルが対象なので、追加は不要。終了

            ' An empty slot means the shift has landed in a free place, so the count is left
            ' unchanged.
            If strRecent = "" Then Exit Sub '上書き完了したので、いったんサイクル中止。終了

            sTemp = strRecent 'ずらしながら上書き

        Next i

        ' With no entries the loop does nothing and sTemp is still the new path, which goes to
        ' slot 1; the lines below then write the same slot and count again.
        If giRecentNumber = 0 Then
            SaveSetting("rensaTorT", "Recent", 1, sTemp)
            SaveSetting("rensaTorT", "Recent", "Num", "1")
        End If

        giRecentNumber = giRecentNumber + 1

        SaveSetting("rensaTorT", "Recent", giRecentNumber, sTemp)
        SaveSetting("rensaTorT", "Recent", "Num", giRecentNumber)

    End Sub


    Public Sub RegSort(ByVal Index As Short)
        ' レジストリを並び直す
        Dim intMax As Integer
        Dim intCnt As Integer
        Dim rValue As String

        If Index <> 0 Then
            '削除項目以外をずらす
            ' 最大項目番号を求める,削除項目の自前の削除
            DeleteSetting("rensaTorT", "Recent", Index)

            ' Example with Num 4: deleting slot 2 copies slot 3 to 2 and slot 4 to 3, deletes slot
            ' 4 and stores 3; deleting slot 4 only removes it and stores 3.
            intMax = GetSetting("rensaTorT", "Recent", "Num", "")
            ' 削除項目以後をひとつ前にシフト
            If Index < intMax Then
                For intCnt = Index + 1 To intMax
                    rValue = GetSetting("rensaTorT", "Recent", intCnt, "")
                    SaveSetting("rensaTorT", "Recent", intCnt - 1, rValue)
                Next
            End If
            ' 最大項目が削除項目でなければ最大項目をレジストリから削除
            If intMax <> 1 And Index <> intMax Then
                DeleteSetting("rensaTorT", "Recent", intMax)
            End If
            '総数の変更
            SaveSetting("rensaTorT", "Recent", "Num", intMax - 1)

            '現在の項目削除
            For intCnt = 1 To intMax
                ' Each call removes whatever is at index 11, so repeating it intMax times clears
                ' the old recent items, which sit at index 11 onward.
                MainForm.Instance.menuFile.DropDownItems.RemoveAt(11)
            Next
        Else
            ' 現在の項目削除
            For intCnt = 11 To MainForm.Instance.menuFile.DropDownItems.Count - 2
                MainForm.Instance.menuFile.DropDownItems.RemoveAt(11)
            Next
        End If

        ' 再描画
        subGetRecentFiles()

    End Sub

    Public Sub subCutRecentFiles(ByRef sAddFile As String)
        On Error Resume Next
        Dim i As Short
        Dim str2nd As String
        Dim strRecent As String
        If sAddFile = "" Then Exit Sub

        giRecentNumber = GetSetting("rensaTorT", "Recent", "Num", 0)
        giRecentNumMAX = GetSetting("rensaTorT", "Recent", "Max", 12)

        If MsgBox(sAddFile & "を最近扱ったファイルリストから削除しますか",
                  MsgBoxStyle.YesNo, "削除の確認") = MsgBoxResult.No Then
            Exit Sub
        End If

        If sAddFile = GetSetting("rensaTorT", "USER", "LastFile", "") Then
            SaveSetting("rensaTorT", "USER", "LastFile", "")
            gstrLastFile = ""
        End If

        ' With one entry or none, clearing slot 1 and setting the count to zero is enough.
        If giRecentNumber = 1 Or giRecentNumber <= 0 Then

            giRecentNumber = 0

            SaveSetting("rensaTorT", "Recent", "Num", 0)

            SaveSetting("rensaTorT", "Recent", 1, "")

            Exit Sub

        End If


        ' Walks from the end toward slot 1, pulling each entry forward into the slot before it,
        ' until the value carried is the path being removed. Example: removing B from [A, B, C, D]
        ' blanks slot 4, writes D into slot 3 and C into slot 2, then stops, giving [A, C, D].
        str2nd = GetSetting("rensaTorT", "Recent", giRecentNumber, "")

        SaveSetting("rensaTorT", "Recent", "Num", giRecentNumber - 1)

        SaveSetting("rensaTorT", "Recent", giRecentNumber, "")

        giRecentNumber -= 1

        For i = giRecentNumber To 1 Step -1

            If str2nd = sAddFile Then Exit For

            strRecent = GetSetting("rensaTorT", "Recent", i, "")

            SaveSetting("rensaTorT", "Recent", i, str2nd)

            str2nd = strRecent

        Next i


    End Sub

End Module
