' Collects one numeric value for a field request in a WinForms dialog. On load it checks the
' request's data type, fills the labels, adds or omits a numeric keypad, and shows a default or
' zero value. Keystrokes build a digit string that is shown left-padded to the mask length. Enter
' checks that string against the required, length and range rules and writes it back to the
' request. Escape, the back button or the input timeout mark the request cancelled instead, so the
' caller reads Valor and Cancelado from the shared request object after the form closes.
Imports System.Windows.Forms

Namespace WinFormsGUI
Public Class FrmCampoNumerico

    ''' <summary>
    ''' The request's data type must equal one of these three codes, or CargarDatosCampo throws.
    ''' </summary>
    Dim TIPO_DATOS_PERMITIDO As Object = "NUM"
    Dim TIPO_DATOS_PERMITIDO2 As Object = "NU0"
    Dim TIPO_DATOS_PERMITIDO3 As Object = "LON"
    Dim LARGO_MAX_PERMITIDO As Integer = 9
    Dim MARGEN_TIMEOUT As Integer = 2
    Dim TOP_POSICION_TOUCHPAD As Object = 57
    Dim TOP_MARGEN_TOUCHPAD As Integer = 0
    Dim LEFT_POSICION_TOUCHPAD As Object = 320
    Dim LEFT_MARGEN_TOUCHPAD As Integer = 2

    Dim objSolicitud As IGUIController.ISolicitudCampoEnAPI
    Public Sub New(ByVal Solicitud As IGUIController.ISolicitudCampoEnAPI, ByVal PermiteCerosIzquierda As Boolean)
        InitializeComponent()

        objSolicitud = Solicitud
        Me._PermiteCerosIzquierda = PermiteCerosIzquierda

        ' Val parses the request's timeout text, so "30" gives 28 seconds here. A result of 0 or
        ' less turns the timeout off in tmrFocus_Tick.
        SegundosTimeoutIngreso = Val(objSolicitud.SegundosTimeoutIngreso) - MARGEN_TIMEOUT

    End Sub

#Region "Atributos"
    Private _PermiteCerosIzquierda As Boolean = False
    Private strNumero As String = ""
    Private WithEvents tmrFocus As New Timer
    Private MostrandoValorPorDefecto As Boolean = False
    Private SegundosTimeoutIngreso As Integer = 0
    ''' <summary>
    ''' Set when the form is built, so the timeout counts from creation, not from the last key
    ''' pressed.
    ''' </summary>
    Private TmstInicioIngreso As DateTime = Now()
#End Region

#Region "Comportamiento General"

    Private Sub lblMensaje_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblMensaje.Enter
        btnSiguiente.Focus()
    End Sub
    ''' <summary>
    ''' The text box never keeps focus, so its text is changed only by code.
    ''' </summary>
    Private Sub txtValor_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValor.Enter
        btnSiguiente.Focus()
    End Sub
    Private Sub FrmCampoTemplate_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Every 100 ms the tick checks the timeout and reactivates the form.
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
        ' DateDiff counts whole second boundaries crossed. With a limit of 28, the form cancels on
        ' the first tick after more than 28 have passed.
        If SegundosTimeoutIngreso > 0 AndAlso
            DateDiff(DateInterval.Second, TmstInicioIngreso, Now()) > SegundosTimeoutIngreso Then

            Cancelar()

        End If
        ' Reactivating on each tick keeps the dialog in front. It also raises Activated again,
        ' which only sets the same interval.
        Activate()
    End Sub
    Private Sub FrmCampoMonto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' CargarDatosCampo runs first so an unsupported type throws before anything else. The
        ' default is loaded last so it overwrites the zero text.
        CargarDatosCampo()
        MostrarTouchPad()
        SoloLectura()
        CargarNumeroPorDefecto()

    End Sub
    Private Sub FrmCampoTemplate_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' Enter, Backspace and Escape are matched by their character codes 13, 8 and 27, which
        ' equal these Keys values.
        If Asc(e.KeyChar) = Keys.Enter Then
            Siguiente()
        ElseIf Asc(e.KeyChar) = Keys.Back Then
            ' Backspace clears the whole number, not just the last digit.
            limpiarMonto()
        ElseIf Asc(e.KeyChar) = Keys.Escape Then
            Cancelar()
        Else

            ' The key is ignored when the field is read-only, the key is not a digit, or the
            ' length has reached WFCampoLargoMax with no default shown (a default the key
            ' replaces). A maximum of 0 means no limit.
            If objSolicitud.SoloLectura _
                Or Not IsNumeric(e.KeyChar) _
                Or (objSolicitud.WFCampoLargoMax > 0 AndAlso Not MostrandoValorPorDefecto AndAlso
                    objSolicitud.WFCampoLargoMax = strNumero.Length) Then Exit Sub


            ' The first digit replaces a shown default instead of being appended to it.
            If MostrandoValorPorDefecto Then
                limpiarMonto()
                MostrandoValorPorDefecto = False
            End If

            strNumero &= e.KeyChar.ToString
        End If

        ' For example, "42" with a five-character mask shows "00042". After Backspace, this
        ' padding replaces the "" or "0" set by limpiarMonto with zeros to the mask length.
        txtValor.Text = strNumero.PadLeft(Me.objSolicitud.WFCampoMascara.Length, CChar("0"))

    End Sub
    Private Sub btnAnterior_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnterior.GotFocus
        DevolverFoco()
    End Sub

#End Region

#Region "Comportamiento Formulario"
    Private Sub CargarDatosCampo()

        If Me.objSolicitud.WFCampoTpoDatos <> TIPO_DATOS_PERMITIDO _
            AndAlso Me.objSolicitud.WFCampoTpoDatos <> TIPO_DATOS_PERMITIDO2 _
            AndAlso Me.objSolicitud.WFCampoTpoDatos <> TIPO_DATOS_PERMITIDO3 Then
            Throw New Exception("Tipo de Datos " & Me.objSolicitud.WFCampoTpoDatos.ToString & " no se puede mostrar en Formulario " & Me.Name)
        End If

        lblTitulo.Text = Me.objSolicitud.WFCampoDescripcion
        SetearDescripcion()

        If objSolicitud.WFCampoNoLegible Then
            txtValor.PasswordChar = "•"
        End If
    End Sub
    Private Sub SetearDescripcion()
        ' Only the first two lines of a multi-line message are used, and the second gets a
        ' trailing colon.
        If objSolicitud.WFCampoMensaje.IndexOf(Environment.NewLine) > -1 Then
            lblMensaje.Text = objSolicitud.WFCampoMensaje.Split(New String() {Environment.NewLine}, StringSplitOptions.None)(0)
            lblMensaje2.Text = objSolicitud.WFCampoMensaje.Split(New String() {Environment.NewLine}, StringSplitOptions.None)(1) & ":"
        Else
            lblMensaje.Text = ""
            lblMensaje2.Text = objSolicitud.WFCampoMensaje & ":"
        End If
    End Sub
    Private Sub SoloLectura()
        If objSolicitud.SoloLectura Then txtValor.ReadOnly = True
    End Sub
    Private Sub MostrarTouchPad()
        ' The keypad is created even when hidden, because its width is used to resize the form.
        Dim TeclaNum As New CtlTecladoNum
        If objSolicitud.MostrarTouchPad Then
            With TeclaNum
                .Name = "CtlNumPad"
                .Location = New System.Drawing.Point(LEFT_POSICION_TOUCHPAD, TOP_POSICION_TOUCHPAD)
            End With
            Me.Controls.Add(TeclaNum)
        Else
            'Si No se muestra lo ajustamos
            Me.Width = Me.Width - (TeclaNum.Width + LEFT_MARGEN_TOUCHPAD)
            Me.Left = Me.Left + ((TeclaNum.Width + LEFT_MARGEN_TOUCHPAD) / 2)
        End If

    End Sub
    Private Sub CargarNumeroPorDefecto()
        txtValor.Text = "0".PadLeft(Me.objSolicitud.WFCampoMascara.Length, CChar("0"))
        ' A blank or non-numeric default leaves the zero display and an empty number.
        If strNumero.Length = LARGO_MAX_PERMITIDO Or Not IsNumeric(Me.objSolicitud.ValorPorDefecto) Then Exit Sub

        ' Only a non-blank, non-zero default counts as a shown default that the first digit
        ' replaces.
        If Trim(Me.objSolicitud.ValorPorDefecto) <> "" AndAlso Trim(Me.objSolicitud.ValorPorDefecto) <> "0" Then
            MostrandoValorPorDefecto = True
        End If

        ' When input is forced, the default is never displayed, even if the flag above was set.
        If objSolicitud.ValorObligarIngreso Then
            strNumero = ""
            txtValor.Text = ""
        Else
            strNumero = Trim(Me.objSolicitud.ValorPorDefecto)
            txtValor.Text = strNumero.PadLeft(Me.objSolicitud.WFCampoMascara.Length, CChar("0"))
        End If
    End Sub
    Private Sub limpiarMonto()
        If Me.objSolicitud.SoloLectura Then Exit Sub
        strNumero = ""
        If Me.objSolicitud.ValorObligarIngreso Then
            txtValor.Text = ""
        Else
            txtValor.Text = "0"
        End If
    End Sub

#End Region

#Region "BIZ"

    Private Sub Cancelar()

        ' Cancelling always sets Valor to 0 as well as Cancelado.
        Me.objSolicitud.Valor = 0
        Me.objSolicitud.Cancelado = True
        ' The timer stops before closing, so a pending tick cannot cancel or reactivate the form
        ' again.
        Me.tmrFocus.Enabled = False
        Me.Close()

    End Sub
    Private Sub Siguiente()
        Try
            If String.IsNullOrEmpty(strNumero) AndAlso Me.objSolicitud.WFCampoRequerido Then
                Throw New Exception("¡Este campo es obligatorio!")
            End If

            ' When leading zeros are allowed, "000" passes this check. Otherwise a required field
            ' whose value is 0 is rejected.
            If (Val(strNumero) = 0 AndAlso Me.objSolicitud.WFCampoRequerido) And Not _PermiteCerosIzquierda Then
                Throw New Exception("¡Este campo es obligatorio!")
            End If

            ' The minimum length counts typed characters, including leading zeros.
            If Me.objSolicitud.WFCampoLargoMin > 0 AndAlso _
                Me.objSolicitud.WFCampoLargoMin > strNumero.Length Then
                Throw New Exception("Dato ingresado debe tener un largo minimo de " & CType(Me.objSolicitud.WFCampoLargoMin, String) & ".")
            End If

            ' A bound of 0, or a non-numeric bound that Val reads as 0, means no bound. For
            ' example, Desde "10" rejects "9".
            If Val(Me.objSolicitud.WFCampoValorDesde) <> 0 AndAlso _
                Val(Me.objSolicitud.WFCampoValorDesde) > Val(strNumero) Then
                Throw New Exception("Dato ingresado no supera el minimo permitido. Desde: " & Me.objSolicitud.WFCampoValorDesde)
            End If

            If Val(Me.objSolicitud.WFCampoValorHasta) <> 0 AndAlso _
                Val(Me.objSolicitud.WFCampoValorHasta) < Val(strNumero) Then
                Throw New Exception("Dato ingresado supera el maximo permitido. Hasta: " & Me.objSolicitud.WFCampoValorHasta)
            End If

            Me.objSolicitud.Valor = Trim(strNumero)
            Me.objSolicitud.Cancelado = False
            Me.tmrFocus.Enabled = False

            Me.Close()

        Catch ex As Exception
            MostrarMensajeError(ex.Message)
            Exit Sub
        End Try
    End Sub
#End Region

#Region "Acciones"
    Private Sub MostrarMensajeError(ByVal strError As String)
        lblError.Text = strError
        pnlError.Visible = True
    End Sub
    ''' <summary>
    ''' Called when btnAnterior gains focus, so focus goes back to the Next button.
    ''' </summary>
    Private Sub DevolverFoco()
        btnSiguiente.Focus()
    End Sub
#End Region

End Class
End Namespace
