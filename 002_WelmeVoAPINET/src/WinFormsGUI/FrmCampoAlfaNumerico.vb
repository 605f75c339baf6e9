Namespace WinFormsGUI
''' <summary>
''' Text entry dialog (ALN). Typed characters are kept in strTexto and shown in the read-only box;
''' the on-screen keyboard sends its keys to the focused box, so they reach the form's KeyPress
''' through KeyPreview like those of a physical keyboard.
''' </summary>
Public Class FrmCampoAlfaNumerico

    Private TIPO_DATOS_PERMITIDO = "ALN"
    Private MARGEN_TIMEOUT As Integer = 2 'Se Acota el timeout para que el formulario interactue con el usuario y no con la api

    Private TOP_POSICION_TOUCHPAD = 280
    Private TOP_MARGEN_TOUCHPAD As Integer = 2   'Margen de distancia en la parte inferior
    Private LEFT_POSICION_TOUCHPAD = 1

    Private objSolicitud As IGUIController.ISolicitudCampoEnAPI

    'Campos
    Private strTexto As String = ""

    Private WithEvents tmrFocus As New Timer

    Private MostrandoValorPorDefecto As Boolean = False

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
    ''' Focus stays on the read-only box rather than on a button, so a space typed there is not
    ''' taken as a press of the focused button.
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

    Private Sub FrmCampoAlfaNumerico_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CargarDatosCampo()
        MostrarTouchPad()
        CargarTextoPorDefecto()
    End Sub

    Private Sub FrmCampoTemplate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Siguiente()
            Exit Sub
        ElseIf Asc(e.KeyChar) = 27 Then
            Cancelar()
            Exit Sub
        End If

        If objSolicitud.SoloLectura Then Exit Sub

        If Asc(e.KeyChar) = 8 Then
            'Borrar quita el ultimo caracter
            If strTexto.Length > 0 Then strTexto = Mid(strTexto, 1, strTexto.Length - 1)
        ElseIf Not Char.IsControl(e.KeyChar) Then
            ' The first key typed replaces the default value instead of being appended to it.
            If MostrandoValorPorDefecto Then
                strTexto = ""
                MostrandoValorPorDefecto = False
            End If
            ' A maximum of 0 means no limit.
            If objSolicitud.WFCampoLargoMax > 0 AndAlso strTexto.Length >= objSolicitud.WFCampoLargoMax Then Exit Sub
            strTexto &= e.KeyChar.ToString
        End If
        txtValor.Text = strTexto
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

        If objSolicitud.WFCampoNoLegible Then
            txtValor.PasswordChar = "•"
        End If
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

        Dim Teclado As New CtlTecladoAlfaNum()

        If objSolicitud.MostrarTouchPad Then
            With Teclado
                .Name = "CtlTecladoAlfaNum"
                .Location = New System.Drawing.Point(LEFT_POSICION_TOUCHPAD, TOP_POSICION_TOUCHPAD)
            End With
            Me.Controls.Add(Teclado)
        Else
            ' The keyboard sits below the buttons, so without it the form loses its height plus
            ' the margin and moves down by half that amount to stay centred.
            Me.Height = Me.Height - (Teclado.Height + TOP_MARGEN_TOUCHPAD)
            Me.Top = Me.Top + (Teclado.Height + TOP_MARGEN_TOUCHPAD) / 2
        End If

    End Sub

    Private Sub CargarTextoPorDefecto()
        Dim Defecto As String = Trim(objSolicitud.ValorPorDefecto)
        ' When input is forced, the default is hidden and the user has to type a value.
        If Defecto = "" Or objSolicitud.ValorObligarIngreso Then Exit Sub
        MostrandoValorPorDefecto = True
        strTexto = Defecto
        txtValor.Text = strTexto
    End Sub

    Private Sub Cancelar()
        objSolicitud.Valor = 0
        objSolicitud.Cancelado = True
        tmrFocus.Enabled = False
        Me.Close()
    End Sub

    Private Sub Siguiente()
        Try
            If Trim(strTexto) = "" AndAlso objSolicitud.WFCampoRequerido Then
                Throw New Exception("¡Este campo es obligatorio!")
            End If

            If objSolicitud.WFCampoLargoMin > 0 AndAlso objSolicitud.WFCampoLargoMin > strTexto.Length Then
                Throw New Exception("Dato ingresado debe tener un largo minimo de " & objSolicitud.WFCampoLargoMin & ".")
            End If

            objSolicitud.Valor = Trim(strTexto)
            objSolicitud.Cancelado = False
            tmrFocus.Enabled = False
            Me.Close()

        Catch ex As Exception
            MostrarMensajeError(ex.Message)
        End Try
    End Sub

    Private Sub MostrarMensajeError(ByVal strError As String)
        lblError.Text = strError
        pnlError.Visible = True
    End Sub

    Private Sub DevolverFoco()
        txtValor.Focus()
    End Sub

End Class
End Namespace
