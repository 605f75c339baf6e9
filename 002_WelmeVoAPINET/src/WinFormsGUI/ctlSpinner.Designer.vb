Namespace WinFormsGUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSpinner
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvMultiSelectAbajo = New System.Windows.Forms.DataGridView()
        Me.dgvMultiSelectArriba = New System.Windows.Forms.DataGridView()
        Me.txtItemSelect = New System.Windows.Forms.Label()
        Me.pbFondo = New System.Windows.Forms.PictureBox()
        CType(Me.dgvMultiSelectAbajo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvMultiSelectArriba, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFondo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvMultiSelectAbajo
        '
        Me.dgvMultiSelectAbajo.AllowUserToAddRows = False
        Me.dgvMultiSelectAbajo.AllowUserToDeleteRows = False
        Me.dgvMultiSelectAbajo.AllowUserToOrderColumns = True
        Me.dgvMultiSelectAbajo.AllowUserToResizeColumns = False
        Me.dgvMultiSelectAbajo.AllowUserToResizeRows = False
        Me.dgvMultiSelectAbajo.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvMultiSelectAbajo.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dgvMultiSelectAbajo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvMultiSelectAbajo.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Gray
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Gray
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMultiSelectAbajo.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvMultiSelectAbajo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMultiSelectAbajo.ColumnHeadersVisible = False
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Trebuchet MS", 20.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Gray
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Gray
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvMultiSelectAbajo.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgvMultiSelectAbajo.GridColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dgvMultiSelectAbajo.Location = New System.Drawing.Point(31, 148)
        Me.dgvMultiSelectAbajo.MultiSelect = False
        Me.dgvMultiSelectAbajo.Name = "dgvMultiSelectAbajo"
        Me.dgvMultiSelectAbajo.ReadOnly = True
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMultiSelectAbajo.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvMultiSelectAbajo.RowHeadersVisible = False
        Me.dgvMultiSelectAbajo.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvMultiSelectAbajo.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvMultiSelectAbajo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMultiSelectAbajo.ShowCellErrors = False
        Me.dgvMultiSelectAbajo.ShowCellToolTips = False
        Me.dgvMultiSelectAbajo.ShowEditingIcon = False
        Me.dgvMultiSelectAbajo.ShowRowErrors = False
        Me.dgvMultiSelectAbajo.Size = New System.Drawing.Size(361, 169)
        Me.dgvMultiSelectAbajo.TabIndex = 9
        '
        'dgvMultiSelectArriba
        '
        Me.dgvMultiSelectArriba.AllowUserToAddRows = False
        Me.dgvMultiSelectArriba.AllowUserToDeleteRows = False
        Me.dgvMultiSelectArriba.AllowUserToOrderColumns = True
        Me.dgvMultiSelectArriba.AllowUserToResizeColumns = False
        Me.dgvMultiSelectArriba.AllowUserToResizeRows = False
        Me.dgvMultiSelectArriba.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvMultiSelectArriba.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dgvMultiSelectArriba.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvMultiSelectArriba.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Gray
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Gray
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMultiSelectArriba.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvMultiSelectArriba.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMultiSelectArriba.ColumnHeadersVisible = False
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Trebuchet MS", 20.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Gray
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Gray
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvMultiSelectArriba.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvMultiSelectArriba.GridColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dgvMultiSelectArriba.Location = New System.Drawing.Point(32, 3)
        Me.dgvMultiSelectArriba.MultiSelect = False
        Me.dgvMultiSelectArriba.Name = "dgvMultiSelectArriba"
        Me.dgvMultiSelectArriba.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMultiSelectArriba.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgvMultiSelectArriba.RowHeadersVisible = False
        Me.dgvMultiSelectArriba.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvMultiSelectArriba.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvMultiSelectArriba.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMultiSelectArriba.ShowCellErrors = False
        Me.dgvMultiSelectArriba.ShowCellToolTips = False
        Me.dgvMultiSelectArriba.ShowEditingIcon = False
        Me.dgvMultiSelectArriba.ShowRowErrors = False
        Me.dgvMultiSelectArriba.Size = New System.Drawing.Size(361, 131)
        Me.dgvMultiSelectArriba.TabIndex = 10
        '
        'txtItemSelect
        '
        Me.txtItemSelect.BackColor = System.Drawing.Color.Transparent
        Me.txtItemSelect.Font = New System.Drawing.Font("Courier New", 22.0!, System.Drawing.FontStyle.Bold)
        Me.txtItemSelect.Location = New System.Drawing.Point(15, 142)
        Me.txtItemSelect.Name = "txtItemSelect"
        Me.txtItemSelect.Size = New System.Drawing.Size(398, 39)
        Me.txtItemSelect.TabIndex = 12
        Me.txtItemSelect.Text = "AAVVZWWWWWWWWWWWWWWWZ"
        Me.txtItemSelect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbFondo
        '
        Me.pbFondo.BackgroundImage = CType(My.Resources.Resources.Spinner_normal_Medio1, System.Drawing.Image)
        Me.pbFondo.Location = New System.Drawing.Point(15, 134)
        Me.pbFondo.Name = "pbFondo"
        Me.pbFondo.Size = New System.Drawing.Size(398, 56)
        Me.pbFondo.TabIndex = 11
        Me.pbFondo.TabStop = False
        '
        'ctlSpinner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Controls.Add(Me.txtItemSelect)
        Me.Controls.Add(Me.pbFondo)
        Me.Controls.Add(Me.dgvMultiSelectArriba)
        Me.Controls.Add(Me.dgvMultiSelectAbajo)
        Me.Name = "ctlSpinner"
        Me.Size = New System.Drawing.Size(427, 322)
        CType(Me.dgvMultiSelectAbajo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvMultiSelectArriba, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFondo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvMultiSelectAbajo As System.Windows.Forms.DataGridView
    Friend WithEvents dgvMultiSelectArriba As System.Windows.Forms.DataGridView
    Friend WithEvents pbFondo As System.Windows.Forms.PictureBox
    Friend WithEvents txtItemSelect As System.Windows.Forms.Label

End Class
End Namespace
