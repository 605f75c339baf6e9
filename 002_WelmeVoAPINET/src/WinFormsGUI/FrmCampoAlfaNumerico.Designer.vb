Namespace WinFormsGUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCampoAlfaNumerico
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCampoAlfaNumerico))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.btnSiguiente = New System.Windows.Forms.Button()
        Me.panCampo = New System.Windows.Forms.Panel()
        Me.txtValor = New System.Windows.Forms.TextBox()
        Me.pnlError = New System.Windows.Forms.Panel()
        Me.pnlErrorRojo = New System.Windows.Forms.Panel()
        Me.lblError = New System.Windows.Forms.Label()
        Me.btnAnterior = New System.Windows.Forms.Button()
        Me.lblMensaje = New System.Windows.Forms.TextBox()
        Me.lblBy = New System.Windows.Forms.Label()
        Me.lblMensaje2 = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panCampo.SuspendLayout()
        Me.pnlError.SuspendLayout()
        Me.pnlErrorRojo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.lblTitulo)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(544, 51)
        Me.Panel1.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(155, 50)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'lblTitulo
        '
        Me.lblTitulo.Font = New System.Drawing.Font("Trebuchet MS", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblTitulo.Location = New System.Drawing.Point(166, 15)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(370, 23)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "[Titulo]"
        '
        'btnSiguiente
        '
        Me.btnSiguiente.BackColor = System.Drawing.Color.Gray
        Me.btnSiguiente.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSiguiente.Font = New System.Drawing.Font("Trebuchet MS", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSiguiente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnSiguiente.Location = New System.Drawing.Point(11, 208)
        Me.btnSiguiente.Name = "btnSiguiente"
        Me.btnSiguiente.Size = New System.Drawing.Size(118, 45)
        Me.btnSiguiente.TabIndex = 3
        Me.btnSiguiente.TabStop = False
        Me.btnSiguiente.Text = "Aceptar"
        Me.btnSiguiente.UseVisualStyleBackColor = False
        '
        'panCampo
        '
        Me.panCampo.BackColor = System.Drawing.Color.Transparent
        Me.panCampo.Controls.Add(Me.txtValor)
        Me.panCampo.Controls.Add(Me.pnlError)
        Me.panCampo.Location = New System.Drawing.Point(0, 107)
        Me.panCampo.Name = "panCampo"
        Me.panCampo.Size = New System.Drawing.Size(544, 103)
        Me.panCampo.TabIndex = 4
        '
        'txtValor
        '
        Me.txtValor.BackColor = System.Drawing.Color.Black
        Me.txtValor.Font = New System.Drawing.Font("Trebuchet MS", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValor.ForeColor = System.Drawing.Color.White
        Me.txtValor.Location = New System.Drawing.Point(21, 10)
        Me.txtValor.Name = "txtValor"
        Me.txtValor.ReadOnly = True
        Me.txtValor.Size = New System.Drawing.Size(502, 38)
        Me.txtValor.TabIndex = 0
        Me.txtValor.Text = ""
        Me.txtValor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnlError
        '
        Me.pnlError.BackColor = System.Drawing.Color.DarkRed
        Me.pnlError.Controls.Add(Me.pnlErrorRojo)
        Me.pnlError.ForeColor = System.Drawing.Color.DarkRed
        Me.pnlError.Location = New System.Drawing.Point(12, 1)
        Me.pnlError.Name = "pnlError"
        Me.pnlError.Size = New System.Drawing.Size(520, 99)
        Me.pnlError.TabIndex = 10
        Me.pnlError.Visible = False
        '
        'pnlErrorRojo
        '
        Me.pnlErrorRojo.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.pnlErrorRojo.Controls.Add(Me.lblError)
        Me.pnlErrorRojo.ForeColor = System.Drawing.Color.DarkRed
        Me.pnlErrorRojo.Location = New System.Drawing.Point(4, 4)
        Me.pnlErrorRojo.Name = "pnlErrorRojo"
        Me.pnlErrorRojo.Size = New System.Drawing.Size(512, 92)
        Me.pnlErrorRojo.TabIndex = 8
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.lblError.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblError.Location = New System.Drawing.Point(5, 60)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(502, 34)
        Me.lblError.TabIndex = 1
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAnterior
        '
        Me.btnAnterior.BackColor = System.Drawing.Color.Gray
        Me.btnAnterior.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnAnterior.Font = New System.Drawing.Font("Trebuchet MS", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAnterior.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnAnterior.Location = New System.Drawing.Point(415, 208)
        Me.btnAnterior.Name = "btnAnterior"
        Me.btnAnterior.Size = New System.Drawing.Size(118, 45)
        Me.btnAnterior.TabIndex = 5
        Me.btnAnterior.TabStop = False
        Me.btnAnterior.Text = "Cancelar"
        Me.btnAnterior.UseVisualStyleBackColor = False
        '
        'lblMensaje
        '
        Me.lblMensaje.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblMensaje.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMensaje.Font = New System.Drawing.Font("Trebuchet MS", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMensaje.ForeColor = System.Drawing.Color.White
        Me.lblMensaje.Location = New System.Drawing.Point(0, 58)
        Me.lblMensaje.Multiline = True
        Me.lblMensaje.Name = "lblMensaje"
        Me.lblMensaje.ReadOnly = True
        Me.lblMensaje.Size = New System.Drawing.Size(544, 26)
        Me.lblMensaje.TabIndex = 6
        Me.lblMensaje.TabStop = False
        Me.lblMensaje.Text = "[Mensaje]"
        Me.lblMensaje.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblBy
        '
        Me.lblBy.ForeColor = System.Drawing.Color.White
        Me.lblBy.Location = New System.Drawing.Point(2, 254)
        Me.lblBy.Name = "lblBy"
        Me.lblBy.Size = New System.Drawing.Size(540, 20)
        Me.lblBy.TabIndex = 7
        Me.lblBy.Text = "by Proveedor Ejemplo - contacto@proveedor.example"
        Me.lblBy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblMensaje2
        '
        Me.lblMensaje2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblMensaje2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMensaje2.Font = New System.Drawing.Font("Trebuchet MS", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMensaje2.ForeColor = System.Drawing.Color.White
        Me.lblMensaje2.Location = New System.Drawing.Point(0, 81)
        Me.lblMensaje2.Multiline = True
        Me.lblMensaje2.Name = "lblMensaje2"
        Me.lblMensaje2.ReadOnly = True
        Me.lblMensaje2.Size = New System.Drawing.Size(544, 26)
        Me.lblMensaje2.TabIndex = 8
        Me.lblMensaje2.TabStop = False
        Me.lblMensaje2.Text = "[Mensaje]"
        Me.lblMensaje2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FrmCampoAlfaNumerico
        '
        Me.AcceptButton = Me.btnSiguiente
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(544, 546)
        Me.Controls.Add(Me.lblMensaje2)
        Me.Controls.Add(Me.lblMensaje)
        Me.Controls.Add(Me.btnAnterior)
        Me.Controls.Add(Me.btnSiguiente)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.panCampo)
        Me.Controls.Add(Me.lblBy)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "FrmCampoAlfaNumerico"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panCampo.ResumeLayout(False)
        Me.panCampo.PerformLayout()
        Me.pnlError.ResumeLayout(False)
        Me.pnlErrorRojo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnSiguiente As System.Windows.Forms.Button
    Friend WithEvents panCampo As System.Windows.Forms.Panel
    Friend WithEvents txtValor As System.Windows.Forms.TextBox
    Friend WithEvents btnAnterior As System.Windows.Forms.Button
    Friend WithEvents lblMensaje As System.Windows.Forms.TextBox
    Friend WithEvents lblBy As System.Windows.Forms.Label
    Friend WithEvents pnlError As System.Windows.Forms.Panel
    Friend WithEvents pnlErrorRojo As System.Windows.Forms.Panel
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents lblMensaje2 As System.Windows.Forms.TextBox
End Class
End Namespace
