Namespace WinFormsGUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlTecladoNum
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblNumDEL = New System.Windows.Forms.Label()
        Me.lblNum0 = New System.Windows.Forms.Label()
        Me.lblNum3 = New System.Windows.Forms.Label()
        Me.lblNum6 = New System.Windows.Forms.Label()
        Me.lblNum9 = New System.Windows.Forms.Label()
        Me.lblNum2 = New System.Windows.Forms.Label()
        Me.lblNum5 = New System.Windows.Forms.Label()
        Me.lblNum8 = New System.Windows.Forms.Label()
        Me.lblNum1 = New System.Windows.Forms.Label()
        Me.lblNum4 = New System.Windows.Forms.Label()
        Me.lblNum7 = New System.Windows.Forms.Label()
        Me.pbNumDEL = New System.Windows.Forms.PictureBox()
        Me.pbNum0 = New System.Windows.Forms.PictureBox()
        Me.pbNum3 = New System.Windows.Forms.PictureBox()
        Me.pbNum6 = New System.Windows.Forms.PictureBox()
        Me.pbNum9 = New System.Windows.Forms.PictureBox()
        Me.pbNum2 = New System.Windows.Forms.PictureBox()
        Me.pbNum5 = New System.Windows.Forms.PictureBox()
        Me.pbNum8 = New System.Windows.Forms.PictureBox()
        Me.pbNum1 = New System.Windows.Forms.PictureBox()
        Me.pbNum4 = New System.Windows.Forms.PictureBox()
        Me.pbNum7 = New System.Windows.Forms.PictureBox()
        CType(Me.pbNumDEL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNumDEL
        '
        Me.lblNumDEL.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNumDEL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblNumDEL.ForeColor = System.Drawing.Color.White
        Me.lblNumDEL.Location = New System.Drawing.Point(117, 173)
        Me.lblNumDEL.Name = "lblNumDEL"
        Me.lblNumDEL.Size = New System.Drawing.Size(35, 27)
        Me.lblNumDEL.TabIndex = 60
        Me.lblNumDEL.Text = "Supr"
        Me.lblNumDEL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNum0
        '
        Me.lblNum0.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum0.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum0.ForeColor = System.Drawing.Color.White
        Me.lblNum0.Location = New System.Drawing.Point(14, 175)
        Me.lblNum0.Name = "lblNum0"
        Me.lblNum0.Size = New System.Drawing.Size(78, 26)
        Me.lblNum0.TabIndex = 58
        Me.lblNum0.Text = "0"
        '
        'lblNum3
        '
        Me.lblNum3.AutoSize = True
        Me.lblNum3.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum3.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum3.ForeColor = System.Drawing.Color.White
        Me.lblNum3.Location = New System.Drawing.Point(122, 121)
        Me.lblNum3.Name = "lblNum3"
        Me.lblNum3.Size = New System.Drawing.Size(24, 26)
        Me.lblNum3.TabIndex = 56
        Me.lblNum3.Text = "3"
        '
        'lblNum6
        '
        Me.lblNum6.AutoSize = True
        Me.lblNum6.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum6.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum6.ForeColor = System.Drawing.Color.White
        Me.lblNum6.Location = New System.Drawing.Point(122, 68)
        Me.lblNum6.Name = "lblNum6"
        Me.lblNum6.Size = New System.Drawing.Size(24, 26)
        Me.lblNum6.TabIndex = 54
        Me.lblNum6.Text = "6"
        '
        'lblNum9
        '
        Me.lblNum9.AutoSize = True
        Me.lblNum9.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum9.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum9.ForeColor = System.Drawing.Color.White
        Me.lblNum9.Location = New System.Drawing.Point(122, 15)
        Me.lblNum9.Name = "lblNum9"
        Me.lblNum9.Size = New System.Drawing.Size(24, 26)
        Me.lblNum9.TabIndex = 52
        Me.lblNum9.Text = "9"
        '
        'lblNum2
        '
        Me.lblNum2.AutoSize = True
        Me.lblNum2.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum2.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum2.ForeColor = System.Drawing.Color.White
        Me.lblNum2.Location = New System.Drawing.Point(68, 121)
        Me.lblNum2.Name = "lblNum2"
        Me.lblNum2.Size = New System.Drawing.Size(24, 26)
        Me.lblNum2.TabIndex = 50
        Me.lblNum2.Text = "2"
        '
        'lblNum5
        '
        Me.lblNum5.AutoSize = True
        Me.lblNum5.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum5.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum5.ForeColor = System.Drawing.Color.White
        Me.lblNum5.Location = New System.Drawing.Point(68, 68)
        Me.lblNum5.Name = "lblNum5"
        Me.lblNum5.Size = New System.Drawing.Size(24, 26)
        Me.lblNum5.TabIndex = 48
        Me.lblNum5.Text = "5"
        '
        'lblNum8
        '
        Me.lblNum8.AutoSize = True
        Me.lblNum8.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum8.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum8.ForeColor = System.Drawing.Color.White
        Me.lblNum8.Location = New System.Drawing.Point(68, 15)
        Me.lblNum8.Name = "lblNum8"
        Me.lblNum8.Size = New System.Drawing.Size(24, 26)
        Me.lblNum8.TabIndex = 46
        Me.lblNum8.Text = "8"
        '
        'lblNum1
        '
        Me.lblNum1.AutoSize = True
        Me.lblNum1.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum1.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum1.ForeColor = System.Drawing.Color.White
        Me.lblNum1.Location = New System.Drawing.Point(14, 121)
        Me.lblNum1.Name = "lblNum1"
        Me.lblNum1.Size = New System.Drawing.Size(24, 26)
        Me.lblNum1.TabIndex = 44
        Me.lblNum1.Text = "1"
        Me.lblNum1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNum4
        '
        Me.lblNum4.AutoSize = True
        Me.lblNum4.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum4.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum4.ForeColor = System.Drawing.Color.White
        Me.lblNum4.Location = New System.Drawing.Point(14, 68)
        Me.lblNum4.Name = "lblNum4"
        Me.lblNum4.Size = New System.Drawing.Size(24, 26)
        Me.lblNum4.TabIndex = 42
        Me.lblNum4.Text = "4"
        '
        'lblNum7
        '
        Me.lblNum7.AutoSize = True
        Me.lblNum7.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum7.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblNum7.ForeColor = System.Drawing.Color.White
        Me.lblNum7.Location = New System.Drawing.Point(14, 15)
        Me.lblNum7.Name = "lblNum7"
        Me.lblNum7.Size = New System.Drawing.Size(24, 26)
        Me.lblNum7.TabIndex = 40
        Me.lblNum7.Text = "7"
        '
        'pbNumDEL
        '
        Me.pbNumDEL.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNumDEL.Location = New System.Drawing.Point(108, 161)
        Me.pbNumDEL.Name = "pbNumDEL"
        Me.pbNumDEL.Size = New System.Drawing.Size(54, 53)
        Me.pbNumDEL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNumDEL.TabIndex = 59
        Me.pbNumDEL.TabStop = False
        '
        'pbNum0
        '
        Me.pbNum0.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum0.Location = New System.Drawing.Point(0, 161)
        Me.pbNum0.Name = "pbNum0"
        Me.pbNum0.Size = New System.Drawing.Size(108, 53)
        Me.pbNum0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum0.TabIndex = 57
        Me.pbNum0.TabStop = False
        '
        'pbNum3
        '
        Me.pbNum3.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum3.Location = New System.Drawing.Point(108, 108)
        Me.pbNum3.Name = "pbNum3"
        Me.pbNum3.Size = New System.Drawing.Size(54, 53)
        Me.pbNum3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum3.TabIndex = 55
        Me.pbNum3.TabStop = False
        '
        'pbNum6
        '
        Me.pbNum6.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum6.Location = New System.Drawing.Point(108, 55)
        Me.pbNum6.Name = "pbNum6"
        Me.pbNum6.Size = New System.Drawing.Size(54, 53)
        Me.pbNum6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum6.TabIndex = 53
        Me.pbNum6.TabStop = False
        '
        'pbNum9
        '
        Me.pbNum9.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum9.Location = New System.Drawing.Point(108, 2)
        Me.pbNum9.Name = "pbNum9"
        Me.pbNum9.Size = New System.Drawing.Size(54, 53)
        Me.pbNum9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum9.TabIndex = 51
        Me.pbNum9.TabStop = False
        '
        'pbNum2
        '
        Me.pbNum2.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum2.Location = New System.Drawing.Point(54, 108)
        Me.pbNum2.Name = "pbNum2"
        Me.pbNum2.Size = New System.Drawing.Size(54, 53)
        Me.pbNum2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum2.TabIndex = 49
        Me.pbNum2.TabStop = False
        '
        'pbNum5
        '
        Me.pbNum5.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum5.Location = New System.Drawing.Point(54, 55)
        Me.pbNum5.Name = "pbNum5"
        Me.pbNum5.Size = New System.Drawing.Size(54, 53)
        Me.pbNum5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum5.TabIndex = 47
        Me.pbNum5.TabStop = False
        '
        'pbNum8
        '
        Me.pbNum8.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum8.Location = New System.Drawing.Point(54, 2)
        Me.pbNum8.Name = "pbNum8"
        Me.pbNum8.Size = New System.Drawing.Size(54, 53)
        Me.pbNum8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum8.TabIndex = 45
        Me.pbNum8.TabStop = False
        '
        'pbNum1
        '
        Me.pbNum1.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum1.Location = New System.Drawing.Point(0, 108)
        Me.pbNum1.Name = "pbNum1"
        Me.pbNum1.Size = New System.Drawing.Size(54, 53)
        Me.pbNum1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum1.TabIndex = 43
        Me.pbNum1.TabStop = False
        '
        'pbNum4
        '
        Me.pbNum4.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum4.Location = New System.Drawing.Point(0, 55)
        Me.pbNum4.Name = "pbNum4"
        Me.pbNum4.Size = New System.Drawing.Size(54, 53)
        Me.pbNum4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum4.TabIndex = 41
        Me.pbNum4.TabStop = False
        '
        'pbNum7
        '
        Me.pbNum7.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum7.Location = New System.Drawing.Point(0, 2)
        Me.pbNum7.Name = "pbNum7"
        Me.pbNum7.Size = New System.Drawing.Size(54, 53)
        Me.pbNum7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum7.TabIndex = 39
        Me.pbNum7.TabStop = False
        '
        'CtlTecladoNum
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Controls.Add(Me.lblNumDEL)
        Me.Controls.Add(Me.pbNumDEL)
        Me.Controls.Add(Me.lblNum0)
        Me.Controls.Add(Me.pbNum0)
        Me.Controls.Add(Me.lblNum3)
        Me.Controls.Add(Me.pbNum3)
        Me.Controls.Add(Me.lblNum6)
        Me.Controls.Add(Me.pbNum6)
        Me.Controls.Add(Me.lblNum9)
        Me.Controls.Add(Me.pbNum9)
        Me.Controls.Add(Me.lblNum2)
        Me.Controls.Add(Me.pbNum2)
        Me.Controls.Add(Me.lblNum5)
        Me.Controls.Add(Me.pbNum5)
        Me.Controls.Add(Me.lblNum8)
        Me.Controls.Add(Me.pbNum8)
        Me.Controls.Add(Me.lblNum1)
        Me.Controls.Add(Me.pbNum1)
        Me.Controls.Add(Me.lblNum4)
        Me.Controls.Add(Me.pbNum4)
        Me.Controls.Add(Me.lblNum7)
        Me.Controls.Add(Me.pbNum7)
        Me.Name = "CtlTecladoNum"
        Me.Size = New System.Drawing.Size(164, 216)
        CType(Me.pbNumDEL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNumDEL As System.Windows.Forms.Label
    Friend WithEvents pbNumDEL As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum0 As System.Windows.Forms.Label
    Friend WithEvents pbNum0 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum3 As System.Windows.Forms.Label
    Friend WithEvents pbNum3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum6 As System.Windows.Forms.Label
    Friend WithEvents pbNum6 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum9 As System.Windows.Forms.Label
    Friend WithEvents pbNum9 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum2 As System.Windows.Forms.Label
    Friend WithEvents pbNum2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum5 As System.Windows.Forms.Label
    Friend WithEvents pbNum5 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum8 As System.Windows.Forms.Label
    Friend WithEvents pbNum8 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum1 As System.Windows.Forms.Label
    Friend WithEvents pbNum1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum4 As System.Windows.Forms.Label
    Friend WithEvents pbNum4 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNum7 As System.Windows.Forms.Label
    Friend WithEvents pbNum7 As System.Windows.Forms.PictureBox

End Class
End Namespace
