' Turns clicks on an on-screen keyboard into simulated keystrokes, and swaps each key's picture
' between a released and a pressed image while the mouse button is held. Each key is a label
' paired with a picture box, and every handler here is wired to both, so hitting either the text
' or the image gives the same result. Letter keys pass their label's current Text to EnviarTecla,
' which sends it through SendKeys to whichever window has input focus; delete, enter and space
' send fixed SendKeys codes instead. CambioCapsLock rewrites the letter labels to upper or lower
' case from BloqMayus, and because the click handlers read label text at click time, that rewrite
' decides the case of each typed letter.
Imports System.Windows.Forms

Namespace WinFormsGUI
Partial Class CtlTecladoAlfaNum
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Both the label and its picture box raise Click here; the key sent is whatever lbl_.Text
    ''' holds at that moment, so changing that label's text changes what this key types. The text is
    ''' passed in SendKeys syntax, so a label holding +, ^, %, ~, parentheses or braces would be
    ''' read as a modifier or code rather than typed literally unless it is written inside braces.
    ''' </summary>
    Private Sub lbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_.Click, pb_.Click
        EnviarTecla(lbl_.Text)
    End Sub

    ''' <summary>
    ''' Like the other letter handlers, this reads the label at click time: after CambioCapsLock
    ''' sets lblM.Text to "M" the key sends "M", and after it sets "m" the key sends "m".
    ''' </summary>
    Private Sub lblM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblM.Click, pbM.Click
        EnviarTecla(lblM.Text)
    End Sub

    Private Sub lblN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblN.Click, pbN.Click
        EnviarTecla(lblN.Text)
    End Sub

    Private Sub lblB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblB.Click, pbB.Click
        EnviarTecla(lblB.Text)
    End Sub

    ''' <summary>
    ''' A click on the picture box still sends lblV.Text, not anything held by the picture box, so
    ''' the label is the one place that defines this key's output.
    ''' </summary>
    Private Sub lblV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblV.Click, pbV.Click
        EnviarTecla(lblV.Text)
    End Sub

    Private Sub lblC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblC.Click, pbC.Click
        EnviarTecla(lblC.Text)
    End Sub

    Private Sub lblX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblX.Click, pbX.Click
        EnviarTecla(lblX.Text)
    End Sub

    Private Sub lblZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblZ.Click, pbZ.Click
        EnviarTecla(lblZ.Text)
    End Sub

    ''' <summary>
    ''' CambioCapsLock switches lblÑ between "Ñ" and "ñ", so this key follows the same case rule as
    ''' the plain letters.
    ''' </summary>
    Private Sub lblÑ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblÑ.Click, pbÑ.Click
        EnviarTecla(lblÑ.Text)
    End Sub

    Private Sub lblL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblL.Click, pbL.Click
        EnviarTecla(lblL.Text)
    End Sub

    Private Sub lblK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblK.Click, pbK.Click
        EnviarTecla(lblK.Text)
    End Sub

    Private Sub lblJ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblJ.Click, pbJ.Click
        EnviarTecla(lblJ.Text)
    End Sub

    Private Sub lblH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblH.Click, pbH.Click
        EnviarTecla(lblH.Text)
    End Sub

    Private Sub lblG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblG.Click, pbG.Click
        EnviarTecla(lblG.Text)
    End Sub

    Private Sub lblF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblF.Click, pbF.Click
        EnviarTecla(lblF.Text)
    End Sub

    Private Sub lblD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblD.Click, pbD.Click
        EnviarTecla(lblD.Text)
    End Sub

    Private Sub lblS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblS.Click, pbS.Click
        EnviarTecla(lblS.Text)
    End Sub

    ''' <summary>
    ''' With BloqMayus True and the physical Caps Lock off, clicking A sends "A"; with BloqMayus
    ''' False and the physical Caps Lock on, EnviarTecla sends {CAPSLOCK}a and the result is still
    ''' "a".
    ''' </summary>
    Private Sub lblA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblA.Click, pbA.Click
        EnviarTecla(lblA.Text)
    End Sub

    Private Sub lblP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblP.Click, pbP.Click
        EnviarTecla(lblP.Text)
    End Sub

    Private Sub lblO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblO.Click, pbO.Click
        EnviarTecla(lblO.Text)
    End Sub

    Private Sub lbli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbli.Click, pbi.Click
        EnviarTecla(lbli.Text)
    End Sub

    Private Sub lblU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblU.Click, pbU.Click
        EnviarTecla(lblU.Text)
    End Sub

    Private Sub lblY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblY.Click, pbY.Click
        EnviarTecla(lblY.Text)
    End Sub

    Private Sub lblT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblT.Click, pbT.Click
        EnviarTecla(lblT.Text)
    End Sub

    ''' <summary>
    ''' Renaming or removing lblR or pbR would also break the matching MouseDown and MouseUp
    ''' handlers and CambioCapsLock, which all refer to the same controls.
    ''' </summary>
    Private Sub lblR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblR.Click, pbR.Click
        EnviarTecla(lblR.Text)
    End Sub

    ''' <summary>
    ''' {BS} is the SendKeys code for Backspace, so this key erases the character before the caret
    ''' in the focused window instead of sending label text; it bypasses EnviarTecla, so Caps Lock
    ''' is never toggled for it.
    ''' </summary>
    Private Sub lblNumDEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNumDEL.Click, pbNumDEL.Click
        SendKeys.Send("{BS}")
    End Sub

    ''' <summary>
    ''' {ENTER} is sent as a fixed code, bypassing EnviarTecla, so neither the key's label text nor
    ''' the Caps Lock state affects it.
    ''' </summary>
    Private Sub lblEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEnter.Click, pbEnter.Click
        SendKeys.Send("{ENTER}")
    End Sub

    ''' <summary>
    ''' A space is not a SendKeys special character, so it is sent literally; like delete and enter
    ''' it skips the Caps Lock handling in EnviarTecla.
    ''' </summary>
    Private Sub lblESPACIO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblESPACIO.Click, pbESPACIO.Click
        SendKeys.Send(" ")
    End Sub

    ''' <summary>
    ''' MouseDown fires before Click, so the pressed image shows while the button is held and the
    ''' matching MouseUp handler puts the normal image back. The parameter is EventArgs rather than
    ''' MouseEventArgs, which Visual Basic accepts for this event because the mouse data is not
    ''' used.
    ''' </summary>
    Private Sub lblNum1_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum1.MouseDown, pbNum1.MouseDown
        pbNum1.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblNum2_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum2.MouseDown, pbNum2.MouseDown
        pbNum2.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblNum3_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum3.MouseDown, pbNum3.MouseDown
        pbNum3.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblNum4_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum4.MouseDown, pbNum4.MouseDown
        pbNum4.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblNum5_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum5.MouseDown, pbNum5.MouseDown
        pbNum5.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblNum6_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum6.MouseDown, pbNum6.MouseDown
        pbNum6.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblNum7_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum7.MouseDown, pbNum7.MouseDown
        pbNum7.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblNum8_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum8.MouseDown, pbNum8.MouseDown
        pbNum8.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblNum9_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum9.MouseDown, pbNum9.MouseDown
        pbNum9.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    ''' <summary>
    ''' CambioCapsLock never changes the digit labels, so these keys look and type the same whether
    ''' the on-screen lock is on or off.
    ''' </summary>
    Private Sub lblNum0_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum0.MouseDown, pbNum0.MouseDown
        pbNum0.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    ''' <summary>
    ''' The pressed image always goes on the picture box, even when the press lands on the label, so
    ''' the key looks pressed whichever of its two controls was hit.
    ''' </summary>
    Private Sub lblQ_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblQ.MouseDown, pbQ.MouseDown
        pbQ.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblW_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblW.MouseDown, pbW.MouseDown
        pbW.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblE_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblE.MouseDown, pbE.MouseDown
        pbE.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    ''' <summary>
    ''' The comma, period and dash keys get the same pressed feedback; their label texts are left
    ''' alone by CambioCapsLock.
    ''' </summary>
    Private Sub lblCOMA_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCOMA.MouseDown, pbCOMA.MouseDown
        pbCOMA.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblPUNTO_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPUNTO.MouseDown, pbPUNTO.MouseDown
        pbPUNTO.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblGUION_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGUION.MouseDown, pbGUION.MouseDown
        pbGUION.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lbl_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_.MouseDown, pb_.MouseDown
        pb_.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblM_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblM.MouseDown, pbM.MouseDown
        pbM.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblN_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblN.MouseDown, pbN.MouseDown
        pbN.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblB_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblB.MouseDown, pbB.MouseDown
        pbB.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblV_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblV.MouseDown, pbV.MouseDown
        pbV.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblC_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblC.MouseDown, pbC.MouseDown
        pbC.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblX_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblX.MouseDown, pbX.MouseDown
        pbX.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblZ_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblZ.MouseDown, pbZ.MouseDown
        pbZ.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblÑ_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblÑ.MouseDown, pbÑ.MouseDown
        pbÑ.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblL_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblL.MouseDown, pbL.MouseDown
        pbL.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblK_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblK.MouseDown, pbK.MouseDown
        pbK.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblJ_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblJ.MouseDown, pbJ.MouseDown
        pbJ.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblH_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblH.MouseDown, pbH.MouseDown
        pbH.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblG_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblG.MouseDown, pbG.MouseDown
        pbG.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblF_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblF.MouseDown, pbF.MouseDown
        pbF.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblD_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblD.MouseDown, pbD.MouseDown
        pbD.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblS_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblS.MouseDown, pbS.MouseDown
        pbS.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblA_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblA.MouseDown, pbA.MouseDown
        pbA.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblP_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblP.MouseDown, pbP.MouseDown
        pbP.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblO_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblO.MouseDown, pbO.MouseDown
        pbO.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lbli_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbli.MouseDown, pbi.MouseDown
        pbi.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblU_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblU.MouseDown, pbU.MouseDown
        pbU.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblY_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblY.MouseDown, pbY.MouseDown
        pbY.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblT_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblT.MouseDown, pbT.MouseDown
        pbT.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblR_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblR.MouseDown, pbR.MouseDown
        pbR.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    ''' <summary>
    ''' Delete and enter share the square pressed image with the character keys; only the space bar
    ''' uses a separate, long image pair.
    ''' </summary>
    Private Sub lblNumDEL_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNumDEL.MouseDown, pbNumDEL.MouseDown
        pbNumDEL.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    Private Sub lblEnter_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEnter.MouseDown, pbEnter.MouseDown
        pbEnter.Image = My.Resources.Resources.btnTouchNegroPres
    End Sub

    ''' <summary>
    ''' The space bar uses the long pressed image, and its MouseUp restores the long released one; a
    ''' key must use the same pair on both events or its picture changes shape when released.
    ''' </summary>
    Private Sub lblESPACIO_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblESPACIO.MouseDown, pbESPACIO.MouseDown
        pbESPACIO.Image = My.Resources.Resources.btnTouchNegroLargoPres
    End Sub

    ''' <summary>
    ''' The control that got MouseDown captures the mouse, so this MouseUp arrives even if the
    ''' button is released outside the key, and the normal image is restored. It runs before Click,
    ''' so the key already looks released when its keystroke is sent.
    ''' </summary>
    Private Sub lblNum1_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum1.MouseUp, pbNum1.MouseUp
        pbNum1.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblNum2_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum2.MouseUp, pbNum2.MouseUp
        pbNum2.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblNum3_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum3.MouseUp, pbNum3.MouseUp
        pbNum3.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblNum4_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum4.MouseUp, pbNum4.MouseUp
        pbNum4.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblNum5_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum5.MouseUp, pbNum5.MouseUp
        pbNum5.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblNum6_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum6.MouseUp, pbNum6.MouseUp
        pbNum6.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblNum7_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum7.MouseUp, pbNum7.MouseUp
        pbNum7.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblNum8_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum8.MouseUp, pbNum8.MouseUp
        pbNum8.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblNum9_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum9.MouseUp, pbNum9.MouseUp
        pbNum9.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblNum0_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNum0.MouseUp, pbNum0.MouseUp
        pbNum0.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblQ_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblQ.MouseUp, pbQ.MouseUp
        pbQ.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblW_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblW.MouseUp, pbW.MouseUp
        pbW.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblE_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblE.MouseUp, pbE.MouseUp
        pbE.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblCOMA_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCOMA.MouseUp, pbCOMA.MouseUp
        pbCOMA.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblPUNTO_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPUNTO.MouseUp, pbPUNTO.MouseUp
        pbPUNTO.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblGUION_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGUION.MouseUp, pbGUION.MouseUp
        pbGUION.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    ''' <summary>
    ''' Each MouseUp handler must name the same picture box as its MouseDown twin; pointing it at
    ''' another key would leave this key stuck on the pressed image.
    ''' </summary>
    Private Sub lbl_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_.MouseUp, pb_.MouseUp
        pb_.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblM_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblM.MouseUp, pbM.MouseUp
        pbM.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblN_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblN.MouseUp, pbN.MouseUp
        pbN.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblB_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblB.MouseUp, pbB.MouseUp
        pbB.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblV_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblV.MouseUp, pbV.MouseUp
        pbV.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblC_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblC.MouseUp, pbC.MouseUp
        pbC.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblX_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblX.MouseUp, pbX.MouseUp
        pbX.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblZ_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblZ.MouseUp, pbZ.MouseUp
        pbZ.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblÑ_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblÑ.MouseUp, pbÑ.MouseUp
        pbÑ.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblL_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblL.MouseUp, pbL.MouseUp
        pbL.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblK_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblK.MouseUp, pbK.MouseUp
        pbK.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblJ_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblJ.MouseUp, pbJ.MouseUp
        pbJ.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblH_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblH.MouseUp, pbH.MouseUp
        pbH.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblG_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblG.MouseUp, pbG.MouseUp
        pbG.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblF_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblF.MouseUp, pbF.MouseUp
        pbF.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblD_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblD.MouseUp, pbD.MouseUp
        pbD.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblS_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblS.MouseUp, pbS.MouseUp
        pbS.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblA_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblA.MouseUp, pbA.MouseUp
        pbA.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblP_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblP.MouseUp, pbP.MouseUp
        pbP.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblO_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblO.MouseUp, pbO.MouseUp
        pbO.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lbli_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbli.MouseUp, pbi.MouseUp
        pbi.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblU_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblU.MouseUp, pbU.MouseUp
        pbU.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblY_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblY.MouseUp, pbY.MouseUp
        pbY.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblT_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblT.MouseUp, pbT.MouseUp
        pbT.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblR_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblR.MouseUp, pbR.MouseUp
        pbR.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    ''' <summary>
    ''' Delete follows the same press-and-release image cycle as the letters even though its Click
    ''' sends {BS} rather than label text.
    ''' </summary>
    Private Sub lblNumDEL_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNumDEL.MouseUp, pbNumDEL.MouseUp
        pbNumDEL.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    Private Sub lblEnter_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEnter.MouseUp, pbEnter.MouseUp
        pbEnter.Image = My.Resources.Resources.btnTouchNegro
    End Sub

    ''' <summary>
    ''' Restores the long released image that matches the long pressed one set on MouseDown for the
    ''' space bar.
    ''' </summary>
    Private Sub lblESPACIO_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblESPACIO.MouseUp, pbESPACIO.MouseUp
        pbESPACIO.Image = My.Resources.Resources.btnTouchNegroLargo
    End Sub

    ''' <summary>
    ''' Sends one key's text to the focused window while keeping the physical Caps Lock from
    ''' changing its case, so the typed character matches what the label shows.
    ''' </summary>
    Private Sub EnviarTecla(ByVal Tecla As String)
        ' My.Computer.Keyboard.CapsLock reads the real keyboard state, which is separate from the
        ' BloqMayus flag that drives the labels; the two can differ at any time.
        If My.Computer.Keyboard.CapsLock Then
            ' {CAPSLOCK} toggles the lock off before the text is sent, so the label's case is
            ' typed as shown and Caps Lock is left off afterwards. Example: Caps Lock on and
            ' lblA.Text = "a" sends {CAPSLOCK}a, producing "a"; the next key press then finds Caps
            ' Lock off and takes the Else branch.
            SendKeys.Send("{CAPSLOCK}" & Tecla)
        Else
            ' With Caps Lock off the text goes out unchanged, so a label reading "A" types a
            ' capital and one reading "a" a small letter.
            SendKeys.Send(Tecla)
        End If
    End Sub

    ''' <summary>
    ''' Applies the on-screen lock state: shows the caps-lock key pressed or released and rewrites
    ''' the 27 letter labels, A to Z plus Ñ, to the matching case. Because the click handlers send
    ''' label text, the typed case only follows BloqMayus after this has run.
    ''' </summary>
    Private Sub CambioCapsLock()
        ' BloqMayus is read once, so the caps-lock picture and every letter label are set from the
        ' same value.
        If BloqMayus Then
            ' The caps-lock key's picture shows pressed for as long as this branch was the last to
            ' run, marking the lock as engaged.
            pbBlokMay.Image = My.Resources.Resources.btnTouchNegroPres
            ' Each letter label gets its capital; the digit, comma, period, dash and lbl_ labels
            ' are not touched, so those keys type the same in either state.
            lblQ.Text = "Q"
            lblW.Text = "W"
            lblE.Text = "E"
            lblR.Text = "R"
            lblT.Text = "T"
            lblY.Text = "Y"
            lblU.Text = "U"
            lbli.Text = "I"
            lblO.Text = "O"
            lblP.Text = "P"
            lblA.Text = "A"
            lblS.Text = "S"
            lblD.Text = "D"
            lblF.Text = "F"
            lblG.Text = "G"
            lblH.Text = "H"
            lblJ.Text = "J"
            lblK.Text = "K"
            lblL.Text = "L"
            ' Ñ is set here too, so that letter follows the same case as the rest of its row.
            lblÑ.Text = "Ñ"
            lblZ.Text = "Z"
            lblX.Text = "X"
            lblC.Text = "C"
            lblV.Text = "V"
            lblB.Text = "B"
            lblN.Text = "N"
            lblM.Text = "M"
        Else
            ' Lower case: the caps-lock key shows its released image, and each letter label gets
            ' its small letter, which EnviarTecla then types as is.
            pbBlokMay.Image = My.Resources.Resources.btnTouchNegro
            lblQ.Text = "q"
            lblW.Text = "w"
            lblE.Text = "e"
            lblR.Text = "r"
            lblT.Text = "t"
            lblY.Text = "y"
            lblU.Text = "u"
            lbli.Text = "i"
            lblO.Text = "o"
            lblP.Text = "p"
            lblA.Text = "a"
            lblS.Text = "s"
            lblD.Text = "d"
            lblF.Text = "f"
            lblG.Text = "g"
            lblH.Text = "h"
            lblJ.Text = "j"
            lblK.Text = "k"
            lblL.Text = "l"
            ' "ñ" is the lower-case form set for lblÑ, matching "Ñ" in the upper-case branch
            ' above.
            lblÑ.Text = "ñ"
            lblZ.Text = "z"
            lblX.Text = "x"
            lblC.Text = "c"
            lblV.Text = "v"
            lblB.Text = "b"
            lblN.Text = "n"
            lblM.Text = "m"
        End If
    End Sub

End Class
End Namespace
