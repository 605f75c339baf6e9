' An on-screen numeric keypad user control types into other controls. Each key pairs a picture box
' with a label: digits 0 to 9 and a backspace key. A click on either part injects that key's
' keystroke through SendKeys, which delivers it to the control holding keyboard focus at that
' moment. MouseDown and MouseUp handlers swap the key's image between a pressed and a normal
' resource, so the key looks held down until it is released. Each handler is wired to both the
' image and the label of its key, so pressing on the text or on the picture behaves the same. No
' state is kept besides the images shown.
Namespace WinFormsGUI
Public Class CtlTecladoNum

#Region " EVENTO SEND KEYS VIRTUAL PARA LOS NUMEROS "

    ''' <summary>
    ''' Pressing the key sends the character "0" as a real keystroke rather than editing any text
    ''' box directly. Whichever control has focus, such as a text box on the hosting form, receives
    ''' it exactly as if it were typed.
    ''' </summary>
    Private Sub pbNum0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum0.Click, pbNum0.Click
        SendKeys.Send("0")
    End Sub

    Private Sub pbNum1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum1.Click, pbNum1.Click
        SendKeys.Send("1")
    End Sub

    Private Sub pbNum2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum2.Click, pbNum2.Click
        SendKeys.Send("2")
    End Sub

    Private Sub pbNum3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum3.Click, pbNum3.Click
        SendKeys.Send("3")
    End Sub

    Private Sub pbNum4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum4.Click, pbNum4.Click
        SendKeys.Send("4")
    End Sub

    ''' <summary>
    ''' Each digit handler follows the same pattern and differs only in the character sent. Adding a
    ''' key means wiring both its image and its label in the Handles clause.
    ''' </summary>
    Private Sub pbNum5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum5.Click, pbNum5.Click
        SendKeys.Send("5")
    End Sub

    Private Sub pbNum6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum6.Click, pbNum6.Click
        SendKeys.Send("6")
    End Sub

    Private Sub pbNum7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum7.Click, pbNum7.Click
        SendKeys.Send("7")
    End Sub

    Private Sub pbNum8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum8.Click, pbNum8.Click
        SendKeys.Send("8")
    End Sub

    Private Sub pbNum9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNum9.Click, pbNum9.Click
        SendKeys.Send("9")
    End Sub

    ''' <summary>
    ''' "{BS}" is the SendKeys code for Backspace. It removes the character to the left of the caret
    ''' in the focused control, whereas "{DEL}" would remove the one to its right.
    ''' </summary>
    Private Sub pbNumDEL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNumDEL.Click, pbNumDEL.Click
        SendKeys.Send("{BS}")
    End Sub

#End Region

#Region " EVENTOS MOUSEDOWN VIRTUAL PARA EL TECLADO NUMERICO "
    ''' <summary>
    ''' These handlers take plain EventArgs, which VB accepts for MouseDown through relaxed delegate
    ''' conversion. As a result, no mouse button is checked, and any button shows the pressed image.
    ''' Only the picture box image changes, even when the press lands on the label.
    ''' </summary>
    Private Sub pbNum0_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum0.MouseDown, lblNum0.MouseDown
        pbNum0.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbNum1_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum1.MouseDown, lblNum1.MouseDown
        pbNum1.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbNum2_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum2.MouseDown, lblNum2.MouseDown
        pbNum2.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbNum3_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum3.MouseDown, lblNum3.MouseDown
        pbNum3.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbNum4_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum4.MouseDown, lblNum4.MouseDown
        pbNum4.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbNum5_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum5.MouseDown, lblNum5.MouseDown
        pbNum5.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbNum6_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum6.MouseDown, lblNum6.MouseDown
        pbNum6.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbNum7_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum7.MouseDown, lblNum7.MouseDown
        pbNum7.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbNum8_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum8.MouseDown, lblNum8.MouseDown
        pbNum8.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbNum9_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum9.MouseDown, lblNum9.MouseDown
        pbNum9.Image = My.Resources.btnTouchNegroPres
    End Sub

    ''' <summary>
    ''' The backspace key uses the same pressed image as the digits.
    ''' </summary>
    Private Sub pbNumDEL_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNumDEL.MouseDown, lblNumDEL.MouseDown
        pbNumDEL.Image = My.Resources.btnTouchNegroPres
    End Sub

#End Region

#Region " EVENTOS MOUSEUP VIRTUAL PARA EL TECLADO NUMERICO "

    ''' <summary>
    ''' Mouse capture sends MouseUp to the control that received MouseDown, even when the button is
    ''' released outside it. The normal image is therefore restored either way. Click, which sends
    ''' the keystroke, fires after this only when the release stays over the control.
    ''' </summary>
    Private Sub pbNum0_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum0.MouseUp, lblNum0.MouseUp
        pbNum0.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbNum1_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum1.MouseUp, lblNum1.MouseUp
        pbNum1.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbNum2_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum2.MouseUp, lblNum2.MouseUp
        pbNum2.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbNum3_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum3.MouseUp, lblNum3.MouseUp
        pbNum3.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbNum4_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum4.MouseUp, lblNum4.MouseUp
        pbNum4.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbNum5_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum5.MouseUp, lblNum5.MouseUp
        pbNum5.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbNum6_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum6.MouseUp, lblNum6.MouseUp
        pbNum6.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbNum7_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum7.MouseUp, lblNum7.MouseUp
        pbNum7.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbNum8_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum8.MouseUp, lblNum8.MouseUp
        pbNum8.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbNum9_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNum9.MouseUp, lblNum9.MouseUp
        pbNum9.Image = My.Resources.btnTouchNegro
    End Sub

    ''' <summary>
    ''' Both the pressed and the normal image come from the same resource pair for every key.
    ''' Changing the look of the keys means replacing these two resources rather than editing each
    ''' handler.
    ''' </summary>
    Private Sub pbNumDEL_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbNumDEL.MouseUp, lblNumDEL.MouseUp
        pbNumDEL.Image = My.Resources.btnTouchNegro
    End Sub

#End Region

End Class
End Namespace
