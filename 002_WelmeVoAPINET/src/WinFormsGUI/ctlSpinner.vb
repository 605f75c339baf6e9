' Presents a DataTable as a vertical picker: the lower grid lists the table from the selected row
' down, the upper grid lists only the rows before it, and a label between them shows the selected
' row's text. Column 0 holds the value returned to callers and stays hidden; column 1 holds the
' visible text. Each selection change in the lower grid rebuilds the upper grid and resizes both,
' while a click in the upper grid selects the same index in the lower grid. The default value and
' read-only mode are stored by the constructor and applied only in Load.
Imports System.Windows.Forms

Namespace WinFormsGUI
Public Class ctlSpinner

#Region "Atributos"

    ''' <summary>
    ''' Full source table; the upper grid is always built from a copy of it, so both grids share its
    ''' row indexes.
    ''' </summary>
    Private listaDatos As DataTable

    'Referidas al tamaño de los caracteres para el texto que dice el item
    Private Const ANCHO_MAXIMO_CARACTERES_SELECCIONADO_GRANDE As Integer = 16
    Private Const ANCHO_MAXIMO_CARACTERES_SELECCIONADO_MEDIANO As Integer = 28
    Private Const ANCHO_MAXIMO_CARACTERES_SELECCIONADO_CHICO As Integer = 38

    ''' <summary>
    ''' Point sizes paired with the character limits above, used by SetearTextoSelccionado.
    ''' </summary>
    Private Const FUENTE_TAMANIO_GRANDE As Integer = 26
    Private Const FUENTE_TAMANIO_MEDIANO As Integer = 18
    Private Const FUENTE_TAMANIO_CHICO As Integer = 14

    ''' <summary>
    ''' Matched against column 0 in Load; blank or whitespace means no preselection.
    ''' </summary>
    Dim ValorPorDefecto As String
    Dim SoloLectura As Boolean
    

#End Region

#Region "Sub New"

    ''' <summary>
    ''' ctlSpinner constructor
    ''' </summary>
    ''' <param name="dtDatos">Datatable con los datos de los items de la lista</param>
    ''' <param name="ValorPorDefecto">Valor por defecto del spinner (corresponder con valores del dtData)</param>
    ''' <param name="SoloLectura">Indica si es una vista solo de lectura. True = Solo Lectura</param>
    Public Sub New(ByVal dtDatos As DataTable, ByVal ValorPorDefecto As String, ByVal SoloLectura As Boolean)

        'Llamada obligatoria por el diseñador.
        InitializeComponent()

        ' An empty table is rejected because the label setup below reads row 0.
        If IsNothing(dtDatos) OrElse dtDatos.Rows.Count = 0 Then
            Throw New Exception("dtDatos debe contener como minimo 1 item")
        End If

        listaDatos = dtDatos
        dgvMultiSelectAbajo.DataSource = dtDatos
        dgvMultiSelectAbajo.Columns(1).Width = dgvMultiSelectAbajo.Width
        dgvMultiSelectAbajo.Columns(0).Visible = False

        ' Shows the first row's text until Load or a selection change replaces it.
        SetearTextoSelccionado(dtDatos.Rows(0).Item(1), txtItemSelect)

        Me.ValorPorDefecto = ValorPorDefecto
        Me.SoloLectura = SoloLectura
    End Sub


#End Region

#Region "Metodos"


    Public Sub Foco()
        dgvMultiSelectAbajo.Focus()

    End Sub

    ''' <summary>
    ''' Reads hidden column 0 of the first selected row, or returns an empty string when nothing is
    ''' selected.
    ''' </summary>
    Public Function SelectedValue() As String
        If Me.dgvMultiSelectAbajo.SelectedRows.Count > 0 Then
            Return Me.dgvMultiSelectAbajo.SelectedRows(0).Cells(0).Value
        End If

        Return ""
    End Function

    Private Sub dgvMultiSelectAbajo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvMultiSelectAbajo.KeyDown
        ' In read-only mode arrow keys are swallowed so the selection cannot move.
        If (SoloLectura And (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down)) Then
            e.Handled = True
        End If

        ' Enter is always swallowed so it does not move the grid to the next row.
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
        End If

    End Sub

    Private Sub dgvMultiSelectAbajo_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvMultiSelectAbajo.SelectionChanged

        If Me.dgvMultiSelectAbajo.SelectedRows.Count > 0 Then

            'Seteo el texto seleccionado
            SetearTextoSelccionado(Me.dgvMultiSelectAbajo.SelectedRows(0).Cells(1).Value, txtItemSelect)

            'Seteo el estilo del datagridview de abajo
            If Me.dgvMultiSelectAbajo.SelectedRows(0).Index + 1 = listaDatos.Rows.Count Then
                'Es el ultimo
                dgvMultiSelectAbajo.Height = 30
            ElseIf Me.dgvMultiSelectAbajo.SelectedRows(0).Index + 2 = listaDatos.Rows.Count Then
                'Penultimo
                dgvMultiSelectAbajo.Height = 80
                ' Scrolling the selected row to the top makes the lower grid start at the
                ' selection; earlier rows appear in the upper grid instead.
                dgvMultiSelectAbajo.FirstDisplayedScrollingRowIndex = Me.dgvMultiSelectAbajo.SelectedRows(0).Index
            Else
                'Cualquier otro
                dgvMultiSelectAbajo.Height = 155
                dgvMultiSelectAbajo.FirstDisplayedScrollingRowIndex = Me.dgvMultiSelectAbajo.SelectedRows(0).Index
            End If

            'Cargo el datasource del grid de arriba (items anteriores al seleccionado)
            Dim dtNuevo As DataTable = listaDatos.Copy()
            ' Removes rows from the end down to and including the selected index, leaving only
            ' earlier rows. For example, with 5 rows and index 3 selected, rows 4 and 3 go and
            ' rows 0 to 2 remain. Walking backward keeps the indexes still to be removed valid.
            For i As Integer = listaDatos.Rows.Count - 1 To Me.dgvMultiSelectAbajo.SelectedRows(0).Index Step -1
                dtNuevo.Rows.RemoveAt(i)
            Next

            dgvMultiSelectArriba.DataSource = dtNuevo
            dgvMultiSelectArriba.Columns(1).Width = dgvMultiSelectArriba.Width
            dgvMultiSelectArriba.Columns(0).Visible = False

            ' With more than three earlier rows the upper grid scrolls to show only the last
            ' three. For index 5 the upper table has 5 rows and scrolls to row 2.
            If dtNuevo.Rows.Count > 3 Then
                dgvMultiSelectArriba.FirstDisplayedScrollingRowIndex = Me.dgvMultiSelectAbajo.SelectedRows(0).Index - 3
            End If
            
            ' Height and top edge are chosen together so the upper grid's bottom stays near the
            ' label for one, two, or three or more rows.
            If dtNuevo.Rows.Count < 2 Then
                dgvMultiSelectArriba.Height = 41
                dgvMultiSelectArriba.Location = New Point(35, 95)
            ElseIf dtNuevo.Rows.Count < 3 Then
                dgvMultiSelectArriba.Height = 80
                dgvMultiSelectArriba.Location = New Point(35, 57)
            Else
                dgvMultiSelectArriba.Height = 130
                dgvMultiSelectArriba.Location = New Point(35, 18)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on Click. The upper table is a prefix of the full one, so the clicked index selects the
    ''' same row in the lower grid, whose SelectionChanged then rebuilds the upper grid.
    ''' </summary>
    Private Sub dgvMultiSelectArriba_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvMultiSelectArriba.Click
        Try
            If Me.dgvMultiSelectArriba.SelectedRows.Count > 0 AndAlso Me.dgvMultiSelectArriba.SelectedRows(0).Index >= 0 Then
                Me.dgvMultiSelectAbajo.ClearSelection()
                Me.dgvMultiSelectAbajo.CurrentCell = Nothing
                Me.dgvMultiSelectAbajo.CurrentCell = Me.dgvMultiSelectAbajo.Rows(Me.dgvMultiSelectArriba.SelectedRows(0).Index).Cells(1)
            End If
        Catch ex As Exception
            'Para evitar errores pe cuando apreta el scrollbar
        End Try
    End Sub

    Private Sub ctlSpinner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Converts the label's position into pbFondo coordinates before reparenting so it keeps
        ' its place on screen while drawn over the picture box.
        txtItemSelect.Location = Me.pbFondo.PointToClient(Me.PointToScreen(Me.txtItemSelect.Location))
        txtItemSelect.Parent = pbFondo

        'Cargo el valor por defecto
        If Trim(ValorPorDefecto) <> "" Then
            ' Each matching row is selected in turn, so if several rows share the value, the last
            ' one stays selected.
            For i = 0 To listaDatos.Rows.Count - 1
                If listaDatos.Rows(i)(0) = Trim(ValorPorDefecto) Then
                    Me.dgvMultiSelectAbajo.ClearSelection()
                    Me.dgvMultiSelectAbajo.CurrentCell = Nothing
                    Me.dgvMultiSelectAbajo.CurrentCell = Me.dgvMultiSelectAbajo.Rows(i).Cells(1)
                End If
            Next
        End If

        ' The default row is selected before the grids are disabled, so it still shows in
        ' read-only mode.
        If SoloLectura Then
            Me.dgvMultiSelectAbajo.Enabled = False

            Me.dgvMultiSelectArriba.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Picks the largest bold font whose character limit fits the trimmed text: up to 16 characters
    ''' at 26 points, up to 28 at 18, up to 38 at 14.
    ''' </summary>
    Private Sub SetearTextoSelccionado(ByVal Texto As String, ByVal Control As Label)
        Dim ValorSeleccionado As String = Trim(Texto)

        If Len(ValorSeleccionado) <= ANCHO_MAXIMO_CARACTERES_SELECCIONADO_GRANDE Then
            Dim fuente As Drawing.Font = New Drawing.Font(Control.Font.FontFamily, FUENTE_TAMANIO_GRANDE, FontStyle.Bold)
            Control.Font = fuente
            Control.Text = ValorSeleccionado
        ElseIf Len(ValorSeleccionado) <= ANCHO_MAXIMO_CARACTERES_SELECCIONADO_MEDIANO Then
            Dim fuente As Drawing.Font = New Drawing.Font(Control.Font.FontFamily, FUENTE_TAMANIO_MEDIANO, FontStyle.Bold)
            Control.Font = fuente
            Control.Text = ValorSeleccionado
        ElseIf Len(ValorSeleccionado) <= ANCHO_MAXIMO_CARACTERES_SELECCIONADO_CHICO Then
            Dim fuente As Drawing.Font = New Drawing.Font(Control.Font.FontFamily, FUENTE_TAMANIO_CHICO, FontStyle.Bold)
            Control.Font = fuente
            Control.Text = ValorSeleccionado
        Else
            Dim fuente As Drawing.Font = New Drawing.Font(Control.Font.FontFamily, FUENTE_TAMANIO_CHICO, FontStyle.Bold)
            Control.Font = fuente
            ' Longer text stays at 14 points and is cut to 38 characters plus "...", so a
            ' 45-character text shows as 41 characters.
            ValorSeleccionado = Microsoft.VisualBasic.Left(ValorSeleccionado, ANCHO_MAXIMO_CARACTERES_SELECCIONADO_CHICO) + "..."
            Control.Text = ValorSeleccionado
        End If
    End Sub
#End Region
  
End Class
End Namespace
