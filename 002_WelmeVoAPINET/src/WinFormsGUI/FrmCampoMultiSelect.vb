' Shows a modal field-entry form that lets the user pick one value from the request's list of
' possible values through a spinner control, then writes the choice or a cancellation back into
' the shared ISolicitudCampoEnAPI request. On load it fills the spinner and labels from the
' request and either places a touchpad or narrows the form. After activation a 100 ms timer keeps
' refocusing the spinner and enforces the entry timeout. Enter or the next button calls Siguiente,
' while Escape, the back button or the timeout calls Cancelar, and both then close the form.
Imports WelmeVo.API.NET.IGUIController
Imports System.Data

Namespace WinFormsGUI
Public Class FrmCampoMultiSelect


#Region " Parametros "

    ''' <summary>
    ''' Only requests whose data type equals this code can be shown here; the check runs after the
    ''' spinner has already been added.
    ''' </summary>
    Private TIPO_DATOS_PERMITIDO = "MUL"
    Private LARGO_MAX_PERMITIDO As Integer = 9
    ''' <summary>
    ''' Seconds subtracted from the request's timeout, so a request timeout of 30 gives a 28-second
    ''' limit.
    ''' </summary>
    Private MARGEN_TIMEOUT As Integer = 2

    Private TOP_POSICION_TOUCHPAD = 215
    Private TOP_MARGEN_TOUCHPAD As Integer = 0
    Private LEFT_POSICION_TOUCHPAD = 423
    Private LEFT_MARGEN_TOUCHPAD As Integer = 2

#End Region

#Region " Variables "

    Private WithEvents tmrFocus As New Timer

    Private objSolicitud As ISolicitudCampoEnAPI

    Private MostrandoValorPorDefecto As Boolean = False
    Private ctlSpin As ctlSpinner

    Private SegundosTimeoutIngreso As Integer = 0
    ''' <summary>
    ''' The timeout clock starts when the form object is constructed, not when it is shown or
    ''' activated.
    ''' </summary>
    Private TmstInicioIngreso As Date = Now

#End Region


#Region " Codigo Generado "

    Public Sub New(ByVal Solicitud As ISolicitudCampoEnAPI)

        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        objSolicitud = Solicitud

        ' A result of zero or less turns the timeout off, because the tick only cancels when this
        ' count is positive; any request timeout of 2 or less does that.
        SegundosTimeoutIngreso = Val(objSolicitud.SegundosTimeoutIngreso) - MARGEN_TIMEOUT
    End Sub


#End Region

#Region " Eventos Form "

    Private Sub lblMensaje_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMensaje.Enter
        btnSiguiente.Focus()
    End Sub

    Private Sub txtValor_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        btnSiguiente.Focus()
    End Sub

    Private Sub FrmCampoTemplate_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        tmrFocus.Interval = 100
        tmrFocus.Enabled = True
    End Sub

    Private Sub btnSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSiguiente.Click
        Siguiente()
    End Sub

    ''' <summary>
    ''' While either button is held down, the timer stops, so the tick's refocus of the spinner
    ''' cannot run during the click; releasing the button restarts the timer.
    ''' </summary>
    Private Sub btnSiguiente_Down(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSiguiente.MouseDown, btnAnterior.MouseDown
        tmrFocus.Enabled = False
    End Sub

    Private Sub btnSiguiente_Up(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSiguiente.MouseUp, btnAnterior.MouseUp
        tmrFocus.Enabled = True
    End Sub

    Private Sub btnAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnterior.Click
        Cancelar()
    End Sub

    Private Sub tmrFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFocus.Tick
        ' DateDiff counts elapsed second boundaries, so with a limit of 28 the form cancels on the
        ' first tick after 29 of them.
        If SegundosTimeoutIngreso > 0 AndAlso DateDiff(DateInterval.Second, TmstInicioIngreso, Now) > SegundosTimeoutIngreso Then
            Me.Cancelar()
        End If
        Me.Activate()
        ctlSpin.Foco()
    End Sub

    Private Sub FrmCampoMonto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CargarDatosCampo()
        Me.MostrarTouchPad()
    End Sub

    Private Sub FrmCampoTemplate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Enter confirms and Escape cancels; any other key only clears the default-value flag.
        If Asc(e.KeyChar) = Keys.Enter Then
            Me.Siguiente()
        ElseIf Asc(e.KeyChar) = Keys.Escape Then
            Me.Cancelar()
        Else
            If MostrandoValorPorDefecto Then MostrandoValorPorDefecto = False
        End If
    End Sub

    Private Sub btnAnterior_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnterior.GotFocus
        DevolverFoco()
    End Sub

#End Region


#Region " Metodos Privados "

    Private Sub CargarDatosCampo()
        ' An empty list aborts loading before any control is created.
        If objSolicitud.ListaPosiblesValores.Count = 0 Then
            Throw New Exception("Lista de items de " & objSolicitud.WFCampoKey & " vacia!")
        End If

        Dim _dtb As New DataTable
        _dtb.Columns.Add("Valor")
        _dtb.Columns.Add("Descripcion")
        For Each Item As ISolicitudCampoEnAPI.PosiblesValores In objSolicitud.ListaPosiblesValores
            _dtb.Rows.Add(Item.Valor, Item.Descripcion)
        Next
        ' The spinner gets a two-column table of Valor and Descripcion plus the request's default
        ' value and read-only flag.
        ctlSpin = New ctlSpinner(_dtb, objSolicitud.ValorPorDefecto, objSolicitud.SoloLectura)
        panCampo.Controls.Add(ctlSpin)

        If objSolicitud.WFCampoTpoDatos <> TIPO_DATOS_PERMITIDO Then
            Throw New Exception("Tipo de Datos " & objSolicitud.WFCampoTpoDatos.ToString & " no se puede mostrar en Formulario " & Me.Name)
        End If

        lblTitulo.Text = objSolicitud.WFCampoDescripcion

        SetearDescripcion()
    End Sub

    Private Sub SetearDescripcion()
        ' With a line break, line one fills lblMensaje and line two plus a colon fills
        ' lblMensaje2, and further lines are dropped; "A" newline "B" gives "A" and "B:".
        If (objSolicitud.WFCampoMensaje.IndexOf(Environment.NewLine) > -1) Then
            lblMensaje.Text = objSolicitud.WFCampoMensaje.Split(New String() {Environment.NewLine}, StringSplitOptions.None)(0)
            lblMensaje2.Text = objSolicitud.WFCampoMensaje.Split(New String() {Environment.NewLine}, StringSplitOptions.None)(1) & ":"
        Else
            lblMensaje.Text = ""
            lblMensaje2.Text = objSolicitud.WFCampoMensaje & ":"
        End If
    End Sub

    Private Sub MostrarTouchPad()
        Dim _CtlTecladoArribaAbajo = New CtlTecladoArribaAbajo

        If objSolicitud.MostrarTouchPad Then
            With _CtlTecladoArribaAbajo
                .Name = "CtlTecladoArribaAbajo"
                .Location = New System.Drawing.Point(LEFT_POSICION_TOUCHPAD, TOP_POSICION_TOUCHPAD)
            End With

            Me.Controls.Add(_CtlTecladoArribaAbajo)
        Else
            ' Without the touchpad, the form loses the pad's width plus the margin and moves right
            ' by half that amount, so it stays centred; a 100-pixel pad gives width −102 and left
            ' +51.
            Me.Width = Me.Width - (_CtlTecladoArribaAbajo.Width + LEFT_MARGEN_TOUCHPAD)
            Me.Left = Me.Left + ((_CtlTecladoArribaAbajo.Width + LEFT_MARGEN_TOUCHPAD) / 2)
        End If
    End Sub

    Private Sub Cancelar()
        ' A cancelled entry always stores 0 as the value.
        objSolicitud.Valor = 0
        objSolicitud.Cancelado = True

        tmrFocus.Enabled = False
        tmrFocus.Enabled = False

        Me.Close()
    End Sub

    Private Sub Siguiente()
        ' The confirmed value is the spinner's current selection, which may still be the default.
        objSolicitud.Valor = ctlSpin.SelectedValue()
        objSolicitud.Cancelado = False

        tmrFocus.Enabled = False
        tmrFocus.Enabled = False
        Me.Close()
    End Sub

    Private Sub DevolverFoco()
        btnSiguiente.Focus()
    End Sub

#End Region

End Class
End Namespace
