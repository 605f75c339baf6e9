Namespace WinFormsGUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlTecladoArribaAbajo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pbArriba = New System.Windows.Forms.PictureBox
        Me.pbAbajo = New System.Windows.Forms.PictureBox
        Me.pbFlechaArriba = New System.Windows.Forms.PictureBox
        Me.pbFlechaAbajo = New System.Windows.Forms.PictureBox
        CType(Me.pbArriba, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAbajo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFlechaArriba, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFlechaAbajo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbArriba
        '
        Me.pbArriba.Image = My.Resources.Resources.btnTouchNegro
        Me.pbArriba.Location = New System.Drawing.Point(0, 0)
        Me.pbArriba.Name = "pbArriba"
        Me.pbArriba.Size = New System.Drawing.Size(54, 53)
        Me.pbArriba.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbArriba.TabIndex = 57
        Me.pbArriba.TabStop = False
        '
        'pbAbajo
        '
        Me.pbAbajo.Image = My.Resources.Resources.btnTouchNegro
        Me.pbAbajo.Location = New System.Drawing.Point(0, 53)
        Me.pbAbajo.Name = "pbAbajo"
        Me.pbAbajo.Size = New System.Drawing.Size(54, 53)
        Me.pbAbajo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbAbajo.TabIndex = 43
        Me.pbAbajo.TabStop = False
        '
        'pbFlechaArriba
        '
        Me.pbFlechaArriba.Image = My.Resources.Resources.FlechaArriba
        Me.pbFlechaArriba.Location = New System.Drawing.Point(9, 7)
        Me.pbFlechaArriba.Name = "pbFlechaArriba"
        Me.pbFlechaArriba.Size = New System.Drawing.Size(36, 37)
        Me.pbFlechaArriba.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbFlechaArriba.TabIndex = 58
        Me.pbFlechaArriba.TabStop = False
        '
        'pbFlechaAbajo
        '
        Me.pbFlechaAbajo.Image = My.Resources.Resources.FlechaAbajo
        Me.pbFlechaAbajo.Location = New System.Drawing.Point(9, 60)
        Me.pbFlechaAbajo.Name = "pbFlechaAbajo"
        Me.pbFlechaAbajo.Size = New System.Drawing.Size(36, 37)
        Me.pbFlechaAbajo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbFlechaAbajo.TabIndex = 59
        Me.pbFlechaAbajo.TabStop = False
        '
        'CtlTecladoArribaAbajo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Controls.Add(Me.pbFlechaAbajo)
        Me.Controls.Add(Me.pbFlechaArriba)
        Me.Controls.Add(Me.pbArriba)
        Me.Controls.Add(Me.pbAbajo)
        Me.Name = "CtlTecladoArribaAbajo"
        Me.Size = New System.Drawing.Size(55, 107)
        CType(Me.pbArriba, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAbajo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFlechaArriba, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFlechaAbajo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbArriba As System.Windows.Forms.PictureBox
    Friend WithEvents pbAbajo As System.Windows.Forms.PictureBox
    Friend WithEvents pbFlechaArriba As System.Windows.Forms.PictureBox
    Friend WithEvents pbFlechaAbajo As System.Windows.Forms.PictureBox

End Class
End Namespace
