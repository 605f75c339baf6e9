Namespace WinFormsGUI
Partial Class CtlTecladoAlfaNum
    Inherits System.Windows.Forms.UserControl

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblNum0 = New System.Windows.Forms.Label()
        Me.lblNum3 = New System.Windows.Forms.Label()
        Me.lblNum6 = New System.Windows.Forms.Label()
        Me.lblBlokMay = New System.Windows.Forms.Label()
        Me.lblNum9 = New System.Windows.Forms.Label()
        Me.lblNum2 = New System.Windows.Forms.Label()
        Me.lblEnter = New System.Windows.Forms.Label()
        Me.lblNum5 = New System.Windows.Forms.Label()
        Me.lblNum8 = New System.Windows.Forms.Label()
        Me.lblÑ = New System.Windows.Forms.Label()
        Me.lblNum1 = New System.Windows.Forms.Label()
        Me.lblNum4 = New System.Windows.Forms.Label()
        Me.lblNum7 = New System.Windows.Forms.Label()
        Me.lblESPACIO = New System.Windows.Forms.Label()
        Me.lblPUNTO = New System.Windows.Forms.Label()
        Me.lblCOMA = New System.Windows.Forms.Label()
        Me.lblM = New System.Windows.Forms.Label()
        Me.lblN = New System.Windows.Forms.Label()
        Me.lblB = New System.Windows.Forms.Label()
        Me.lblV = New System.Windows.Forms.Label()
        Me.lblC = New System.Windows.Forms.Label()
        Me.lblX = New System.Windows.Forms.Label()
        Me.lblZ = New System.Windows.Forms.Label()
        Me.lblL = New System.Windows.Forms.Label()
        Me.lblK = New System.Windows.Forms.Label()
        Me.lblJ = New System.Windows.Forms.Label()
        Me.lblH = New System.Windows.Forms.Label()
        Me.lblG = New System.Windows.Forms.Label()
        Me.lblF = New System.Windows.Forms.Label()
        Me.lblD = New System.Windows.Forms.Label()
        Me.lblS = New System.Windows.Forms.Label()
        Me.lblA = New System.Windows.Forms.Label()
        Me.lblP = New System.Windows.Forms.Label()
        Me.lblO = New System.Windows.Forms.Label()
        Me.lblGUION = New System.Windows.Forms.Label()
        Me.lbli = New System.Windows.Forms.Label()
        Me.lblU = New System.Windows.Forms.Label()
        Me.lblY = New System.Windows.Forms.Label()
        Me.lblT = New System.Windows.Forms.Label()
        Me.lblR = New System.Windows.Forms.Label()
        Me.lblE = New System.Windows.Forms.Label()
        Me.lblW = New System.Windows.Forms.Label()
        Me.lblQ = New System.Windows.Forms.Label()
        Me.lblNumDEL = New System.Windows.Forms.Label()
        Me.lbl_ = New System.Windows.Forms.Label()
        Me.pb_ = New System.Windows.Forms.PictureBox()
        Me.pbBlokMay = New System.Windows.Forms.PictureBox()
        Me.pbEnter = New System.Windows.Forms.PictureBox()
        Me.pbÑ = New System.Windows.Forms.PictureBox()
        Me.pbNum1 = New System.Windows.Forms.PictureBox()
        Me.pbESPACIO = New System.Windows.Forms.PictureBox()
        Me.pbNum7 = New System.Windows.Forms.PictureBox()
        Me.pbNum4 = New System.Windows.Forms.PictureBox()
        Me.pbPUNTO = New System.Windows.Forms.PictureBox()
        Me.pbNum8 = New System.Windows.Forms.PictureBox()
        Me.pbNum5 = New System.Windows.Forms.PictureBox()
        Me.pbCOMA = New System.Windows.Forms.PictureBox()
        Me.pbNum2 = New System.Windows.Forms.PictureBox()
        Me.pbNum9 = New System.Windows.Forms.PictureBox()
        Me.pbM = New System.Windows.Forms.PictureBox()
        Me.pbNum6 = New System.Windows.Forms.PictureBox()
        Me.pbNum3 = New System.Windows.Forms.PictureBox()
        Me.pbN = New System.Windows.Forms.PictureBox()
        Me.pbNum0 = New System.Windows.Forms.PictureBox()
        Me.pbB = New System.Windows.Forms.PictureBox()
        Me.pbV = New System.Windows.Forms.PictureBox()
        Me.pbC = New System.Windows.Forms.PictureBox()
        Me.pbX = New System.Windows.Forms.PictureBox()
        Me.pbZ = New System.Windows.Forms.PictureBox()
        Me.pbL = New System.Windows.Forms.PictureBox()
        Me.pbK = New System.Windows.Forms.PictureBox()
        Me.pbJ = New System.Windows.Forms.PictureBox()
        Me.pbH = New System.Windows.Forms.PictureBox()
        Me.pbG = New System.Windows.Forms.PictureBox()
        Me.pbF = New System.Windows.Forms.PictureBox()
        Me.pbD = New System.Windows.Forms.PictureBox()
        Me.pbS = New System.Windows.Forms.PictureBox()
        Me.pbA = New System.Windows.Forms.PictureBox()
        Me.pbP = New System.Windows.Forms.PictureBox()
        Me.pbO = New System.Windows.Forms.PictureBox()
        Me.pbGUION = New System.Windows.Forms.PictureBox()
        Me.pbi = New System.Windows.Forms.PictureBox()
        Me.pbU = New System.Windows.Forms.PictureBox()
        Me.pbY = New System.Windows.Forms.PictureBox()
        Me.pbT = New System.Windows.Forms.PictureBox()
        Me.pbR = New System.Windows.Forms.PictureBox()
        Me.pbE = New System.Windows.Forms.PictureBox()
        Me.pbW = New System.Windows.Forms.PictureBox()
        Me.pbQ = New System.Windows.Forms.PictureBox()
        Me.pbNumDEL = New System.Windows.Forms.PictureBox()
        CType(Me.pb_, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBlokMay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbEnter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbÑ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbESPACIO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbPUNTO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCOMA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNum0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbGUION, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNumDEL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNum0
        '
        Me.lblNum0.AutoSize = True
        Me.lblNum0.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum0.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum0.ForeColor = System.Drawing.Color.White
        Me.lblNum0.Location = New System.Drawing.Point(501, 14)
        Me.lblNum0.Name = "lblNum0"
        Me.lblNum0.Size = New System.Drawing.Size(25, 25)
        Me.lblNum0.TabIndex = 218
        Me.lblNum0.Text = "0"
        '
        'lblNum3
        '
        Me.lblNum3.AutoSize = True
        Me.lblNum3.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum3.ForeColor = System.Drawing.Color.White
        Me.lblNum3.Location = New System.Drawing.Point(124, 14)
        Me.lblNum3.Name = "lblNum3"
        Me.lblNum3.Size = New System.Drawing.Size(25, 25)
        Me.lblNum3.TabIndex = 216
        Me.lblNum3.Text = "3"
        '
        'lblNum6
        '
        Me.lblNum6.AutoSize = True
        Me.lblNum6.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum6.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum6.ForeColor = System.Drawing.Color.White
        Me.lblNum6.Location = New System.Drawing.Point(285, 14)
        Me.lblNum6.Name = "lblNum6"
        Me.lblNum6.Size = New System.Drawing.Size(25, 25)
        Me.lblNum6.TabIndex = 214
        Me.lblNum6.Text = "6"
        '
        'lblBlokMay
        '
        Me.lblBlokMay.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblBlokMay.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBlokMay.ForeColor = System.Drawing.Color.White
        Me.lblBlokMay.Location = New System.Drawing.Point(10, 172)
        Me.lblBlokMay.Name = "lblBlokMay"
        Me.lblBlokMay.Size = New System.Drawing.Size(61, 23)
        Me.lblBlokMay.TabIndex = 286
        Me.lblBlokMay.Text = "Mayús"
        Me.lblBlokMay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNum9
        '
        Me.lblNum9.AutoSize = True
        Me.lblNum9.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum9.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum9.ForeColor = System.Drawing.Color.White
        Me.lblNum9.Location = New System.Drawing.Point(447, 14)
        Me.lblNum9.Name = "lblNum9"
        Me.lblNum9.Size = New System.Drawing.Size(25, 25)
        Me.lblNum9.TabIndex = 212
        Me.lblNum9.Text = "9"
        '
        'lblNum2
        '
        Me.lblNum2.AutoSize = True
        Me.lblNum2.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum2.ForeColor = System.Drawing.Color.White
        Me.lblNum2.Location = New System.Drawing.Point(69, 14)
        Me.lblNum2.Name = "lblNum2"
        Me.lblNum2.Size = New System.Drawing.Size(25, 25)
        Me.lblNum2.TabIndex = 210
        Me.lblNum2.Text = "2"
        '
        'lblEnter
        '
        Me.lblEnter.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblEnter.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnter.ForeColor = System.Drawing.Color.White
        Me.lblEnter.Location = New System.Drawing.Point(466, 222)
        Me.lblEnter.Name = "lblEnter"
        Me.lblEnter.Size = New System.Drawing.Size(64, 28)
        Me.lblEnter.TabIndex = 284
        Me.lblEnter.Text = "Enter"
        Me.lblEnter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNum5
        '
        Me.lblNum5.AutoSize = True
        Me.lblNum5.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum5.ForeColor = System.Drawing.Color.White
        Me.lblNum5.Location = New System.Drawing.Point(231, 14)
        Me.lblNum5.Name = "lblNum5"
        Me.lblNum5.Size = New System.Drawing.Size(25, 25)
        Me.lblNum5.TabIndex = 208
        Me.lblNum5.Text = "5"
        '
        'lblNum8
        '
        Me.lblNum8.AutoSize = True
        Me.lblNum8.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum8.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum8.ForeColor = System.Drawing.Color.White
        Me.lblNum8.Location = New System.Drawing.Point(393, 14)
        Me.lblNum8.Name = "lblNum8"
        Me.lblNum8.Size = New System.Drawing.Size(25, 25)
        Me.lblNum8.TabIndex = 206
        Me.lblNum8.Text = "8"
        '
        'lblÑ
        '
        Me.lblÑ.AutoSize = True
        Me.lblÑ.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblÑ.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblÑ.ForeColor = System.Drawing.Color.White
        Me.lblÑ.Location = New System.Drawing.Point(501, 118)
        Me.lblÑ.Name = "lblÑ"
        Me.lblÑ.Size = New System.Drawing.Size(28, 25)
        Me.lblÑ.TabIndex = 282
        Me.lblÑ.Text = "Ñ"
        Me.lblÑ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNum1
        '
        Me.lblNum1.AutoSize = True
        Me.lblNum1.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum1.ForeColor = System.Drawing.Color.White
        Me.lblNum1.Location = New System.Drawing.Point(15, 14)
        Me.lblNum1.Name = "lblNum1"
        Me.lblNum1.Size = New System.Drawing.Size(25, 25)
        Me.lblNum1.TabIndex = 204
        Me.lblNum1.Text = "1"
        Me.lblNum1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNum4
        '
        Me.lblNum4.AutoSize = True
        Me.lblNum4.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum4.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum4.ForeColor = System.Drawing.Color.White
        Me.lblNum4.Location = New System.Drawing.Point(177, 14)
        Me.lblNum4.Name = "lblNum4"
        Me.lblNum4.Size = New System.Drawing.Size(25, 25)
        Me.lblNum4.TabIndex = 202
        Me.lblNum4.Text = "4"
        '
        'lblNum7
        '
        Me.lblNum7.AutoSize = True
        Me.lblNum7.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNum7.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum7.ForeColor = System.Drawing.Color.White
        Me.lblNum7.Location = New System.Drawing.Point(339, 14)
        Me.lblNum7.Name = "lblNum7"
        Me.lblNum7.Size = New System.Drawing.Size(25, 25)
        Me.lblNum7.TabIndex = 200
        Me.lblNum7.Text = "7"
        '
        'lblESPACIO
        '
        Me.lblESPACIO.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblESPACIO.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblESPACIO.ForeColor = System.Drawing.Color.White
        Me.lblESPACIO.Location = New System.Drawing.Point(123, 216)
        Me.lblESPACIO.Name = "lblESPACIO"
        Me.lblESPACIO.Size = New System.Drawing.Size(202, 41)
        Me.lblESPACIO.TabIndex = 280
        Me.lblESPACIO.Text = "Espacio"
        Me.lblESPACIO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPUNTO
        '
        Me.lblPUNTO.AutoSize = True
        Me.lblPUNTO.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblPUNTO.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPUNTO.ForeColor = System.Drawing.Color.White
        Me.lblPUNTO.Location = New System.Drawing.Point(367, 222)
        Me.lblPUNTO.Name = "lblPUNTO"
        Me.lblPUNTO.Size = New System.Drawing.Size(19, 25)
        Me.lblPUNTO.TabIndex = 278
        Me.lblPUNTO.Text = "."
        Me.lblPUNTO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCOMA
        '
        Me.lblCOMA.AutoSize = True
        Me.lblCOMA.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblCOMA.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCOMA.ForeColor = System.Drawing.Color.White
        Me.lblCOMA.Location = New System.Drawing.Point(423, 222)
        Me.lblCOMA.Name = "lblCOMA"
        Me.lblCOMA.Size = New System.Drawing.Size(19, 25)
        Me.lblCOMA.TabIndex = 276
        Me.lblCOMA.Text = ","
        Me.lblCOMA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblM
        '
        Me.lblM.AutoSize = True
        Me.lblM.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblM.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM.ForeColor = System.Drawing.Color.White
        Me.lblM.Location = New System.Drawing.Point(415, 171)
        Me.lblM.Name = "lblM"
        Me.lblM.Size = New System.Drawing.Size(31, 25)
        Me.lblM.TabIndex = 274
        Me.lblM.Text = "M"
        Me.lblM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblN
        '
        Me.lblN.AutoSize = True
        Me.lblN.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblN.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblN.ForeColor = System.Drawing.Color.White
        Me.lblN.Location = New System.Drawing.Point(364, 171)
        Me.lblN.Name = "lblN"
        Me.lblN.Size = New System.Drawing.Size(28, 25)
        Me.lblN.TabIndex = 272
        Me.lblN.Text = "N"
        Me.lblN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblB
        '
        Me.lblB.AutoSize = True
        Me.lblB.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblB.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblB.ForeColor = System.Drawing.Color.White
        Me.lblB.Location = New System.Drawing.Point(311, 171)
        Me.lblB.Name = "lblB"
        Me.lblB.Size = New System.Drawing.Size(27, 25)
        Me.lblB.TabIndex = 270
        Me.lblB.Text = "B"
        Me.lblB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblV
        '
        Me.lblV.AutoSize = True
        Me.lblV.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblV.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblV.ForeColor = System.Drawing.Color.White
        Me.lblV.Location = New System.Drawing.Point(257, 171)
        Me.lblV.Name = "lblV"
        Me.lblV.Size = New System.Drawing.Size(27, 25)
        Me.lblV.TabIndex = 268
        Me.lblV.Text = "V"
        Me.lblV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblC
        '
        Me.lblC.AutoSize = True
        Me.lblC.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblC.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblC.ForeColor = System.Drawing.Color.White
        Me.lblC.Location = New System.Drawing.Point(202, 171)
        Me.lblC.Name = "lblC"
        Me.lblC.Size = New System.Drawing.Size(28, 25)
        Me.lblC.TabIndex = 266
        Me.lblC.Text = "C"
        Me.lblC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblX.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblX.ForeColor = System.Drawing.Color.White
        Me.lblX.Location = New System.Drawing.Point(148, 171)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(27, 25)
        Me.lblX.TabIndex = 264
        Me.lblX.Text = "X"
        Me.lblX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblZ
        '
        Me.lblZ.AutoSize = True
        Me.lblZ.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblZ.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZ.ForeColor = System.Drawing.Color.White
        Me.lblZ.Location = New System.Drawing.Point(96, 171)
        Me.lblZ.Name = "lblZ"
        Me.lblZ.Size = New System.Drawing.Size(26, 25)
        Me.lblZ.TabIndex = 262
        Me.lblZ.Text = "Z"
        Me.lblZ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblL
        '
        Me.lblL.AutoSize = True
        Me.lblL.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblL.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL.ForeColor = System.Drawing.Color.White
        Me.lblL.Location = New System.Drawing.Point(447, 118)
        Me.lblL.Name = "lblL"
        Me.lblL.Size = New System.Drawing.Size(25, 25)
        Me.lblL.TabIndex = 260
        Me.lblL.Text = "L"
        Me.lblL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblK
        '
        Me.lblK.AutoSize = True
        Me.lblK.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblK.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblK.ForeColor = System.Drawing.Color.White
        Me.lblK.Location = New System.Drawing.Point(393, 118)
        Me.lblK.Name = "lblK"
        Me.lblK.Size = New System.Drawing.Size(27, 25)
        Me.lblK.TabIndex = 258
        Me.lblK.Text = "K"
        Me.lblK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblJ
        '
        Me.lblJ.AutoSize = True
        Me.lblJ.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblJ.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJ.ForeColor = System.Drawing.Color.White
        Me.lblJ.Location = New System.Drawing.Point(339, 118)
        Me.lblJ.Name = "lblJ"
        Me.lblJ.Size = New System.Drawing.Size(24, 25)
        Me.lblJ.TabIndex = 256
        Me.lblJ.Text = "J"
        Me.lblJ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblH
        '
        Me.lblH.AutoSize = True
        Me.lblH.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblH.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblH.ForeColor = System.Drawing.Color.White
        Me.lblH.Location = New System.Drawing.Point(283, 118)
        Me.lblH.Name = "lblH"
        Me.lblH.Size = New System.Drawing.Size(28, 25)
        Me.lblH.TabIndex = 254
        Me.lblH.Text = "H"
        Me.lblH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblG
        '
        Me.lblG.AutoSize = True
        Me.lblG.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblG.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblG.ForeColor = System.Drawing.Color.White
        Me.lblG.Location = New System.Drawing.Point(232, 118)
        Me.lblG.Name = "lblG"
        Me.lblG.Size = New System.Drawing.Size(29, 25)
        Me.lblG.TabIndex = 252
        Me.lblG.Text = "G"
        Me.lblG.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblF
        '
        Me.lblF.AutoSize = True
        Me.lblF.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblF.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF.ForeColor = System.Drawing.Color.White
        Me.lblF.Location = New System.Drawing.Point(177, 118)
        Me.lblF.Name = "lblF"
        Me.lblF.Size = New System.Drawing.Size(26, 25)
        Me.lblF.TabIndex = 250
        Me.lblF.Text = "F"
        Me.lblF.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblD
        '
        Me.lblD.AutoSize = True
        Me.lblD.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblD.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblD.ForeColor = System.Drawing.Color.White
        Me.lblD.Location = New System.Drawing.Point(122, 118)
        Me.lblD.Name = "lblD"
        Me.lblD.Size = New System.Drawing.Size(28, 25)
        Me.lblD.TabIndex = 248
        Me.lblD.Text = "D"
        Me.lblD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblS
        '
        Me.lblS.AutoSize = True
        Me.lblS.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblS.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblS.ForeColor = System.Drawing.Color.White
        Me.lblS.Location = New System.Drawing.Point(69, 118)
        Me.lblS.Name = "lblS"
        Me.lblS.Size = New System.Drawing.Size(27, 25)
        Me.lblS.TabIndex = 246
        Me.lblS.Text = "S"
        Me.lblS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblA
        '
        Me.lblA.AutoSize = True
        Me.lblA.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblA.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblA.ForeColor = System.Drawing.Color.White
        Me.lblA.Location = New System.Drawing.Point(14, 118)
        Me.lblA.Name = "lblA"
        Me.lblA.Size = New System.Drawing.Size(27, 25)
        Me.lblA.TabIndex = 244
        Me.lblA.Text = "A"
        Me.lblA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblP
        '
        Me.lblP.AutoSize = True
        Me.lblP.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblP.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblP.ForeColor = System.Drawing.Color.White
        Me.lblP.Location = New System.Drawing.Point(501, 66)
        Me.lblP.Name = "lblP"
        Me.lblP.Size = New System.Drawing.Size(27, 25)
        Me.lblP.TabIndex = 242
        Me.lblP.Text = "P"
        Me.lblP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblO
        '
        Me.lblO.AutoSize = True
        Me.lblO.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblO.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblO.ForeColor = System.Drawing.Color.White
        Me.lblO.Location = New System.Drawing.Point(445, 66)
        Me.lblO.Name = "lblO"
        Me.lblO.Size = New System.Drawing.Size(29, 25)
        Me.lblO.TabIndex = 240
        Me.lblO.Text = "O"
        Me.lblO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGUION
        '
        Me.lblGUION.AutoSize = True
        Me.lblGUION.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblGUION.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lblGUION.ForeColor = System.Drawing.Color.White
        Me.lblGUION.Location = New System.Drawing.Point(71, 222)
        Me.lblGUION.Name = "lblGUION"
        Me.lblGUION.Size = New System.Drawing.Size(19, 26)
        Me.lblGUION.TabIndex = 238
        Me.lblGUION.Text = "-"
        '
        'lbli
        '
        Me.lbli.AutoSize = True
        Me.lbli.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lbli.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbli.ForeColor = System.Drawing.Color.White
        Me.lbli.Location = New System.Drawing.Point(398, 66)
        Me.lbli.Name = "lbli"
        Me.lbli.Size = New System.Drawing.Size(18, 25)
        Me.lbli.TabIndex = 236
        Me.lbli.Text = "I"
        Me.lbli.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblU
        '
        Me.lblU.AutoSize = True
        Me.lblU.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblU.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblU.ForeColor = System.Drawing.Color.White
        Me.lblU.Location = New System.Drawing.Point(337, 66)
        Me.lblU.Name = "lblU"
        Me.lblU.Size = New System.Drawing.Size(28, 25)
        Me.lblU.TabIndex = 234
        Me.lblU.Text = "U"
        Me.lblU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblY
        '
        Me.lblY.AutoSize = True
        Me.lblY.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblY.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblY.ForeColor = System.Drawing.Color.White
        Me.lblY.Location = New System.Drawing.Point(283, 65)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(28, 25)
        Me.lblY.TabIndex = 232
        Me.lblY.Text = "Y"
        Me.lblY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblT
        '
        Me.lblT.AutoSize = True
        Me.lblT.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblT.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblT.ForeColor = System.Drawing.Color.White
        Me.lblT.Location = New System.Drawing.Point(232, 66)
        Me.lblT.Name = "lblT"
        Me.lblT.Size = New System.Drawing.Size(26, 25)
        Me.lblT.TabIndex = 230
        Me.lblT.Text = "T"
        Me.lblT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblR
        '
        Me.lblR.AutoSize = True
        Me.lblR.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblR.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblR.ForeColor = System.Drawing.Color.White
        Me.lblR.Location = New System.Drawing.Point(176, 66)
        Me.lblR.Name = "lblR"
        Me.lblR.Size = New System.Drawing.Size(28, 25)
        Me.lblR.TabIndex = 228
        Me.lblR.Text = "R"
        Me.lblR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblE
        '
        Me.lblE.AutoSize = True
        Me.lblE.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblE.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblE.ForeColor = System.Drawing.Color.White
        Me.lblE.Location = New System.Drawing.Point(122, 66)
        Me.lblE.Name = "lblE"
        Me.lblE.Size = New System.Drawing.Size(27, 25)
        Me.lblE.TabIndex = 226
        Me.lblE.Text = "E"
        Me.lblE.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblW
        '
        Me.lblW.AutoSize = True
        Me.lblW.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblW.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblW.ForeColor = System.Drawing.Color.White
        Me.lblW.Location = New System.Drawing.Point(65, 66)
        Me.lblW.Name = "lblW"
        Me.lblW.Size = New System.Drawing.Size(33, 25)
        Me.lblW.TabIndex = 224
        Me.lblW.Text = "W"
        Me.lblW.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblQ
        '
        Me.lblQ.AutoSize = True
        Me.lblQ.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQ.ForeColor = System.Drawing.Color.White
        Me.lblQ.Location = New System.Drawing.Point(14, 66)
        Me.lblQ.Name = "lblQ"
        Me.lblQ.Size = New System.Drawing.Size(29, 25)
        Me.lblQ.TabIndex = 222
        Me.lblQ.Text = "Q"
        Me.lblQ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNumDEL
        '
        Me.lblNumDEL.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lblNumDEL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblNumDEL.ForeColor = System.Drawing.Color.White
        Me.lblNumDEL.Location = New System.Drawing.Point(466, 170)
        Me.lblNumDEL.Name = "lblNumDEL"
        Me.lblNumDEL.Size = New System.Drawing.Size(64, 26)
        Me.lblNumDEL.TabIndex = 220
        Me.lblNumDEL.Text = "Borrar"
        Me.lblNumDEL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_
        '
        Me.lbl_.AutoSize = True
        Me.lbl_.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(13, Byte), Integer))
        Me.lbl_.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.lbl_.ForeColor = System.Drawing.Color.White
        Me.lbl_.Location = New System.Drawing.Point(14, 222)
        Me.lbl_.Name = "lbl_"
        Me.lbl_.Size = New System.Drawing.Size(24, 26)
        Me.lbl_.TabIndex = 288
        Me.lbl_.Text = "_"
        '
        'pb_
        '
        Me.pb_.Image = My.Resources.Resources.btnTouchNegro
        Me.pb_.Location = New System.Drawing.Point(1, 210)
        Me.pb_.Name = "pb_"
        Me.pb_.Size = New System.Drawing.Size(54, 53)
        Me.pb_.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb_.TabIndex = 287
        Me.pb_.TabStop = False
        '
        'pbBlokMay
        '
        Me.pbBlokMay.Image = My.Resources.Resources.btnTouchNegroPres
        Me.pbBlokMay.Location = New System.Drawing.Point(0, 157)
        Me.pbBlokMay.Name = "pbBlokMay"
        Me.pbBlokMay.Size = New System.Drawing.Size(81, 53)
        Me.pbBlokMay.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbBlokMay.TabIndex = 285
        Me.pbBlokMay.TabStop = False
        '
        'pbEnter
        '
        Me.pbEnter.Image = My.Resources.Resources.btnTouchNegro
        Me.pbEnter.Location = New System.Drawing.Point(459, 211)
        Me.pbEnter.Name = "pbEnter"
        Me.pbEnter.Size = New System.Drawing.Size(82, 53)
        Me.pbEnter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbEnter.TabIndex = 283
        Me.pbEnter.TabStop = False
        '
        'pbÑ
        '
        Me.pbÑ.Image = My.Resources.Resources.btnTouchNegro
        Me.pbÑ.Location = New System.Drawing.Point(487, 105)
        Me.pbÑ.Name = "pbÑ"
        Me.pbÑ.Size = New System.Drawing.Size(54, 53)
        Me.pbÑ.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbÑ.TabIndex = 281
        Me.pbÑ.TabStop = False
        '
        'pbNum1
        '
        Me.pbNum1.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum1.Location = New System.Drawing.Point(1, 1)
        Me.pbNum1.Name = "pbNum1"
        Me.pbNum1.Size = New System.Drawing.Size(54, 53)
        Me.pbNum1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum1.TabIndex = 203
        Me.pbNum1.TabStop = False
        '
        'pbESPACIO
        '
        Me.pbESPACIO.Image = My.Resources.Resources.btnTouchNegroLargo
        Me.pbESPACIO.Location = New System.Drawing.Point(109, 210)
        Me.pbESPACIO.Name = "pbESPACIO"
        Me.pbESPACIO.Size = New System.Drawing.Size(242, 53)
        Me.pbESPACIO.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbESPACIO.TabIndex = 279
        Me.pbESPACIO.TabStop = False
        '
        'pbNum7
        '
        Me.pbNum7.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum7.Location = New System.Drawing.Point(325, 1)
        Me.pbNum7.Name = "pbNum7"
        Me.pbNum7.Size = New System.Drawing.Size(54, 53)
        Me.pbNum7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum7.TabIndex = 199
        Me.pbNum7.TabStop = False
        '
        'pbNum4
        '
        Me.pbNum4.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum4.Location = New System.Drawing.Point(163, 1)
        Me.pbNum4.Name = "pbNum4"
        Me.pbNum4.Size = New System.Drawing.Size(54, 53)
        Me.pbNum4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum4.TabIndex = 201
        Me.pbNum4.TabStop = False
        '
        'pbPUNTO
        '
        Me.pbPUNTO.Image = My.Resources.Resources.btnTouchNegro
        Me.pbPUNTO.Location = New System.Drawing.Point(351, 210)
        Me.pbPUNTO.Name = "pbPUNTO"
        Me.pbPUNTO.Size = New System.Drawing.Size(54, 53)
        Me.pbPUNTO.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbPUNTO.TabIndex = 277
        Me.pbPUNTO.TabStop = False
        '
        'pbNum8
        '
        Me.pbNum8.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum8.Location = New System.Drawing.Point(379, 1)
        Me.pbNum8.Name = "pbNum8"
        Me.pbNum8.Size = New System.Drawing.Size(54, 53)
        Me.pbNum8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum8.TabIndex = 205
        Me.pbNum8.TabStop = False
        '
        'pbNum5
        '
        Me.pbNum5.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum5.Location = New System.Drawing.Point(217, 1)
        Me.pbNum5.Name = "pbNum5"
        Me.pbNum5.Size = New System.Drawing.Size(54, 53)
        Me.pbNum5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum5.TabIndex = 207
        Me.pbNum5.TabStop = False
        '
        'pbCOMA
        '
        Me.pbCOMA.Image = My.Resources.Resources.btnTouchNegro
        Me.pbCOMA.Location = New System.Drawing.Point(405, 210)
        Me.pbCOMA.Name = "pbCOMA"
        Me.pbCOMA.Size = New System.Drawing.Size(54, 53)
        Me.pbCOMA.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbCOMA.TabIndex = 275
        Me.pbCOMA.TabStop = False
        '
        'pbNum2
        '
        Me.pbNum2.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum2.Location = New System.Drawing.Point(55, 1)
        Me.pbNum2.Name = "pbNum2"
        Me.pbNum2.Size = New System.Drawing.Size(54, 53)
        Me.pbNum2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum2.TabIndex = 209
        Me.pbNum2.TabStop = False
        '
        'pbNum9
        '
        Me.pbNum9.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum9.Location = New System.Drawing.Point(433, 1)
        Me.pbNum9.Name = "pbNum9"
        Me.pbNum9.Size = New System.Drawing.Size(54, 53)
        Me.pbNum9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum9.TabIndex = 211
        Me.pbNum9.TabStop = False
        '
        'pbM
        '
        Me.pbM.Image = My.Resources.Resources.btnTouchNegro
        Me.pbM.Location = New System.Drawing.Point(405, 157)
        Me.pbM.Name = "pbM"
        Me.pbM.Size = New System.Drawing.Size(54, 53)
        Me.pbM.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbM.TabIndex = 273
        Me.pbM.TabStop = False
        '
        'pbNum6
        '
        Me.pbNum6.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum6.Location = New System.Drawing.Point(271, 1)
        Me.pbNum6.Name = "pbNum6"
        Me.pbNum6.Size = New System.Drawing.Size(54, 53)
        Me.pbNum6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum6.TabIndex = 213
        Me.pbNum6.TabStop = False
        '
        'pbNum3
        '
        Me.pbNum3.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum3.Location = New System.Drawing.Point(109, 1)
        Me.pbNum3.Name = "pbNum3"
        Me.pbNum3.Size = New System.Drawing.Size(54, 53)
        Me.pbNum3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum3.TabIndex = 215
        Me.pbNum3.TabStop = False
        '
        'pbN
        '
        Me.pbN.Image = My.Resources.Resources.btnTouchNegro
        Me.pbN.Location = New System.Drawing.Point(351, 157)
        Me.pbN.Name = "pbN"
        Me.pbN.Size = New System.Drawing.Size(54, 53)
        Me.pbN.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbN.TabIndex = 271
        Me.pbN.TabStop = False
        '
        'pbNum0
        '
        Me.pbNum0.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNum0.Location = New System.Drawing.Point(487, 1)
        Me.pbNum0.Name = "pbNum0"
        Me.pbNum0.Size = New System.Drawing.Size(54, 53)
        Me.pbNum0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNum0.TabIndex = 217
        Me.pbNum0.TabStop = False
        '
        'pbB
        '
        Me.pbB.Image = My.Resources.Resources.btnTouchNegro
        Me.pbB.Location = New System.Drawing.Point(297, 157)
        Me.pbB.Name = "pbB"
        Me.pbB.Size = New System.Drawing.Size(54, 53)
        Me.pbB.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbB.TabIndex = 269
        Me.pbB.TabStop = False
        '
        'pbV
        '
        Me.pbV.Image = My.Resources.Resources.btnTouchNegro
        Me.pbV.Location = New System.Drawing.Point(243, 157)
        Me.pbV.Name = "pbV"
        Me.pbV.Size = New System.Drawing.Size(54, 53)
        Me.pbV.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbV.TabIndex = 267
        Me.pbV.TabStop = False
        '
        'pbC
        '
        Me.pbC.Image = My.Resources.Resources.btnTouchNegro
        Me.pbC.Location = New System.Drawing.Point(189, 157)
        Me.pbC.Name = "pbC"
        Me.pbC.Size = New System.Drawing.Size(54, 53)
        Me.pbC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbC.TabIndex = 265
        Me.pbC.TabStop = False
        '
        'pbX
        '
        Me.pbX.Image = My.Resources.Resources.btnTouchNegro
        Me.pbX.Location = New System.Drawing.Point(135, 157)
        Me.pbX.Name = "pbX"
        Me.pbX.Size = New System.Drawing.Size(54, 53)
        Me.pbX.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbX.TabIndex = 263
        Me.pbX.TabStop = False
        '
        'pbZ
        '
        Me.pbZ.Image = My.Resources.Resources.btnTouchNegro
        Me.pbZ.Location = New System.Drawing.Point(81, 157)
        Me.pbZ.Name = "pbZ"
        Me.pbZ.Size = New System.Drawing.Size(54, 53)
        Me.pbZ.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbZ.TabIndex = 261
        Me.pbZ.TabStop = False
        '
        'pbL
        '
        Me.pbL.Image = My.Resources.Resources.btnTouchNegro
        Me.pbL.Location = New System.Drawing.Point(433, 105)
        Me.pbL.Name = "pbL"
        Me.pbL.Size = New System.Drawing.Size(54, 53)
        Me.pbL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbL.TabIndex = 259
        Me.pbL.TabStop = False
        '
        'pbK
        '
        Me.pbK.Image = My.Resources.Resources.btnTouchNegro
        Me.pbK.Location = New System.Drawing.Point(379, 105)
        Me.pbK.Name = "pbK"
        Me.pbK.Size = New System.Drawing.Size(54, 53)
        Me.pbK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbK.TabIndex = 257
        Me.pbK.TabStop = False
        '
        'pbJ
        '
        Me.pbJ.Image = My.Resources.Resources.btnTouchNegro
        Me.pbJ.Location = New System.Drawing.Point(325, 105)
        Me.pbJ.Name = "pbJ"
        Me.pbJ.Size = New System.Drawing.Size(54, 53)
        Me.pbJ.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbJ.TabIndex = 255
        Me.pbJ.TabStop = False
        '
        'pbH
        '
        Me.pbH.Image = My.Resources.Resources.btnTouchNegro
        Me.pbH.Location = New System.Drawing.Point(271, 105)
        Me.pbH.Name = "pbH"
        Me.pbH.Size = New System.Drawing.Size(54, 53)
        Me.pbH.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbH.TabIndex = 253
        Me.pbH.TabStop = False
        '
        'pbG
        '
        Me.pbG.Image = My.Resources.Resources.btnTouchNegro
        Me.pbG.Location = New System.Drawing.Point(217, 105)
        Me.pbG.Name = "pbG"
        Me.pbG.Size = New System.Drawing.Size(54, 53)
        Me.pbG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbG.TabIndex = 251
        Me.pbG.TabStop = False
        '
        'pbF
        '
        Me.pbF.Image = My.Resources.Resources.btnTouchNegro
        Me.pbF.Location = New System.Drawing.Point(163, 105)
        Me.pbF.Name = "pbF"
        Me.pbF.Size = New System.Drawing.Size(54, 53)
        Me.pbF.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbF.TabIndex = 249
        Me.pbF.TabStop = False
        '
        'pbD
        '
        Me.pbD.Image = My.Resources.Resources.btnTouchNegro
        Me.pbD.Location = New System.Drawing.Point(109, 105)
        Me.pbD.Name = "pbD"
        Me.pbD.Size = New System.Drawing.Size(54, 53)
        Me.pbD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbD.TabIndex = 247
        Me.pbD.TabStop = False
        '
        'pbS
        '
        Me.pbS.Image = My.Resources.Resources.btnTouchNegro
        Me.pbS.Location = New System.Drawing.Point(55, 105)
        Me.pbS.Name = "pbS"
        Me.pbS.Size = New System.Drawing.Size(54, 53)
        Me.pbS.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbS.TabIndex = 245
        Me.pbS.TabStop = False
        '
        'pbA
        '
        Me.pbA.Image = My.Resources.Resources.btnTouchNegro
        Me.pbA.Location = New System.Drawing.Point(1, 105)
        Me.pbA.Name = "pbA"
        Me.pbA.Size = New System.Drawing.Size(54, 53)
        Me.pbA.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbA.TabIndex = 243
        Me.pbA.TabStop = False
        '
        'pbP
        '
        Me.pbP.Image = My.Resources.Resources.btnTouchNegro
        Me.pbP.Location = New System.Drawing.Point(487, 53)
        Me.pbP.Name = "pbP"
        Me.pbP.Size = New System.Drawing.Size(54, 53)
        Me.pbP.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbP.TabIndex = 241
        Me.pbP.TabStop = False
        '
        'pbO
        '
        Me.pbO.Image = My.Resources.Resources.btnTouchNegro
        Me.pbO.Location = New System.Drawing.Point(433, 53)
        Me.pbO.Name = "pbO"
        Me.pbO.Size = New System.Drawing.Size(54, 53)
        Me.pbO.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbO.TabIndex = 239
        Me.pbO.TabStop = False
        '
        'pbGUION
        '
        Me.pbGUION.Image = My.Resources.Resources.btnTouchNegro
        Me.pbGUION.Location = New System.Drawing.Point(55, 210)
        Me.pbGUION.Name = "pbGUION"
        Me.pbGUION.Size = New System.Drawing.Size(54, 53)
        Me.pbGUION.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbGUION.TabIndex = 237
        Me.pbGUION.TabStop = False
        '
        'pbi
        '
        Me.pbi.Image = My.Resources.Resources.btnTouchNegro
        Me.pbi.Location = New System.Drawing.Point(379, 53)
        Me.pbi.Name = "pbi"
        Me.pbi.Size = New System.Drawing.Size(54, 53)
        Me.pbi.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbi.TabIndex = 235
        Me.pbi.TabStop = False
        '
        'pbU
        '
        Me.pbU.Image = My.Resources.Resources.btnTouchNegro
        Me.pbU.Location = New System.Drawing.Point(325, 53)
        Me.pbU.Name = "pbU"
        Me.pbU.Size = New System.Drawing.Size(54, 53)
        Me.pbU.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbU.TabIndex = 233
        Me.pbU.TabStop = False
        '
        'pbY
        '
        Me.pbY.Image = My.Resources.Resources.btnTouchNegro
        Me.pbY.Location = New System.Drawing.Point(271, 53)
        Me.pbY.Name = "pbY"
        Me.pbY.Size = New System.Drawing.Size(54, 53)
        Me.pbY.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbY.TabIndex = 231
        Me.pbY.TabStop = False
        '
        'pbT
        '
        Me.pbT.Image = My.Resources.Resources.btnTouchNegro
        Me.pbT.Location = New System.Drawing.Point(217, 53)
        Me.pbT.Name = "pbT"
        Me.pbT.Size = New System.Drawing.Size(54, 53)
        Me.pbT.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbT.TabIndex = 229
        Me.pbT.TabStop = False
        '
        'pbR
        '
        Me.pbR.Image = My.Resources.Resources.btnTouchNegro
        Me.pbR.Location = New System.Drawing.Point(163, 53)
        Me.pbR.Name = "pbR"
        Me.pbR.Size = New System.Drawing.Size(54, 53)
        Me.pbR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbR.TabIndex = 227
        Me.pbR.TabStop = False
        '
        'pbE
        '
        Me.pbE.Image = My.Resources.Resources.btnTouchNegro
        Me.pbE.Location = New System.Drawing.Point(109, 53)
        Me.pbE.Name = "pbE"
        Me.pbE.Size = New System.Drawing.Size(54, 53)
        Me.pbE.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbE.TabIndex = 225
        Me.pbE.TabStop = False
        '
        'pbW
        '
        Me.pbW.Image = My.Resources.Resources.btnTouchNegro
        Me.pbW.Location = New System.Drawing.Point(55, 53)
        Me.pbW.Name = "pbW"
        Me.pbW.Size = New System.Drawing.Size(54, 53)
        Me.pbW.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbW.TabIndex = 223
        Me.pbW.TabStop = False
        '
        'pbQ
        '
        Me.pbQ.Image = My.Resources.Resources.btnTouchNegro
        Me.pbQ.Location = New System.Drawing.Point(1, 53)
        Me.pbQ.Name = "pbQ"
        Me.pbQ.Size = New System.Drawing.Size(54, 53)
        Me.pbQ.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbQ.TabIndex = 221
        Me.pbQ.TabStop = False
        '
        'pbNumDEL
        '
        Me.pbNumDEL.Image = My.Resources.Resources.btnTouchNegro
        Me.pbNumDEL.Location = New System.Drawing.Point(459, 157)
        Me.pbNumDEL.Name = "pbNumDEL"
        Me.pbNumDEL.Size = New System.Drawing.Size(83, 53)
        Me.pbNumDEL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbNumDEL.TabIndex = 219
        Me.pbNumDEL.TabStop = False
        '
        'CtlTecladoAlfaNum
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Controls.Add(Me.lbl_)
        Me.Controls.Add(Me.pb_)
        Me.Controls.Add(Me.lblNum0)
        Me.Controls.Add(Me.lblNum3)
        Me.Controls.Add(Me.lblNum6)
        Me.Controls.Add(Me.lblBlokMay)
        Me.Controls.Add(Me.lblNum9)
        Me.Controls.Add(Me.pbBlokMay)
        Me.Controls.Add(Me.lblNum2)
        Me.Controls.Add(Me.lblEnter)
        Me.Controls.Add(Me.lblNum5)
        Me.Controls.Add(Me.pbEnter)
        Me.Controls.Add(Me.lblNum8)
        Me.Controls.Add(Me.lblÑ)
        Me.Controls.Add(Me.lblNum1)
        Me.Controls.Add(Me.lblNum4)
        Me.Controls.Add(Me.pbÑ)
        Me.Controls.Add(Me.lblNum7)
        Me.Controls.Add(Me.lblESPACIO)
        Me.Controls.Add(Me.pbNum1)
        Me.Controls.Add(Me.pbESPACIO)
        Me.Controls.Add(Me.pbNum7)
        Me.Controls.Add(Me.lblPUNTO)
        Me.Controls.Add(Me.pbNum4)
        Me.Controls.Add(Me.pbPUNTO)
        Me.Controls.Add(Me.pbNum8)
        Me.Controls.Add(Me.lblCOMA)
        Me.Controls.Add(Me.pbNum5)
        Me.Controls.Add(Me.pbCOMA)
        Me.Controls.Add(Me.pbNum2)
        Me.Controls.Add(Me.lblM)
        Me.Controls.Add(Me.pbNum9)
        Me.Controls.Add(Me.pbM)
        Me.Controls.Add(Me.pbNum6)
        Me.Controls.Add(Me.lblN)
        Me.Controls.Add(Me.pbNum3)
        Me.Controls.Add(Me.pbN)
        Me.Controls.Add(Me.pbNum0)
        Me.Controls.Add(Me.lblB)
        Me.Controls.Add(Me.pbB)
        Me.Controls.Add(Me.lblV)
        Me.Controls.Add(Me.pbV)
        Me.Controls.Add(Me.lblC)
        Me.Controls.Add(Me.pbC)
        Me.Controls.Add(Me.lblX)
        Me.Controls.Add(Me.pbX)
        Me.Controls.Add(Me.lblZ)
        Me.Controls.Add(Me.pbZ)
        Me.Controls.Add(Me.lblL)
        Me.Controls.Add(Me.pbL)
        Me.Controls.Add(Me.lblK)
        Me.Controls.Add(Me.pbK)
        Me.Controls.Add(Me.lblJ)
        Me.Controls.Add(Me.pbJ)
        Me.Controls.Add(Me.lblH)
        Me.Controls.Add(Me.pbH)
        Me.Controls.Add(Me.lblG)
        Me.Controls.Add(Me.pbG)
        Me.Controls.Add(Me.lblF)
        Me.Controls.Add(Me.pbF)
        Me.Controls.Add(Me.lblD)
        Me.Controls.Add(Me.pbD)
        Me.Controls.Add(Me.lblS)
        Me.Controls.Add(Me.pbS)
        Me.Controls.Add(Me.lblA)
        Me.Controls.Add(Me.pbA)
        Me.Controls.Add(Me.lblP)
        Me.Controls.Add(Me.pbP)
        Me.Controls.Add(Me.lblO)
        Me.Controls.Add(Me.pbO)
        Me.Controls.Add(Me.lblGUION)
        Me.Controls.Add(Me.pbGUION)
        Me.Controls.Add(Me.lbli)
        Me.Controls.Add(Me.pbi)
        Me.Controls.Add(Me.lblU)
        Me.Controls.Add(Me.pbU)
        Me.Controls.Add(Me.lblY)
        Me.Controls.Add(Me.pbY)
        Me.Controls.Add(Me.lblT)
        Me.Controls.Add(Me.pbT)
        Me.Controls.Add(Me.lblR)
        Me.Controls.Add(Me.pbR)
        Me.Controls.Add(Me.lblE)
        Me.Controls.Add(Me.pbE)
        Me.Controls.Add(Me.lblW)
        Me.Controls.Add(Me.pbW)
        Me.Controls.Add(Me.lblQ)
        Me.Controls.Add(Me.pbQ)
        Me.Controls.Add(Me.lblNumDEL)
        Me.Controls.Add(Me.pbNumDEL)
        Me.Name = "CtlTecladoAlfaNum"
        Me.Size = New System.Drawing.Size(542, 264)
        CType(Me.pb_, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBlokMay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbEnter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbÑ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbESPACIO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbPUNTO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCOMA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNum0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbGUION, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNumDEL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
