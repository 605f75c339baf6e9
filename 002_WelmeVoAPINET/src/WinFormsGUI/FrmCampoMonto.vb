' Collects a money amount for an API field request and writes the result back into that request
' object. The amount is kept as a string of cent digits (strMonto), which keypresses extend and
' FormatearMonto shows with two decimals. Load checks the field type, lays out the keypad, applies
' read-only mode and shows the default, in that order. A 100 ms timer keeps re-activating the form
' and cancels once the shortened timeout has elapsed. Siguiente validates before storing and
' closing, while Cancelar stores zero and marks the request cancelled.
Namespace WinFormsGUI
Public Class FrmCampoMonto

    Private TIPO_DATOS_PERMITIDO = "MNT"
    Private LARGO_MAX_PERMITIDO As Integer = 9
    Private MARGEN_TIMEOUT As Integer = 2 'Se Acota el timeout para que el formulario interactue con el usuario y no con la api

    Private TOP_POSICION_TOUCHPAD = 50
    Private TOP_MARGEN_TOUCHPAD As Integer = 0   'Margen de distancia en la parte superior
    Private LEFT_POSICION_TOUCHPAD = 320
    Private LEFT_MARGEN_TOUCHPAD As Integer = 2   'Margen de distancia a los lados en el centro

    Private objSolicitud As WelmeVo.API.NET.IGUIController.ISolicitudCampoEnAPI

    'Campos
    Private strMonto As String = "0"

    Private WithEvents tmrFocus As New Timer

    ''' <summary>
    ''' Set only for a nonzero default, so the first digit typed replaces the default instead of
    ''' being appended to it.
    ''' </summary>
    Private MostrandoValorPorDefecto As Boolean = False

    'Contador de segundos Transcurridos 
    Private SegundosTimeoutIngreso As Integer = 0
    'Contador de segundos Transcurridos 
    Private TmstInicioIngreso As DateTime = Now

    Public Sub New(ByVal Solicitud As WelmeVo.API.NET.IGUIController.ISolicitudCampoEnAPI)
        InitializeComponent()
        objSolicitud = Solicitud
        ' A request timeout of 30 gives 28 seconds here; a timeout of 2 or less gives zero or
        ' less, which turns off the timeout check in tmrFocus_Tick.
        SegundosTimeoutIngreso = Val(objSolicitud.SegundosTimeoutIngreso) - MARGEN_TIMEOUT
    End Sub

    ''' <summary>
    ''' Focus is pushed to btnSiguiente so the label and the text box never keep it, and the amount
    ''' is only changed through the form's key handling.
    ''' </summary>
    Private Sub lblMensaje_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMensaje.Enter
        btnSiguiente.Focus()
    End Sub

    Private Sub txtValor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValor.Enter
        btnSiguiente.Focus()
    End Sub

    Private Sub FrmCampoTemplate_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Runs on every activation; the timer both enforces the timeout and re-activates the form.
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

        If SegundosTimeoutIngreso > 0 Then
            ' TmstInicioIngreso is set when the form object is created, so elapsed seconds count
            ' from construction rather than from Load.
            If DateDiff(DateInterval.Second, TmstInicioIngreso, Now) > SegundosTimeoutIngreso Then
                Cancelar()
            End If
        End If

        Me.Activate()
    End Sub

    Private Sub FrmCampoMonto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CargarDatosCampo()
        MostrarTouchPad()
        SoloLectura()
        CargarMontoPorDefecto()
    End Sub

    Private Sub FrmCampoTemplate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Backspace clears the whole amount to zero rather than removing one digit.
        If Asc(e.KeyChar) = 13 Then
            'Enter es activado
            Siguiente()
            Exit Sub
        ElseIf Asc(e.KeyChar) = 8 Then
            'Borrar es activado
            limpiarMonto()
            Exit Sub
        ElseIf Asc(e.KeyChar) = 27 Then
            'Escape es activado
            Cancelar()
            Exit Sub
        End If

        'Debe ser Solo lectura o que ya no se puedan ingresar más caracteres
        If objSolicitud.SoloLectura Or Not IsNumeric(e.KeyChar) Or (objSolicitud.WFCampoLargoMax > 0 AndAlso objSolicitud.WFCampoLargoMax = strMonto.Length) Then
        Else
            'Limpiar valor por defecto si es que este se está mostrando
            If MostrandoValorPorDefecto Then
                limpiarMonto()
                MostrandoValorPorDefecto = False
            End If
            ModificarMonto(e.KeyChar.ToString())
        End If
    End Sub

    Private Sub btnAnterior_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnterior.GotFocus
        ' Keeps focus off the back button so it stays on btnSiguiente.
        DevolverFoco()
    End Sub

    Private Sub CargarDatosCampo()

        'Carga los datos en campos de la forma

        'Chequeo que el tipo de dato coincida
        If objSolicitud.WFCampoTpoDatos <> TIPO_DATOS_PERMITIDO Then
            ' Thrown during Load, so a request of the wrong data type never reaches the input
            ' stage.
            Throw New Exception("Tipo de Datos " & objSolicitud.WFCampoTpoDatos.ToString() & " no se puede mostrar en Formulario " & Me.Name)
        End If

        lblTitulo.Text = objSolicitud.WFCampoDescripcion
        SetearDescripcion()
    End Sub

    Private Sub SetearDescripcion()

        ' With a line break, the first part goes to lblMensaje and the second part plus a colon to
        ' lblMensaje2; any further parts are dropped, and without a break the top label is left
        ' blank.
        If objSolicitud.WFCampoMensaje.IndexOf(Environment.NewLine) > -1 Then
            lblMensaje.Text = objSolicitud.WFCampoMensaje.Split({Environment.NewLine}, StringSplitOptions.None)(0)
            lblMensaje2.Text = objSolicitud.WFCampoMensaje.Split({Environment.NewLine}, StringSplitOptions.None)(1) & ":"
        Else
            lblMensaje.Text = ""
            lblMensaje2.Text = objSolicitud.WFCampoMensaje & ":"
        End If

    End Sub

    Private Sub SoloLectura()
        If objSolicitud.SoloLectura Then
            txtValor.ReadOnly = True
        End If
    End Sub

    Private Sub MostrarTouchPad()

        ' Created even when hidden, because its width is needed to shrink the form.
        Dim Teclado As New CtlTecladoNum()

        If objSolicitud.MostrarTouchPad Then

            With Teclado
                .Name = "CtlNumPad"
                .Location = New System.Drawing.Point(LEFT_POSICION_TOUCHPAD, TOP_POSICION_TOUCHPAD)
            End With
            Me.Controls.Add(Teclado)
        Else
            ' With a keypad 200 wide and a margin of 2, the form loses 202 pixels of width and
            ' moves 101 pixels right, so it stays centred.
            Me.Width = Me.Width - (Teclado.Width + LEFT_MARGEN_TOUCHPAD)
            Me.Left = Me.Left + (Teclado.Width + LEFT_MARGEN_TOUCHPAD) / 2

        End If

    End Sub

    Private Sub CargarMontoPorDefecto()
        If strMonto.Length <> LARGO_MAX_PERMITIDO Then
            If objSolicitud.ValorPorDefecto <> 0 Then
                MostrandoValorPorDefecto = True
            End If
            ' CInt rounds the default to a whole number that is then read as cents, so a default
            ' of 1500 shows as "15.00".
            strMonto = CInt(objSolicitud.ValorPorDefecto)
            FormatearMonto()
        End If
    End Sub

    Private Sub limpiarMonto()
        If objSolicitud.SoloLectura Then Exit Sub
        strMonto = "0"
        txtValor.Text = "0.00"
    End Sub

    Private Sub FormatearMonto()

        ' "5" becomes "0.05", "42" becomes "0.42" and "12345" becomes "123.45".
        If strMonto.Length = 1 Then
            txtValor.Text = "0.0" & strMonto
        ElseIf strMonto.Length = 2 Then
            txtValor.Text = "0." & strMonto
        Else
            txtValor.Text = Mid(strMonto, 1, strMonto.Length - 2) & "." & Mid(strMonto, strMonto.Length - 1, 2)
        End If

    End Sub

    Private Sub ModificarMonto(ByVal CaracterAAgregar As String)

        If strMonto.Length = LARGO_MAX_PERMITIDO Then
            Exit Sub
        End If

        ' Going through CInt drops the leading zero, so "0" plus "7" gives "7". Nine digits stay
        ' below the Integer limit.
        strMonto = CInt(strMonto & CaracterAAgregar)

        FormatearMonto()

    End Sub

    Private Sub Cancelar()
        objSolicitud.Valor = 0
        objSolicitud.Cancelado = True
        ' Stopping the timer keeps a later tick from calling Cancelar again after the form closes.
        tmrFocus.Enabled = False
        Me.Close()
    End Sub

    Private Sub Siguiente()
        Try
            'Validar Y si es requerido
            If Val(strMonto) = 0 Then
                If objSolicitud.WFCampoRequerido Then
                    Throw New Exception("¡Este campo es obligatorio!")
                End If
            End If

            'Validar Largo minimo
            If objSolicitud.WFCampoLargoMin > 0 AndAlso objSolicitud.WFCampoLargoMin > strMonto.Length Then
                Throw New Exception("Dato ingresado debe tener un largo minimo de " & objSolicitud.WFCampoLargoMin & ".")
            End If

            'Validar Rango
            If objSolicitud.WFCampoValorDesde <> "" Then
                ' The range is compared in whole units: "1550" becomes 15.5.
                If objSolicitud.WFCampoValorDesde > (Long.Parse(strMonto) / 100) Then
                    Throw New Exception("Dato ingresado no supera el minimo permitido. Desde: " & objSolicitud.WFCampoValorDesde)
                End If
            End If

            'Validar Rango
            If objSolicitud.WFCampoValorHasta <> 0 Then
                If objSolicitud.WFCampoValorHasta < (Long.Parse(strMonto) / 100) Then
                    Throw New Exception("Dato ingresado supera el maximo permitido. Hasta: " & objSolicitud.WFCampoValorHasta)
                End If
            End If

            ' The stored value stays in cents and is not divided by 100.
            objSolicitud.Valor = Long.Parse(strMonto)
            objSolicitud.Cancelado = False
            tmrFocus.Enabled = False
            Me.Close()

        Catch ex As Exception
            ' Any validation failure shows the message in the error panel and leaves the form open
            ' for correction.
            MostrarMensajeError(ex.Message)
        End Try
    End Sub

    Private Sub MostrarMensajeError(ByVal strError As String)
        'Mostramos en Pantalla el error obtenido y dejamos corriendo el hilo con el API
        lblError.Text = strError
        pnlError.Visible = True
    End Sub

    Private Sub DevolverFoco()
        btnSiguiente.Focus()
    End Sub

End Class
End Namespace
