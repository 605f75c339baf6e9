' Turns clicks on an on-screen keyboard into keystrokes for whichever window is active. Each key
' is a label paired with a picture box, and both raise the same handler. Digits are sent directly
' with SendKeys.Send. Letters and punctuation pass the label's current text to EnviarTecla. The
' caps-lock key flips BloqMayus and then calls CambioCapsLock.
Namespace WinFormsGUI
Partial Public Class CtlTecladoAlfaNum
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The flag is flipped before CambioCapsLock runs, so that routine sees the new state; two
    ''' clicks return it to where it started.
    ''' </summary>
    Private Sub lblBlokMay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBlokMay.Click, pbBlokMay.Click
        BloqMayus = Not BloqMayus
        CambioCapsLock()
    End Sub

    Private Sub lblNum1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum1.Click, pbNum1.Click
        ' Digits bypass EnviarTecla and go straight to SendKeys.Send, so BloqMayus never changes
        ' what they send; plain digits have no special meaning in SendKeys syntax.
        SendKeys.Send("1")
    End Sub

    Private Sub lblNum2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum2.Click, pbNum2.Click
        SendKeys.Send("2")
    End Sub

    Private Sub lblNum3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum3.Click, pbNum3.Click
        SendKeys.Send("3")
    End Sub

    Private Sub lblNum4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum4.Click, pbNum4.Click
        SendKeys.Send("4")
    End Sub

    Private Sub lblNum5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum5.Click, pbNum5.Click
        SendKeys.Send("5")
    End Sub

    Private Sub lblNum6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum6.Click, pbNum6.Click
        SendKeys.Send("6")
    End Sub

    Private Sub lblNum7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum7.Click, pbNum7.Click
        SendKeys.Send("7")
    End Sub

    Private Sub lblNum8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum8.Click, pbNum8.Click
        SendKeys.Send("8")
    End Sub

    Private Sub lblNum9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum9.Click, pbNum9.Click
        SendKeys.Send("9")
    End Sub

    Private Sub lblNum0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum0.Click, pbNum0.Click
        SendKeys.Send("0")
    End Sub


    Private Sub lblQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblQ.Click, pbQ.Click
        ' The text is read from lblQ at click time rather than fixed, so whatever the label shows
        ' then is what EnviarTecla receives.
        EnviarTecla(lblQ.Text)
    End Sub

    Private Sub lblW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblW.Click, pbW.Click
        EnviarTecla(lblW.Text)
    End Sub

    Private Sub lblE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblE.Click, pbE.Click
        EnviarTecla(lblE.Text)
    End Sub

    ''' <summary>
    ''' Punctuation uses the same label-text route as the letters.
    ''' </summary>
    Private Sub lblCOMA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCOMA.Click, pbCOMA.Click
        EnviarTecla(lblCOMA.Text)
    End Sub
    Private Sub lblPUNTO_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPUNTO.Click, pbPUNTO.Click
        EnviarTecla(lblPUNTO.Text)
    End Sub


    ''' <summary>
    ''' As with comma and period, lblGUION.Text is read at click time and passed to EnviarTecla.
    ''' </summary>
    Private Sub lblGUION_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGUION.Click, pbGUION.Click
        EnviarTecla(lblGUION.Text)
    End Sub

End Class
End Namespace
