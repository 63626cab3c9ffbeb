' Splits, copies, reassigns, sorts and describes lesson records held in the shared arrays JUGYO
' (counted by gintJyugyo) and Sentaku (counted by gintSJyugyo), along with the Lesson,
' Class_Renamed, Room and Teach tables. The two split functions take periods out of one JUGYO
' record and put them in a new record at gintJyugyo + 1. They keep JUGYO one element longer than
' gintJyugyo and initialize that spare element. They then rewrite their ByRef arguments to point
' at the new record. AddJyuGyoRange writes cloned records into JUGYO without touching gintJyugyo.
' funSComp orders two records for sorting, and the three fstr functions build the text shown for a
' class, room or teacher code.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module MainAndSub
    ''' <summary>
    ''' Moves every period whose group number (intNKJH.intJnum) equals Jn out of lesson JJ into a
    ''' new lesson and closes the gap left in JJ. On success it sets JJ to the new lesson's index
    ''' and Jn to 1, so the caller continues with the part that was split off. It returns 1 and
    ''' changes nothing when every period of JJ matches, which includes a JJ with no periods,
    ''' because the split would otherwise leave JJ empty.
    ''' </summary>
    Public Function fJSplit(ByRef JJ As Integer, ByRef Jn As Integer) As Integer
        ''********************************************************************************
        ''  機能　：　授業の分割　（授業の分割処理）
        ''  入力　：　JJ          - 分割する授業が格納されている配列の添え字
        ''  　　　：　Jn          - 分割をおこなう位置 
        ''  出力　：　０          - 正常終了
        ''            　　１      - パラメータエラー
        ''********************************************************************************
        Dim j As Integer
        Dim count As Integer

        '' （パラメータのチェック）
        count = 0
        ' count is the number of periods in group Jn, and it is also the distance each later slot
        ' moves down when the gap is closed.
        For j = 1 To JUGYO(JJ).numMAX
            If (Jn = JUGYO(JJ).intNKJH(j).intJnum) Then
                count = count + 1
            End If
        Next
        If (count = JUGYO(JJ).numMAX) Then
            ''     //パラメータエラー
            Return 1
        End If

        '' （空授業の作成）
        gintJyugyo = gintJyugyo + 1
        ' The new lesson starts as a clone of JJ, so every field except the period slots comes
        ' from JJ; the spare element past gintJyugyo is initialized so it is ready for the next
        ' append.
        ReDim Preserve JUGYO(gintJyugyo + 1)
        JUGYO(gintJyugyo + 1).Initialize()
        JUGYO(gintJyugyo) = tJYUGYOClones(JUGYO(JJ))

        '' （入れ直し）
        sItteJ(gintJyugyo)
        JUGYO(gintJyugyo).numMAX = 0
        ' Each slot is tested against Jn before the compaction below overwrites it, and writes
        ' only go to slot j from later slots, so the slot tested is still unchanged. Example:
        ' groups 1,2,2,3 with Jn 2 give count 2, the new lesson gets two periods in group 1 with
        ' intKnum 1 and 2, and JJ keeps groups 1 and 2.
        For j = 1 To JUGYO(JJ).numMAX
            JUGYO(gintJyugyo).intDnum(j) = 0
            JUGYO(gintJyugyo).intHnum(j) = 0
            JUGYO(gintJyugyo).intNKJH(j).intJnum = 0
            JUGYO(gintJyugyo).intNKJH(j).intKnum = 0
            JUGYO(gintJyugyo).intNKJH(j).intHOPT = 0
            If (Jn = JUGYO(JJ).intNKJH(j).intJnum) Then
                JUGYO(gintJyugyo).numMAX = JUGYO(gintJyugyo).numMAX + 1
                JUGYO(gintJyugyo).intDnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intDnum(j)
                JUGYO(gintJyugyo).intHnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intHnum(j)
                JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intHOPT = JUGYO(JJ).intNKJH(j).intHOPT
                JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intJnum = 1
                JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intKnum = JUGYO(gintJyugyo).numMAX
            End If
            ' From the first matching period on, each slot takes the values from count places
            ' later. Example: count 2 makes slot 3 take slot 5's day, hour and option, with slot
            ' 5's intJnum minus 1, since one group has left (minus 0 when none matched).
            If (Jn <= JUGYO(JJ).intNKJH(j).intJnum) Then
                ' Slots whose source would lie past index 32 are cleared instead of being read.
                If (j + count <= 32) Then  ' 残りの授業につめる
                    JUGYO(JJ).intDnum(j) = JUGYO(JJ).intDnum(j + count)
                    JUGYO(JJ).intHnum(j) = JUGYO(JJ).intHnum(j + count)
                    JUGYO(JJ).intNKJH(j).intHOPT = JUGYO(JJ).intNKJH(j + count).intHOPT
                    JUGYO(JJ).intNKJH(j).intJnum = JUGYO(JJ).intNKJH(j + count).intJnum - Math.Min(count, 1)
                Else
                    JUGYO(JJ).intDnum(j) = 0
                    JUGYO(JJ).intHnum(j) = 0
                    JUGYO(JJ).intNKJH(j).intHOPT = 0
                    JUGYO(JJ).intNKJH(j).intJnum = 0
                    JUGYO(JJ).intNKJH(j).intKnum = 0
                End If
            End If
        Next j
        ' Slots from the new numMAX + 1 upward now hold shifted-in or cleared values and fall
        ' outside the count.
        JUGYO(JJ).numMAX = JUGYO(JJ).numMAX - count

        ' These ByRef outputs redirect the caller to the new lesson and its only group.
        JJ = gintJyugyo
        Jn = 1

        Return 0
    End Function

    ''' <summary>
    ''' Moves the period whose position number (intNKJH.intKnum) equals KN into a new one-period
    ''' lesson, then rebuilds the group numbers and option codes of what remains in JJ. Return codes
    ''' and ByRef outputs are the same as in fJSplit.
    ''' </summary>
    Public Function fJSplit2(ByRef JJ As Integer, ByRef KN As Integer) As Integer
        '********************************************************************************
        '**
        '**  機能　：　授業の分割　（授業の分割処理）
        '**  入力　：　JJ          - 分割する授業が格納されている配列の添え字
        '**　　　：　KN          - 分割をおこなう位置 
        '**  出力　：　０          - 正常終了
        '**　　　　　　　１      - パラメータエラー
        '********************************************************************************
        Dim nn As Integer
        Dim i As Integer

        ' （パラメータのチェック）
        nn = 0
        For i = 1 To JUGYO(JJ).numMAX
            If (KN = JUGYO(JJ).intNKJH(i).intKnum) Then
                nn = nn + 1
            End If
        Next i
        If (nn = JUGYO(JJ).numMAX) Then
            '//パラメータエラー
            Return 1
        End If

        '' （空授業の作成）
        gintJyugyo = gintJyugyo + 1
        ReDim Preserve JUGYO(gintJyugyo + 1)
        JUGYO(gintJyugyo + 1).Initialize()
        JUGYO(gintJyugyo) = tJYUGYOClones(JUGYO(JJ))

        ' （入れ直し）
        sItteJ(gintJyugyo)
        JUGYO(gintJyugyo).numMAX = 0
        For i = 1 To JUGYO(JJ).numMAX
            JUGYO(gintJyugyo).intDnum(i) = 0
            JUGYO(gintJyugyo).intHnum(i) = 0
            JUGYO(gintJyugyo).intNKJH(i).intJnum = 0
            JUGYO(gintJyugyo).intNKJH(i).intKnum = 0
            JUGYO(gintJyugyo).intNKJH(i).intHOPT = 0
            If (KN = JUGYO(JJ).intNKJH(i).intKnum) Then
                ' Whatever values the period had, the split-off period gets option 10, group 1 and
                ' position 1.
                JUGYO(gintJyugyo).numMAX = 1
                JUGYO(gintJyugyo).intDnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intDnum(i)
                JUGYO(gintJyugyo).intHnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intHnum(i)
                JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intHOPT = 10
                JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intJnum = 1
                JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intKnum = 1
            End If
            ' Unlike fJSplit, intJnum is copied unchanged here, because the groups are rebuilt
            ' from scratch after this loop.
            If (KN <= JUGYO(JJ).intNKJH(i).intKnum) Then
                If (i + nn <= 32) Then
                    '//残りの授業につめます。
                    JUGYO(JJ).intDnum(i) = JUGYO(JJ).intDnum(i + nn)
                    JUGYO(JJ).intHnum(i) = JUGYO(JJ).intHnum(i + nn)
                    JUGYO(JJ).intNKJH(i).intHOPT = JUGYO(JJ).intNKJH(i + nn).intHOPT
                    JUGYO(JJ).intNKJH(i).intJnum = JUGYO(JJ).intNKJH(i + nn).intJnum
                Else
                    JUGYO(JJ).intDnum(i) = 0
                    JUGYO(JJ).intHnum(i) = 0
                    JUGYO(JJ).intNKJH(i).intHOPT = 0
                    JUGYO(JJ).intNKJH(i).intJnum = 0
                    JUGYO(JJ).intNKJH(i).intKnum = 0
                End If
            End If
        Next i
        JUGYO(JJ).numMAX = JUGYO(JJ).numMAX - nn

        ' （日限を修正）
        ' Slot 0 seeds the count so that the first period gets group 1.
        JUGYO(JJ).intNKJH(0).intJnum = 0
        ' Each remaining period first gets a new group one above the previous period's group. Its
        ' option is reduced to its base: 20 to 23 become 20, and anything else, including values
        ' outside 10 to 23, becomes 10.
        For i = 1 To JUGYO(JJ).numMAX
            JUGYO(JJ).intNKJH(i).intJnum = JUGYO(JJ).intNKJH(i - 1).intJnum + 1
            Select Case JUGYO(JJ).intNKJH(i).intHOPT
                Case 10 To 13
                    JUGYO(JJ).intNKJH(i).intHOPT = 10
                Case 20 To 23
                    JUGYO(JJ).intNKJH(i).intHOPT = 20
                Case Else
                    JUGYO(JJ).intNKJH(i).intHOPT = 10
            End Select
            ' A period on the same day and the next hour joins the previous period's group, and
            ' the pair get run markers: first 11 or 21, middle 12 or 22, last 13 or 23, where the
            ' series follows the current period's base. Example with base 20 on Mon 1, Mon 2, Mon
            ' 3: after i=2 they read 21,23, and at i=3 the 23 becomes 22, giving 21,22,23, all in
            ' group 1. Mon 1, Mon 2, Tue 3 give groups 1,1,2.
            If (i > 1) Then
                If ((JUGYO(JJ).intDnum(i - 1) = JUGYO(JJ).intDnum(i)) _
                And (JUGYO(JJ).intHnum(i - 1) = JUGYO(JJ).intHnum(i) - 1)) Then
                    JUGYO(JJ).intNKJH(i).intJnum = JUGYO(JJ).intNKJH(i - 1).intJnum
                    If (JUGYO(JJ).intNKJH(i).intHOPT > 19) Then
                        If (JUGYO(JJ).intNKJH(i - 1).intHOPT = 23) Then
                            JUGYO(JJ).intNKJH(i - 1).intHOPT = 22
                        Else
                            JUGYO(JJ).intNKJH(i - 1).intHOPT = 21
                        End If
                        JUGYO(JJ).intNKJH(i).intHOPT = 23
                    Else
                        If (JUGYO(JJ).intNKJH(i - 1).intHOPT = 13) Then
                            JUGYO(JJ).intNKJH(i - 1).intHOPT = 12
                        Else
                            JUGYO(JJ).intNKJH(i - 1).intHOPT = 11
                        End If
                        JUGYO(JJ).intNKJH(i).intHOPT = 13
                    End If
                End If
            End If
        Next i

        JJ = gintJyugyo
        KN = 1

        Return 0
    End Function

    ''' <summary>
    ''' Writes a clone of each pJyugyo record into JUGYO, starting at index popIndexj and
    ''' overwriting what is there. gintJyugyo is left unchanged, so keeping the count in step is up
    ''' to the caller.
    ''' </summary>
    Sub AddJyuGyoRange(pJyugyo() As TblAllJYUGYO, popIndexj As Integer)

        Dim Index As Integer = popIndexj

        Dim nCount = Index + pJyugyo.Length
        ' The array grows only when the last index written, popIndexj + length - 1, would be past
        ' its end. It is then sized one larger than needed, and every element whose iOPT is
        ' Nothing, including the new ones, is initialized. Example: 10 elements, index 8 and 3
        ' records give nCount 11, so the array is resized to 12 elements.
        If nCount > JUGYO.Length Then
            Array.Resize(JUGYO, nCount + 1)
            For i As Integer = 0 To JUGYO.Length - 1
                If JUGYO(i).iOPT Is Nothing Then
                    JUGYO(i).Initialize()
                End If
            Next
        End If

        ' The lambda captures Index and advances it, so records are written in input order; an
        ' empty pJyugyo writes nothing.
        Array.ForEach(pJyugyo, Sub(T)
                                   JUGYO(Index) = tJYUGYOClones(T)
                                   Index += 1
                               End Sub)

    End Sub

    ''' <summary>
    ''' Moves teacher TT's homeroom-type entries from class CC to class NewCC in both JUGYO and
    ''' Sentaku. An entry of class CC taught by TT is left with teacher 0. An entry of class NewCC
    ''' taught by anyone else is given TT through sJchange or sSchange. An entry counts as
    ''' homeroom-type when its trimmed lesson name is one of the listed names or equals GSTRLHRname;
    ''' all other subjects are left alone.
    ''' </summary>
    Public Sub sSJTanninCHG(ByRef TT As Integer, ByRef CC As Short, ByRef NewCC As Short)
        Dim kk As Short
        Dim ss As Short
        Dim jj As Short
        Dim subjectName As String

        sItteJ(0)
        sItteS(0)

        ' For JUGYO records only the first CRLT entry, index 0, is examined.
        For jj = 1 To gintJyugyo
            If (JUGYO(jj).CRLT(0).intC = CC) And _
              (JUGYO(jj).CRLT(0).intT = TT) Then
                subjectName = Trim(Lesson(JUGYO(jj).CRLT(0).intL).strName)

                ' Not (the name differs from every listed name) is true exactly when the name
                ' equals one of them.
                If Not ((subjectName <> "ＬＨＲ") AndAlso (subjectName <> "LHR") AndAlso (subjectName <> "学活") AndAlso (subjectName <> "学級活動") AndAlso (subjectName <> "がっかつ") _
                  AndAlso (subjectName <> "どうとく") AndAlso (subjectName <> "道徳") _
                  AndAlso (subjectName <> "総合") AndAlso (subjectName <> "総合的学習") AndAlso (subjectName <> "課題研究")) _
                  OrElse (subjectName = GSTRLHRname) Then
                    JUGYO(jj).CRLT(0).intT = 0
                End If
            End If
            ' This test runs after the one above on the same entry, so when CC equals NewCC an
            ' entry that was just set to teacher 0 passes it and is handed back to TT through
            ' sJchange.
            If (JUGYO(jj).CRLT(0).intC = NewCC) And (JUGYO(jj).CRLT(0).intT <> TT) Then
                subjectName = Trim(Lesson(JUGYO(jj).CRLT(0).intL).strName)
                If Not ((subjectName <> "ＬＨＲ") AndAlso (subjectName <> "LHR") AndAlso (subjectName <> "学活") AndAlso (subjectName <> "学級活動") AndAlso (subjectName <> "がっかつ") _
                  AndAlso (subjectName <> "どうとく") AndAlso (subjectName <> "道徳") _
                  AndAlso (subjectName <> "総合") AndAlso (subjectName <> "総合的学習") AndAlso (subjectName <> "課題研究")) _
                  OrElse (subjectName = GSTRLHRname) Then
                    Call sJchange(jj, 4, JUGYO(jj).CRLT(0).intT, TT)
                End If
            End If
        Next jj

        ' For Sentaku every CRLT entry from 1 to intCRLTMAX is checked, and sSchange also receives
        ' the entry index kk.
        For ss = 1 To gintSJyugyo
            For kk = 1 To Sentaku(ss).intCRLTMAX
                If (Sentaku(ss).CRLT(kk).intC = CC) And _
                  (Sentaku(ss).CRLT(kk).intT = TT) Then
                    subjectName = Trim(Lesson(Sentaku(ss).CRLT(kk).intL).strName)
                    If Not ((subjectName <> "ＬＨＲ") AndAlso (subjectName <> "LHR") AndAlso (subjectName <> "学活") AndAlso (subjectName <> "学級活動") AndAlso (subjectName <> "がっかつ") _
                      AndAlso (subjectName <> "どうとく") AndAlso (subjectName <> "道徳") _
                      AndAlso (subjectName <> "総合") AndAlso (subjectName <> "総合的学習") AndAlso (subjectName <> "課題研究")) _
                      OrElse (subjectName = GSTRLHRname) Then
                        Sentaku(ss).CRLT(kk).intT = 0
                    End If
                End If
                If (Sentaku(ss).CRLT(kk).intC = NewCC) And _
                  (Sentaku(ss).CRLT(kk).intT <> TT) Then
                    subjectName = Trim(Lesson(Sentaku(ss).CRLT(kk).intL).strName)
                    If Not ((subjectName <> "ＬＨＲ") AndAlso (subjectName <> "LHR") AndAlso (subjectName <> "学活") AndAlso (subjectName <> "学級活動") AndAlso (subjectName <> "がっかつ") _
                      AndAlso (subjectName <> "どうとく") AndAlso (subjectName <> "道徳") _
                      AndAlso (subjectName <> "総合") AndAlso (subjectName <> "総合的学習") AndAlso (subjectName <> "課題研究")) _
                      OrElse (subjectName = GSTRLHRname) Then
                        Call sSchange(ss, 4, Sentaku(ss).CRLT(kk).intT, TT, kk)
                    End If
                End If
            Next kk
        Next ss
    End Sub

    '//********************************************************************************
    '//
    '//   機能　：　uJyugyo 構造体の大小比較 （比較開始点は、小時のみ）
    '//  入力　：　s1          - 先行の日限
    '//　　　：　s2          - 後発の日限
    '// 出力　：　０          - s1 <= s2 の場合 
    '// 　　　　+1          - s1 > s2 の場合  (順番が逆 s1 < s2 にしたい）
    '//
    Public Function funSComp(ByRef s1 As TblAllJYUGYO, ByRef s2 As TblAllJYUGYO, ByRef SFlg As Integer) As Integer
        ' Each record becomes an ascending list of its distinct key values in slots 1 upward,
        ' taken from the CRLT field chosen by SFlg (1 intT, 2 intL, 3 intC, 4 intR), with slot 0
        ' holding intCRLTMAX. These local arrays are zero-filled on each call, so unused slots
        ' read 0.
        Dim keys1(40) As Integer
        Dim keys2(40) As Integer

        Dim result As Integer = 0
        Dim k As Integer = 1
        Dim n As Integer
        Dim j As Integer
        Dim i As Integer
        Dim key As Integer
        Dim wcnt As Integer

        '//
        '//   uJyugyo内のコマ（科目）を配列にセットする処理
        '//
        keys1(0) = s1.intCRLTMAX
        ' Keys are placed by ordered insertion. A duplicate is dropped by setting key to 0, so k
        ' does not advance; a smaller key shifts the larger entries up one place; a key larger
        ' than all is appended. Example: values 5,3,5,7 give keys 3,5,7, and k ends at 4.
        For i = 1 To s1.intCRLTMAX
            Select Case SFlg
                Case 1
                    key = s1.CRLT(i).intT
                Case 2
                    key = s1.CRLT(i).intL
                Case 3
                    key = s1.CRLT(i).intC
                Case 4
                    key = s1.CRLT(i).intR
            End Select
            If (k > 1) Then
                For n = 1 To k - 1
                    If (keys1(n) = key) Then
                        key = 0
                        Exit For
                    End If
                    If (keys1(n) > key) Then
                        For j = k - 1 To n Step -1
                            keys1(j + 1) = keys1(j)
                        Next j
                        keys1(n) = key
                        Exit For
                    End If
                    If (n = k - 1) And (key > keys1(n)) Then
                        keys1(n + 1) = key
                    End If
                Next n
                If (key <> 0) Then
                    k = k + 1
                End If
            Else
                keys1(1) = key
                k = k + 1
            End If
        Next i
        '//
        '//   uJyugyo内のコマ（科目）を配列にセットする処理
        '//
        k = 1
        ' The same ordered-insertion build is repeated for s2 into keys2.
        keys2(0) = s2.intCRLTMAX
        For i = 1 To s2.intCRLTMAX
            Select Case SFlg
                Case 1
                    key = s2.CRLT(i).intT
                Case 2
                    key = s2.CRLT(i).intL
                Case 3
                    key = s2.CRLT(i).intC
                Case 4
                    key = s2.CRLT(i).intR
            End Select
            If (k > 1) Then
                For n = 1 To k - 1
                    If (keys2(n) = key) Then
                        key = 0
                        Exit For
                    End If
                    If (keys2(n) > key) Then
                        For j = k - 1 To n Step -1
                            keys2(j + 1) = keys2(j)
                        Next j
                        keys2(n) = key
                        Exit For
                    End If
                    If (n = k - 1) And (key > keys2(n)) Then
                        keys2(n + 1) = key
                    End If
                Next n
                If (key <> 0) Then
                    k = k + 1
                End If
            Else
                keys2(1) = key
                k = k + 1
            End If
        Next i

        ' 科目
        result = 0

        ' The scan runs to one past the smaller entry count (not the distinct count), so it
        ' reaches a zero slot in the list with fewer entries.
        If keys1(0) > keys2(0) Then
            wcnt = keys2(0) + 1
        Else
            wcnt = keys1(0) + 1
        End If
        ' The first differing position decides. A larger s1 key, or s1 still having keys where s2
        ' has run out, gives 1. A smaller s1 key, or s1 running out first, gives 0. When both run
        ' out together, the record with the larger intNum goes second. Example with SFlg 1:
        ' teachers {2,5,9} against {2,5} give 1, and {2,5} against {2,7} give 0.
        For i = 1 To wcnt
            If (keys1(i) > 0) Then
                If (keys2(i) > 0) Then
                    If (keys1(i) > keys2(i)) Then
                        result = 1
                        Exit For
                    End If
                    If (keys1(i) < keys2(i)) Then
                        Exit For
                    End If
                Else
                    If (keys1(i) <> 0) Then
                        result = 1
                        Exit For
                    End If
                    Exit For
                End If
            Else
                If (keys2(i) <> 0) Then
                    Exit For
                Else
                    If (s2.intNum < s1.intNum) Then
                        result = 1
                    End If
                    Exit For
                End If
            End If
        Next i
        Return result
    End Function

    ''' <summary>
    ''' For a class code outside 1..gintClass it returns an empty string. Otherwise it returns the
    ''' class name line, then either the teacher text from strZoku3 or the not-set text, then
    ''' strZoku1 and the special-class marker (intSpecialP &gt;= 1), each on its own line.
    ''' </summary>
    Public Function fstrCCOpt(ByRef CC As Integer) As Object
        '********************************************************************************
        '//     機能　：　クラス情報ダイアログに表示する内容を生成する
        '//  入力　：　CC   - クラスコード
        '//    出力　：　表示する内容を格納した文字列
        '********************************************************************************
        Dim result As Object = ""
        Dim TANINZOKU As String
        Dim OPT4ZOKU As String

        If (CC <= 0 Or CC > gintClass) Then
        Else
            TANINZOKU = ""
            If (Class_Renamed(CC).strZoku3 <> "") Then
                TANINZOKU = "担任 " & Trim(Class_Renamed(CC).strZoku3)
            End If
            OPT4ZOKU = ""
            If (Class_Renamed(CC).strZoku1 <> "") Then
                If (OPT4ZOKU <> "") Then OPT4ZOKU = OPT4ZOKU & vbCrLf
                OPT4ZOKU = OPT4ZOKU & Class_Renamed(CC).strZoku1.Trim()
            End If
            If (Class_Renamed(CC).intSpecialP >= 1) Then
                If (OPT4ZOKU <> "") Then OPT4ZOKU = OPT4ZOKU & vbCrLf
                OPT4ZOKU = OPT4ZOKU & "休暇設定用クラス"
            End If
            ' The extra lines are joined by CRLF, and the whole block is prefixed with one CRLF so
            ' it starts below the teacher line.
            If (OPT4ZOKU <> "") Then OPT4ZOKU = vbCrLf & OPT4ZOKU
            If (TANINZOKU = "") Then
                result = "ｸﾗｽ:" & Trim(Class_Renamed(CC).strName) & vbCrLf & "担任設定なし" & OPT4ZOKU
            Else
                result = "ｸﾗｽ:" & Trim(Class_Renamed(CC).strName) & vbCrLf & TANINZOKU & OPT4ZOKU
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' For a room code outside 1..gintRoom it returns an empty string. Otherwise it returns the
    ''' room name, with the capacity appended after a comma only when intLEN is not 1.
    ''' </summary>
    Public Function fstrRROpt(ByRef RR As Integer) As Object
        '********************************************************************************
        '  機能　：　クラス情報ダイアログに表示する内容を生成する
        '  入力　：　RR   - 教室コード
        '  出力　：　表示する内容を格納した文字列
        '********************************************************************************
        Dim result As Object = ""
        Dim OPT As String

        If ((RR <= 0) Or (RR > gintRoom)) Then
        Else
            OPT = ""
            If (Room(RR).intLEN <> 1) Then
                OPT = "同時収容数 " & Trim(CStr(Room(RR).intLEN))
            End If
            If (OPT = "") Then
                result = "教室:" & Trim(Room(RR).strName)
            Else
                result = "教室:" & Trim(Room(RR).strName) & "、" & OPT
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' For a teacher code outside 1..gintTeach it returns an empty string. The three text
    ''' attributes and the two flags up to opt1JKN are joined with commas on the line under the
    ''' name, and each later option starts its own line. Example: strZoku6 "A", optRENZOK 1 and
    ''' optMAX 6 give the name, then "A" plus the consecutive marker, then the per-day limit line
    ''' with 6.
    ''' </summary>
    Public Function fstrTTOpt(ByRef TT As Integer) As Object
        '********************************************************************************
        '  機能　：　クラス情報ダイアログに表示する内容を生成する
        '  入力　：　TT   - 教員コード
        '  出力　：　表示する内容を格納した文字列
        '********************************************************************************
        Dim result As Object = ""
        Dim OPT As String

        If (TT <= 0) Or (TT > gintTeach) Then
        Else
            OPT = ""
            If (Trim(Teach(TT).strZoku6) <> "") Then
                If (OPT <> "") Then OPT = OPT & "、"
                OPT = OPT & Trim(Teach(TT).strZoku6)
            End If
            If (Trim(Teach(TT).strZoku4) <> "") Then
                If (OPT <> "") Then OPT = OPT & "、"
                OPT = OPT & Trim(Teach(TT).strZoku4)
            End If
            If (Trim(Teach(TT).strZoku5) <> "") Then
                If (OPT <> "") Then OPT = OPT & "、"
                OPT = OPT & Trim(Teach(TT).strZoku5)
            End If
            ' With Option Strict Off, the trimmed string is converted back to a number for this
            ' comparison with 0 and for the comparison with 1 below.
            If (Trim(CStr(Teach(TT).optRENZOK)) > 0) Then
                If (OPT <> "") Then OPT = OPT & "、"
                OPT = OPT & "連続可"
            End If
            If (Trim(CStr(Teach(TT).opt1JKN)) = 1) Then
                If (OPT <> "") Then OPT = OPT & "、"
                OPT = OPT & "休憩不要"
            End If
            If (Teach(TT).optMAX > 0) Then
                If (OPT <> "") Then OPT = OPT & vbCrLf
                OPT = OPT & "上限 " & CStr(Teach(TT).optMAX) & "時間/日"
            End If
            If (Teach(TT).optRENs > 0) Then
                If (OPT <> "") Then OPT = OPT & vbCrLf
                OPT = OPT & "連続 " & CStr(Teach(TT).optRENs) & "時間/日"
            End If
            ' This label appears when optRENBRK is 0, not when it is set.
            If (Teach(TT).optRENBRK = 0) Then
                If (OPT <> "") Then OPT = OPT & vbCrLf
                OPT = OPT & "昼休みで区切る"
            End If
            If (Teach(TT).optNJKN > 0) Then
                If (OPT <> "") Then OPT = OPT & vbCrLf
                OPT = OPT & "空き " & CStr(Teach(TT).optNJKN) & "時間/日"
            End If
            If (Teach(TT).opt1JKin > 0) Then
                If (OPT <> "") Then OPT = OPT & vbCrLf
                OPT = OPT & "　禁制＝空き時間"
            End If
            If (Teach(TT).optGOZEN > 0) Then
                If (OPT <> "") Then OPT = OPT & vbCrLf
                OPT = OPT & "　午前に確保"
            End If
            If (Teach(TT).optONAJ > 0) Then
                If (OPT <> "") Then OPT = OPT & vbCrLf
                OPT = OPT & "同ｸﾗｽ２度なし"
            End If
            If (Teach(TT).optTCLSRen > 0) Then
                If (OPT <> "") Then OPT = OPT & vbCrLf
                OPT = OPT & "同ｸﾗｽ連続なし"
            End If
            If (Teach(TT).optGakunen > 0) Then
                If (OPT <> "") Then OPT = OPT & vbCrLf
                OPT = OPT & "違う学年連続なし"
            End If
            If (OPT = "") Then
                result = "先生:" & Trim(Teach(TT).strName)
            Else
                result = "先生:" & Trim(Teach(TT).strName) & vbCrLf & OPT
            End If
        End If

        Return result
    End Function


End Module
