Namespace WinFormsGUI
''' <summary>
''' Yes/no dialog (BLN). S or 1 chooses SI, N or 0 chooses NO, and the arrow keys of the keyboard or
''' of the touch pad switch between them. The answer keeps the form of the default value: a numeric
''' default ("0", "1") is answered "1" or "0", any other as a Boolean.
''' </summary>
Public Class FrmCampoBoolean

    Private TIPO_DATOS_PERMITIDO = "BLN"
    Private MARGEN_TIMEOUT As Integer = 2 'Se Acota el timeout para que el formulario interactue con el usuario y no con la api

    Private TOP_POSICION_TOUCHPAD = 107
    Private LEFT_POSICION_TOUCHPAD = 320
    Private LEFT_MARGEN_TOUCHPAD As Integer = 2   'Margen de distancia a los lados en el centro

    Private objSolicitud As IGUIController.ISolicitudCampoEnAPI

    'Campos
    Private blnValor As Boolean = False
    Private DefectoNumerico As Boolean = False

    Private WithEvents tmrFocus As New Timer

    Private SegundosTimeoutIngreso As Integer = 0
    Private TmstInicioIngreso As DateTime = Now

    Public Sub New(ByVal Solicitud As IGUIController.ISolicitudCampoEnAPI)
        InitializeComponent()
        objSolicitud = Solicitud
        ' Cut by MARGEN_TIMEOUT seconds so the form cancels before the API; zero or less turns the
        ' timeout off.
        SegundosTimeoutIngreso = Val(objSolicitud.SegundosTimeoutIngreso) - MARGEN_TIMEOUT
    End Sub

    ''' <summary>
    ''' Focus stays on the read-only box, which takes the arrow keys that a button would use to move
    ''' focus instead.
    ''' </summary>
    Private Sub lblMensaje_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMensaje.Enter, lblMensaje2.Enter
        DevolverFoco()
    End Sub

    Private Sub FrmCampoTemplate_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        tmrFocus.Interval = 100
        tmrFocus.Enabled = True
    End Sub

    Private Sub btnSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSiguiente.Click
        Siguiente()
    End Sub

    Private Sub btnAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnterior.Click
        Cancelar()
    End Sub

    Private Sub tmrFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFocus.Tick
        If SegundosTimeoutIngreso > 0 AndAlso DateDiff(DateInterval.Second, TmstInicioIngreso, Now) > SegundosTimeoutIngreso Then
            Cancelar()
        End If
        Me.Activate()
    End Sub

    Private Sub FrmCampoBoolean_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CargarDatosCampo()
        MostrarTouchPad()
        CargarValorPorDefecto()
    End Sub

    Private Sub FrmCampoTemplate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case UCase(e.KeyChar)
            Case Chr(13)
                Siguiente()
            Case Chr(27)
                Cancelar()
            Case "S", "1"
                CambiarValor(True)
            Case "N", "0"
                CambiarValor(False)
        End Select
    End Sub

    Private Sub FrmCampoTemplate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            CambiarValor(Not blnValor)
            e.Handled = True
        End If
    End Sub

    Private Sub btnAnterior_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnterior.GotFocus, btnSiguiente.GotFocus
        DevolverFoco()
    End Sub

    Private Sub CargarDatosCampo()
        If objSolicitud.WFCampoTpoDatos <> TIPO_DATOS_PERMITIDO Then
            Throw New Exception("Tipo de Datos " & objSolicitud.WFCampoTpoDatos.ToString() & " no se puede mostrar en Formulario " & Me.Name)
        End If

        lblTitulo.Text = objSolicitud.WFCampoDescripcion
        SetearDescripcion()
    End Sub

    Private Sub SetearDescripcion()
        If objSolicitud.WFCampoMensaje.IndexOf(Environment.NewLine) > -1 Then
            lblMensaje.Text = objSolicitud.WFCampoMensaje.Split(New String() {Environment.NewLine}, StringSplitOptions.None)(0)
            lblMensaje2.Text = objSolicitud.WFCampoMensaje.Split(New String() {Environment.NewLine}, StringSplitOptions.None)(1) & ":"
        Else
            lblMensaje.Text = ""
            lblMensaje2.Text = objSolicitud.WFCampoMensaje & ":"
        End If
    End Sub

    Private Sub MostrarTouchPad()

        Dim Teclado As New CtlTecladoArribaAbajo()

        If objSolicitud.MostrarTouchPad Then
            With Teclado
                .Name = "CtlTecladoArribaAbajo"
                .Location = New System.Drawing.Point(LEFT_POSICION_TOUCHPAD, TOP_POSICION_TOUCHPAD)
            End With
            Me.Controls.Add(Teclado)
        Else
            ' Without the pad, the form narrows by the pad width plus the margin and moves right by
            ' half that amount so it stays centred.
            Me.Width = Me.Width - (Teclado.Width + LEFT_MARGEN_TOUCHPAD)
            Me.Left = Me.Left + (Teclado.Width + LEFT_MARGEN_TOUCHPAD) / 2
        End If

    End Sub

    Private Sub CargarValorPorDefecto()
        ' "1" or "0" is read as a number, "True" or "False" as text; anything else leaves NO.
        Dim Defecto As String = Trim(objSolicitud.ValorPorDefecto)
        DefectoNumerico = IsNumeric(Defecto)
        If DefectoNumerico Then
            blnValor = Val(Defecto) <> 0
        Else
            Boolean.TryParse(Defecto, blnValor)
        End If
        MostrarValor()
    End Sub

    Private Sub CambiarValor(ByVal Valor As Boolean)
        If objSolicitud.SoloLectura Then Exit Sub
        blnValor = Valor
        MostrarValor()
    End Sub

    Private Sub MostrarValor()
        txtValor.Text = IIf(blnValor, "SI", "NO")
    End Sub

    Private Sub Cancelar()
        objSolicitud.Valor = 0
        objSolicitud.Cancelado = True
        tmrFocus.Enabled = False
        Me.Close()
    End Sub

    Private Sub Siguiente()
        If DefectoNumerico Then
            objSolicitud.Valor = IIf(blnValor, "1", "0")
        Else
            objSolicitud.Valor = blnValor
        End If
        objSolicitud.Cancelado = False
        tmrFocus.Enabled = False
        Me.Close()
    End Sub

    Private Sub DevolverFoco()
        txtValor.Focus()
    End Sub

End Class
End Namespace
