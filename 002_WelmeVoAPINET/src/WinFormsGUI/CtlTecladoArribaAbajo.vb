' Touch control that turns taps on the up and down picture boxes into Up and Down arrow
' keystrokes, and shows each button as pressed while the mouse is held down on it.
Namespace WinFormsGUI
Public Class CtlTecladoArribaAbajo

    'Ascender en la lista
    Private Sub pbArriba_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbArriba.Click, pbFlechaArriba.Click
        ' The keystroke goes to whichever control has keyboard focus, not to this control.
        SendKeys.Send("{UP}")
    End Sub

    'Descender en la lista
    Private Sub pbAbajo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbAbajo.Click, pbFlechaAbajo.Click
        SendKeys.Send("{DOWN}")
    End Sub


    Private Sub pbArriba_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbArriba.MouseDown, pbFlechaArriba.MouseDown
        ' A press on the arrow image also swaps the image of pbArriba only.
        pbArriba.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbAbajo_Down(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbAbajo.MouseDown, pbFlechaAbajo.MouseDown
        pbAbajo.Image = My.Resources.btnTouchNegroPres
    End Sub

    Private Sub pbArriba_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbArriba.MouseUp, pbFlechaArriba.MouseUp
        ' Restores the released image set on mouse down.
        pbArriba.Image = My.Resources.btnTouchNegro
    End Sub

    Private Sub pbAbajo_Up(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbAbajo.MouseUp, pbFlechaAbajo.MouseUp
        pbAbajo.Image = My.Resources.btnTouchNegro
    End Sub
End Class
End Namespace
