Namespace WinFormsGUI
Partial Class CtlTecladoAlfaNum
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents lblNum0 As System.Windows.Forms.Label
    Friend WithEvents lblNum3 As System.Windows.Forms.Label
    Friend WithEvents lblNum6 As System.Windows.Forms.Label
    Friend WithEvents lblBlokMay As System.Windows.Forms.Label
    Friend WithEvents lblNum9 As System.Windows.Forms.Label
    Friend WithEvents pbBlokMay As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum2 As System.Windows.Forms.Label
    Friend WithEvents lblEnter As System.Windows.Forms.Label
    Friend WithEvents lblNum5 As System.Windows.Forms.Label
    Friend WithEvents pbEnter As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum8 As System.Windows.Forms.Label
    Friend WithEvents lblÑ As System.Windows.Forms.Label
    Friend WithEvents lblNum1 As System.Windows.Forms.Label
    Friend WithEvents lblNum4 As System.Windows.Forms.Label
    Friend WithEvents pbÑ As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum7 As System.Windows.Forms.Label
    Friend WithEvents lblESPACIO As System.Windows.Forms.Label
    Friend WithEvents pbNum1 As System.Windows.Forms.PictureBox
    Friend WithEvents pbESPACIO As System.Windows.Forms.PictureBox
    Friend WithEvents pbNum7 As System.Windows.Forms.PictureBox
    Friend WithEvents lblPUNTO As System.Windows.Forms.Label
    Friend WithEvents pbNum4 As System.Windows.Forms.PictureBox
    Friend WithEvents pbPUNTO As System.Windows.Forms.PictureBox
    Friend WithEvents pbNum8 As System.Windows.Forms.PictureBox
    Friend WithEvents lblCOMA As System.Windows.Forms.Label
    Friend WithEvents pbNum5 As System.Windows.Forms.PictureBox
    Friend WithEvents pbCOMA As System.Windows.Forms.PictureBox
    Friend WithEvents pbNum2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblM As System.Windows.Forms.Label
    Friend WithEvents pbNum9 As System.Windows.Forms.PictureBox

End Class
End Namespace
