' Refreshes an open form after data changes by picking a per-form routine from the form's Name and
' calling it late-bound on a plain Object, which Option Strict Off permits. Most branches just
' repaint, but some first rebuild grids, reorder, or reload data before drawing. Hidden forms and
' names not listed fall through with no action.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module MainAndSub
    ''' <summary>
    ''' The argument is never reassigned here despite ByRef. Every member call is resolved at run
    ''' time, so a form whose Name matches but lacks the called method throws a missing-member
    ''' exception from this routine.
    ''' </summary>
    Public Sub FrmTHREAD(ByRef aobj As Object)
        ' Visibility is checked first, so a hidden form is never repainted or reloaded, even when
        ' its name matches a branch below.
        If aobj.Visible = True Then
            If "frmJyugyo" = aobj.Name Then
                ' The grid routine runs before the paint call, so the paint works from whatever
                ' state the grid call leaves.
                aobj.grdJyu_ALL()
                aobj.frmJyugyo_Paint(aobj, True)

            ElseIf "frmTsuika" = aobj.Name Then
                aobj.frmTsuika_Paint()
            ElseIf "frmSJyugyo" = aobj.Name Then
                ' These three calls keep a fixed order of SentakuCHG2, then the grid, then the
                ' paint.
                aobj.SentakuCHG2()
                aobj.grdSJyu_ALL()
                aobj.frmSJyugyo_Paint(aobj)
            ElseIf aobj.Name = "frmClassA" Then
                aobj.frmClassA_Paint(aobj)
            ElseIf aobj.Name = "frmClassJA" Then
                aobj.frmClassJA_Paint(aobj)
            ElseIf aobj.Name = "frmClassJSA" Then
                aobj.frmClassJSA_Paint(aobj)
            ElseIf aobj.Name = "frmClassS" Then
                aobj.frmClassS_Paint(aobj)
            ElseIf aobj.Name = "frmClassT" Then
                aobj.frmClassT_Paint(aobj)
            ElseIf aobj.Name = "frmClassJS" Then
                aobj.frmClassJS_Paint(aobj)
            ElseIf aobj.Name = "frmRoomS" Then
                aobj.frmRoomS_Paint(aobj)
            ElseIf aobj.Name = "frmRoomA" Then
                aobj.frmRoomA_Paint(aobj)
            ElseIf aobj.Name = "frmRoomJA" Then
                aobj.frmRoomJA_Paint(aobj)
            ElseIf aobj.Name = "frmRoomJS" Then
                aobj.frmRoomJS_Paint(aobj)
            ElseIf aobj.Name = "frmLessonA" Then
                aobj.frmLessonA_Paint(aobj)
            ElseIf aobj.Name = "frmLessonJA" Then
                aobj.frmLessonJA_Paint(aobj)
            ElseIf aobj.Name = "frmLessonS" Then
                aobj.frmLessonS_Paint(aobj)
            ElseIf aobj.Name = "frmLessonJS" Then
                aobj.frmLessonJS_Paint(aobj)
            ElseIf aobj.Name = "frmTeachS" Then
                aobj.frmTeachS_Paint(aobj)
            ElseIf aobj.Name = "frmTeachJS" Then
                aobj.frmTeachJS_Paint(aobj)
            ElseIf aobj.Name = "frmTeachA" Then
                aobj.frmTeachA_Paint(aobj)
            ElseIf aobj.Name = "frmTeachKA" Then
                aobj.frmTeachKA_Paint(aobj)
            ElseIf aobj.Name = "frmTeachJA" Then
                aobj.frmTeachJA_Paint(aobj)
            ElseIf aobj.Name = "frmNOKORI" Then
                ' No paint routine is called for this form; its double-click handler is invoked
                ' directly with a new, empty EventArgs.
                Call aobj.frmNOKORI_DoubleClick(aobj, New EventArgs)
            ElseIf aobj.Name = "frmTenall2" Then
                ' All three frmTen forms run the same sequence: sNarabiSET, then ReDesigner, then
                ' their own paint.
                aobj.sNarabiSET()
                aobj.ReDesigner()
                Call aobj.frmTenall2_Paint(aobj)
            ElseIf aobj.Name = "frmTenav2" Then
                aobj.sNarabiSET()
                aobj.ReDesigner()
                Call aobj.frmTenav2_Paint(aobj)
            ElseIf aobj.Name = "frmTenav3" Then
                aobj.sNarabiSET()
                aobj.ReDesigner()
                Call aobj.frmTenav3_Paint(aobj)
            ElseIf aobj.Name = "frmTeianV" Then
                Call aobj.frmTeianV_Paint(aobj)
            ElseIf aobj.Name = "frmTestV" Then
                Call aobj.frmTestV_Paint(aobj)
            ElseIf aobj.Name = "frmSentakuA" Then
                Call aobj.frmSentakuA_Paint(aobj)
            ElseIf aobj.Name = "frmOption" Then
                ' LessonCHG and the Picture2 repaint run only while Picture2 is shown, but
                ' Redesign runs either way.
                If aobj.Picture2.Visible = True Then
                    aobj.LessonCHG()
                    aobj.Picture2_Paint(aobj.Picture2)
                End If
                aobj.Redesign()
            ElseIf aobj.Name = "FrmAssistAI" Then
                Call aobj.FrmAssistAI_Paint(aobj)
            ElseIf aobj.Name = "frmJyuSpecial" Then
                ' This form is reloaded through DGVLoad rather than repainted.
                aobj.DGVLoad()
            ElseIf aobj.Name = "FrmSJyuAdd" Then
                Call aobj.FrmSJyuAdd_Paint(aobj)
            End If
        End If

    End Sub
End Module
