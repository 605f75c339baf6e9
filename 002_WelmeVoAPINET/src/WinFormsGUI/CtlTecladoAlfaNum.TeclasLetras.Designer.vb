Namespace WinFormsGUI
Partial Class CtlTecladoAlfaNum
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents pbM As System.Windows.Forms.PictureBox
    Friend WithEvents pbNum6 As System.Windows.Forms.PictureBox
    Friend WithEvents lblN As System.Windows.Forms.Label
    Friend WithEvents pbNum3 As System.Windows.Forms.PictureBox
    Friend WithEvents pbN As System.Windows.Forms.PictureBox
    Friend WithEvents pbNum0 As System.Windows.Forms.PictureBox
    Friend WithEvents lblB As System.Windows.Forms.Label
    Friend WithEvents pbB As System.Windows.Forms.PictureBox
    Friend WithEvents lblV As System.Windows.Forms.Label
    Friend WithEvents pbV As System.Windows.Forms.PictureBox
    Friend WithEvents lblC As System.Windows.Forms.Label
    Friend WithEvents pbC As System.Windows.Forms.PictureBox
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents pbX As System.Windows.Forms.PictureBox
    Friend WithEvents lblZ As System.Windows.Forms.Label
    Friend WithEvents pbZ As System.Windows.Forms.PictureBox
    Friend WithEvents lblL As System.Windows.Forms.Label
    Friend WithEvents pbL As System.Windows.Forms.PictureBox
    Friend WithEvents lblK As System.Windows.Forms.Label
    Friend WithEvents pbK As System.Windows.Forms.PictureBox
    Friend WithEvents lblJ As System.Windows.Forms.Label
    Friend WithEvents pbJ As System.Windows.Forms.PictureBox
    Friend WithEvents lblH As System.Windows.Forms.Label
    Friend WithEvents pbH As System.Windows.Forms.PictureBox
    Friend WithEvents lblG As System.Windows.Forms.Label
    Friend WithEvents pbG As System.Windows.Forms.PictureBox
    Friend WithEvents lblF As System.Windows.Forms.Label
    Friend WithEvents pbF As System.Windows.Forms.PictureBox
    Friend WithEvents lblD As System.Windows.Forms.Label
    Friend WithEvents pbD As System.Windows.Forms.PictureBox
    Friend WithEvents lblS As System.Windows.Forms.Label
End Class
End Namespace
