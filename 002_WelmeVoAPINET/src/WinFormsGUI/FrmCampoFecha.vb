' Collects a date typed digit by digit, or through an optional numeric touch pad, for the field
' request passed to the constructor, and writes the result back to that request. Load shows any
' default value, checks the data type, sets the labels and mask, places or hides the pad and
' applies read-only mode. KeyPress keeps the digits in strFecha and checks each new digit against
' the mask segment it falls in. Siguiente turns strFecha into a Date and checks it against the
' optional range before closing. A 100 ms timer keeps the form active and cancels it once the
' input timeout runs out.
Namespace WinFormsGUI
Public Class FrmCampoFecha
    ''' <summary>
    ''' CargarDatosCampo throws unless the request's WFCampoTpoDatos equals this code.
    ''' </summary>
    Private TIPO_DATOS_PERMITIDO = "FCH"
    Private LARGO_MAX_PERMITIDO As Integer = 9
    ''' <summary>
    ''' Seconds taken off the requested timeout, so the form cancels itself before that full time
    ''' runs out.
    ''' </summary>
    Private MARGEN_TIMEOUT As Integer = 2
    Private TOP_POSICION_TOUCHPAD = 50
    Private TOP_MARGEN_TOUCHPAD As Integer = 0
    Private LEFT_POSICION_TOUCHPAD = 320
    Private LEFT_MARGEN_TOUCHPAD As Integer = 2
    Private objSolicitud As IGUIController.ISolicitudCampoEnAPI
    Private WithEvents tmrFocus As New Timer
    ''' <summary>
    ''' While True, the next accepted digit first clears the default and then starts a new entry.
    ''' </summary>
    Private MostrandoValorPorDefecto As Boolean = False
    ''' <summary>
    ''' Holds only digits, with no separators, and is what ArmarFecha parses.
    ''' </summary>
    Private strFecha As String = ""
    Private SegundosTimeoutIngreso As Integer = 0
    ''' <summary>
    ''' Set when the form instance is created, so the timeout counts from construction rather than
    ''' from Load.
    ''' </summary>
    Private TmstInicioIngreso As Date = Now

    Public Sub New(ByVal Solicitud As IGUIController.ISolicitudCampoEnAPI)
        InitializeComponent()
        objSolicitud = Solicitud
        ' Val yields 0 for text that is not numeric, so the result is -2 and the timeout check in
        ' tmrFocus_Tick never runs.
        SegundosTimeoutIngreso = Val(objSolicitud.SegundosTimeoutIngreso) - MARGEN_TIMEOUT
    End Sub

    Private Sub lblMensaje_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblMensaje.Enter
        ' Sends focus back to btnSiguiente, so the label never keeps it.
        btnSiguiente.Focus()
    End Sub

    Private Sub txtValor_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValor.GotFocus
        btnSiguiente.Focus()
    End Sub

    Private Sub FrmCampoTemplate_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Started on each activation. Every tick re-activates the form and checks the timeout.
        tmrFocus.Interval = 100
        tmrFocus.Enabled = True
    End Sub

    Private Sub btnSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSiguiente.Click
        Call Siguiente()
    End Sub

    Private Sub btnAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnterior.Click
        Call Cancelar()
    End Sub

    Private Sub tmrFocus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrFocus.Tick
        ' Example: a requested 30 seconds gives 28, so the form cancels on the first tick more
        ' than 28 whole seconds after TmstInicioIngreso.
        If SegundosTimeoutIngreso > 0 Then If DateDiff(DateInterval.Second, TmstInicioIngreso, Now) > SegundosTimeoutIngreso Then Call Cancelar()
        Me.Activate()
    End Sub

    Private Sub FrmCampoMonto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The default is loaded first. SoloLectura runs last, after the text and mask are already
        ' set.
        Call CargarFechaPorDefecto()
        Call CargarDatosCampo()
        Call MostrarTouchPad()
        Call SoloLectura()
    End Sub

    Private Sub FrmCampoTemplate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Asc(e.KeyChar) = 13 Then 'enter
            Call Siguiente()
        ElseIf Asc(e.KeyChar) = 8 Then 'BackSpace
            If objSolicitud.SoloLectura Then Return
            ' Drops the last digit. An empty strFecha stays empty.
            If strFecha.Length > 0 Then strFecha = Mid(strFecha, 1, strFecha.Length - 1)
        ElseIf Asc(e.KeyChar) = 27 Then 'Esc
            Call Cancelar()
        Else
            ' Ignores the key when the form is read-only, when it is not a digit, or when strFecha
            ' has reached WFCampoLargoMax with no default shown (a default the key replaces).
            If objSolicitud.SoloLectura Or Not IsNumeric(e.KeyChar) Or (Not MostrandoValorPorDefecto And objSolicitud.WFCampoLargoMax = strFecha.Length) Then Return
            If MostrandoValorPorDefecto Then
                limpiarFecha()
                MostrandoValorPorDefecto = False
            End If
            ' A digit that ValidarIngreso rejects is dropped, but txtValor is still refreshed
            ' below.
            If ValidarIngreso(e.KeyChar) Then strFecha &= e.KeyChar.ToString
        End If
        txtValor.Text = strFecha
        ' The error panel from a failed Siguiente hides once enough digits have been typed.
        If Me.pnlError.Visible Then If strFecha.Length >= objSolicitud.WFCampoLargoMin Then Me.pnlError.Visible = False
    End Sub

    Private Sub btnAnterior_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnterior.GotFocus
        Call DevolverFoco()
    End Sub

    Private Sub CargarFechaPorDefecto()
        ' strFecha gets the default with "/" and "-" removed, while txtValor shows it unchanged.
        If Not objSolicitud.ValorPorDefecto = "" Then MostrandoValorPorDefecto = True
        strFecha = LimpiarValorPorDefecto(objSolicitud.ValorPorDefecto)
        txtValor.Text = objSolicitud.ValorPorDefecto
    End Sub

    Private Function LimpiarValorPorDefecto(ByVal ValorPorDefecto As String) As String
        ValorPorDefecto = ValorPorDefecto.Replace("/", "").Replace("-", "")
        Return ValorPorDefecto
    End Function

    Private Sub CargarDatosCampo()
        ' Stops Load with an exception for any other data type, so the form is never set up for
        ' the wrong kind of field.
        If objSolicitud.WFCampoTpoDatos <> TIPO_DATOS_PERMITIDO Then Throw New Exception("Tipo de Datos " & objSolicitud.WFCampoTpoDatos.ToString & " no se puede mostrar en Formulario " & Me.Name)
        lblTitulo.Text = objSolicitud.WFCampoDescripcion
        Call SetearDescripcion()
        ' Each y, m or d in the field mask becomes 0, so every date letter is a digit slot in
        ' txtValor's mask.
        txtValor.Mask = objSolicitud.WFCampoMascara.ToLower.Replace("y", "0").Replace("m", "0").Replace("d", "0")
    End Sub

    Private Sub SetearDescripcion()
        ' Only the first two lines of a message that has several lines are shown. The second line,
        ' or the whole single-line message, gets a trailing colon.
        If objSolicitud.WFCampoMensaje.IndexOf(System.Environment.NewLine) > -1 Then
            lblMensaje.Text = objSolicitud.WFCampoMensaje.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None)(0)
            lblMensaje2.Text = objSolicitud.WFCampoMensaje.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None)(1) & ":"
        Else
            lblMensaje.Text = ""
            lblMensaje2.Text = objSolicitud.WFCampoMensaje & ":"
        End If
    End Sub

    Private Sub SoloLectura()
        ' Only txtValor is made read-only. KeyPress and limpiarFecha check SoloLectura on their
        ' own.
        If Not objSolicitud.SoloLectura Then Return
        txtValor.ReadOnly = True
    End Sub

    Private Sub MostrarTouchPad()
        Dim CtlTecladoNumerico As New CtlTecladoNum

        If objSolicitud.MostrarTouchPad Then
            With CtlTecladoNumerico
                .Name = "CtlNumPad"
                .Location = New System.Drawing.Point(LEFT_POSICION_TOUCHPAD, TOP_POSICION_TOUCHPAD)
            End With
            Me.Controls.Add(CtlTecladoNumerico)
        Else 'Si no se muestra el touchpad, centrar formulario respecto a la ventana dependiente
            ' Without the pad, the form narrows by the pad width plus the margin and moves right
            ' by half that amount, so its centre stays in place.
            Me.Width = Me.Width - (CtlTecladoNumerico.Width + LEFT_MARGEN_TOUCHPAD)
            Me.Left = Me.Left + (CtlTecladoNumerico.Width + LEFT_MARGEN_TOUCHPAD) / 2
        End If
    End Sub

    Private Sub limpiarFecha()
        ' Leaves the default in place when the field is read-only.
        If objSolicitud.SoloLectura Then Return
        strFecha = ""
        txtValor.Text = strFecha
    End Sub

    Private Function ValidarIngreso(ByVal Caracter As Char) As Boolean
        ' Finds the mask segment that the next digit falls in. Example: mask dd/mm/yyyy with
        ' strFecha "0503" skips dd and mm (LargoTotal 4), takes "" plus the new digit "2", and
        ' checks "2" against yyyy.
        Dim Mascaras() As String = objSolicitud.WFCampoMascara.Split("/")
        Dim ValorNumerico As String = ""
        Dim LargoTotal As Integer
        For Each Mascara As String In Mascaras
            If (LargoTotal + Mascara.Length) > strFecha.Length Then
                If strFecha.Length > 0 Then ValorNumerico = Mid(strFecha, LargoTotal + 1, strFecha.Length - LargoTotal)
                ValorNumerico &= Caracter
                Return ValidarNumeroMascara(Mascara, ValorNumerico)
            Else
                LargoTotal += Mascara.Length
            End If
        Next
        ' Reached when strFecha already fills every segment, so no further digit is accepted.
        Return False
    End Function

    Private Function ValidarNumeroMascara(ByVal Mascara As String, ByVal Valor As String) As Boolean
        ' An unknown segment, or a yyyy value longer than 4 digits, matches no Return and yields
        ' False.
        Select Case Mascara.ToLower
            Case "dd"
                If Valor.Length = 1 Then Return ValidarDesdeHasta(Valor, 0, 3)
                Return ValidarDesdeHasta(Valor, 1, 31)
            Case "mm"
                If Valor.Length = 1 Then Return ValidarDesdeHasta(Valor, 0, 1)
                Return ValidarDesdeHasta(Valor, 1, 12)
            Case "yy"
                If Valor.Length = 1 Then Return ValidarDesdeHasta(Valor, 0, 9)
                Return ValidarDesdeHasta(Valor, 1, 99)
            Case "yyyy"
                ' The year is checked step by step against ranges: "2", "20" and "205" pass, but
                ' "206" or "3" are rejected as they are typed.
                If Valor.Length = 1 Then Return ValidarDesdeHasta(Valor, 1, 2)
                If Valor.Length = 2 Then Return ValidarDesdeHasta(Valor, 19, 20)
                If Valor.Length = 3 Then Return ValidarDesdeHasta(Valor, 190, 205)
                If Valor.Length = 4 Then Return ValidarDesdeHasta(Valor, 1900, 2050)
        End Select
    End Function

    ''' <summary>
    ''' Valor arrives as a digit string and is converted to Integer when the call is made.
    ''' </summary>
    Private Function ValidarDesdeHasta(ByVal Valor As Integer, ByVal Desde As Integer, ByVal Hasta As Integer) As Boolean
        If Valor >= Desde AndAlso Valor <= Hasta Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function ArmarFecha() As Date
        Return GenerarFecha(strFecha, objSolicitud.WFCampoMascara, False)
    End Function

    Private Function FechaDesde() As Date
        Return GenerarFecha(objSolicitud.WFCampoValorDesde, objSolicitud.WFCampoMascara, True)
    End Function

    Private Function FechaHasta() As Date
        Return GenerarFecha(objSolicitud.WFCampoValorHasta, objSolicitud.WFCampoMascara, True)
    End Function

    Private Function GenerarFecha(ByVal TextoFecha As String, ByVal TextoMascara As String, ByVal TextoConSeparador As Boolean) As Date
        ' Starts from a fixed base date. Each mask segment then overwrites its own part in mask
        ' order.
        Dim Fecha As New Date(2016, 1, 1)
        Dim Mascaras() As String = TextoMascara.Split("/")
        Dim PosLectura As Integer = 1
        For Each Mascara As String In Mascaras
            Call SetearDatoFecha(Fecha, Mid(Mascara, 1, 1), Mid(TextoFecha, PosLectura, Mascara.Length))
            PosLectura += Mascara.Length
            ' Range values are stored with separators, so one character is skipped after each
            ' segment.
            If TextoConSeparador Then PosLectura += 1
        Next
        Return Fecha
    End Function

    Private Sub SetearDatoFecha(ByRef Fecha As Date, ByVal Tipo As String, ByVal Valor As String)
        Select Case Tipo.ToLower
            Case "d"
                Fecha = New Date(Fecha.Year, Fecha.Month, Valor)
            Case "m"
                Fecha = New Date(Fecha.Year, Valor, Fecha.Day)
            Case "y"
                If Valor.Length = 2 Then
                    ' A two-digit year is placed after "20", so 07 becomes 2007.
                    Fecha = New Date("20" & Valor, Fecha.Month, Fecha.Day)
                Else
                    Fecha = New Date(Valor, Fecha.Month, Fecha.Day)
                End If
        End Select
    End Sub

    Private Sub Cancelar()
        'Al cancelar mando $0 para ir actualizando los datos temporales a medida que avanzo en campos
        objSolicitud.Valor = 0
        objSolicitud.Cancelado = True
        tmrFocus.Enabled = False
        Me.Close()
    End Sub

    Private Sub Siguiente()
        Try
            ' Every failed check throws. The catch shows the message, and the form stays open for
            ' correction.
            If strFecha.Length < objSolicitud.WFCampoLargoMin Then Throw New Exception("Dato ingresado debe tener un largo minimo de " & objSolicitud.WFCampoLargoMin & ".")
            Dim DatoVal As Date = ArmarFecha()
            ' The lower bound applies only when WFCampoValorDesde is as long as the mask, that is,
            ' a complete value with separators.
            If objSolicitud.WFCampoValorDesde.Length = objSolicitud.WFCampoMascara.Length AndAlso DatoVal < FechaDesde() Then Throw New Exception("Dato ingresado no supera el minimo permitido. Desde: " & objSolicitud.WFCampoValorDesde)
            If objSolicitud.WFCampoValorHasta.Length = objSolicitud.WFCampoMascara.Length AndAlso DatoVal > FechaHasta() Then Throw New Exception("Dato ingresado supera el maximo permitido. Hasta: " & objSolicitud.WFCampoValorHasta)
            objSolicitud.Valor = DatoVal
            objSolicitud.Cancelado = False
            tmrFocus.Enabled = False
            ' Valor and Cancelado are set before closing, so whoever opened the form reads them
            ' after it closes.
            Me.Close()
        Catch ex As Exception
            Call MostrarMensajeError(ex.Message)
        End Try
    End Sub

    Private Sub MostrarMensajeError(ByVal strError As String)
        lblError.Text = strError
        Me.pnlError.Visible = True
    End Sub

    Private Sub DevolverFoco()
        btnSiguiente.Focus()
    End Sub

End Class
End Namespace
