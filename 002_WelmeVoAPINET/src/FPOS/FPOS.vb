' Adapts the IPOS interface to a payment terminal reached through an IConexionPOS connection. Each
' public call builds a request message object, turns it into text, sends it with a per-call
' timeout and parses the reply into a received-message object. Card transactions go through
' ProcesarRespuestaPOS, which answers the terminal's intermediate requests (field prompts,
' progress, printing) by raising events and sending results back, until a final reply fills the
' ITransaccion. The newer device operations instead check the reply type with
' ValidarErrorDeOperaciones and copy fields into ByRef outputs. A transaction ping reply sets
' shared state, the delay RETARDO and the compression flag, which later sends read, and failures
' reach callers as exceptions.
Imports WelmeVo.API.NET.IPOS

Namespace FPOS
Public Class FPOS
    Implements WelmeVo.API.NET.IPOS.IPOS

    ''' <summary>
    ''' Timeout in seconds applied to the connection for pings only, so a terminal that does not
    ''' answer is detected after 2 seconds instead of the normal timeout.
    ''' </summary>
    Const SEGUNDOS_TIMEOUT_PING As Integer = 2

    ''' <summary>
    ''' Delay in milliseconds taken from the terminal's ping reply. It is 0 until
    ''' ProcesarRespuestaPing sets it, and later sends wait this long, or pad up to it, before
    ''' talking to the terminal.
    ''' </summary>
    Dim RETARDO As Integer = 0
    ''' <summary>
    ''' Set from the ping reply. Outgoing compression happens only when this is True and the caller
    ''' also allows it.
    ''' </summary>
    Dim POSSOPORTACOMPRESION As Boolean = False

    ''' <summary>
    ''' Connection shared by every call. Its timeout is overwritten before each send, so it always
    ''' reflects the most recent call.
    ''' </summary>
    Private _objCnx As IConexionPOS.IConexionPOS
    ''' <summary>
    ''' Timeout used by the overload of EnviarDatosAlPOS that takes no explicit timeout. The
    ''' constructor replaces the 30 with its argument.
    ''' </summary>
    Private _SegundosTimeout As Integer = 30
    Private _TrazaEncendida As Boolean
    ''' <summary>
    ''' Protocol version stamped into every message of the newer operations. It stays as last set by
    ''' SetAPIVER.
    ''' </summary>
    Private _APIVER As String = String.Empty
    ''' <summary>
    ''' Passed to the connection's PermiteCancelar before sends that allow remote cancel. It is
    ''' stored as given, and its meaning lies in the connection.
    ''' </summary>
    Private _PermiteCancelacionRemota As Integer

    ''' <summary>
    ''' These three events implement the interface's events, so handlers attach through IPOS. They
    ''' are raised synchronously inside the reply loop, so the answer to the terminal is sent only
    ''' after the handlers return.
    ''' </summary>
    Private Event evtPedirCampoEnAPI As IPOS.IPOS.PedirCampoEnAPIEventHandler Implements IPOS.IPOS.PedirCampoEnAPI
    Private Event evtReportarAvanceEnAPI As IPOS.IPOS.ReportarAvanceEnAPIEventHandler Implements IPOS.IPOS.ReportarAvanceEnAPI
    Private Event evtImprimir As IPOS.IPOS.ImprimirEventHandler Implements IPOS.IPOS.Imprimir

    ''' <summary>
    ''' One upload chunk: its base64 text and the SHA-1 hex of that text.
    ''' </summary>
    Private Structure ArchivoParte
        Public Property sha1 As String
        Public Property parteBase64 As String
    End Structure

    ''' <summary>
    ''' Copies the company, terminal, address and port onto the supplied connection, which this
    ''' instance then uses for every send. The timeout, trace and cancel settings are kept here and
    ''' applied per send.
    ''' </summary>
    Public Sub New(ByVal CnxPOS As IConexionPOS.IConexionPOS, ByVal EmpCod As String,
                   ByVal TermCod As String, ByVal IP As String,
                   ByVal Puerto As Integer, ByVal SegsTimeout As Integer,
                   ByVal TrazaEncendida As Boolean, ByVal PermiteCancelar As Integer)

        _objCnx = CnxPOS
        _objCnx.EmpCod = EmpCod
        _objCnx.TermCod = TermCod
        _objCnx.IP = IP
        _objCnx.Puerto = Puerto
        Me._PermiteCancelacionRemota = PermiteCancelar

        _SegundosTimeout = SegsTimeout
        _TrazaEncendida = TrazaEncendida
    End Sub


#Region "Trans API"
    ''' <summary>
    ''' Each card method below follows one pattern: build the message for the operation from objTrn,
    ''' send it, then let ProcesarRespuestaPOS walk the terminal's replies. The walk ends when the
    ''' final reply is loaded into objTrn or an exception is thrown.
    ''' </summary>
    Public Sub TarjetasCargarDatosTarjeta(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.TarjetasCargarDatosTarjeta
        Dim strResp As String = ""
        Dim objMensajeRetornarTarjetaFPOS As New MensajeTrnRetornarTarjetaFPOS(objTrn)
        strResp = Me.EnviarDatosAlPOS(False, objMensajeRetornarTarjetaFPOS)
        ProcesarRespuestaPOS(objTrn, strResp)
    End Sub

    ''' <summary>
    ''' This is the only operation that passes True to allow compression. Even so, its request is
    ''' compressed only after a ping reported that the terminal supports it.
    ''' </summary>
    Public Sub TarjetasProcesarTransaccion(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.TarjetasProcesarTransaccion
        Dim strResp As String = ""
        Dim objMensajeProcesarFPOS As New MensajeTrnProcesarFPOS(objTrn)
        strResp = Me.EnviarDatosAlPOS(True, objMensajeProcesarFPOS)
        ProcesarRespuestaPOS(objTrn, strResp)
    End Sub

    Public Sub TarjetasConfirmarTransaccion(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.TarjetasConfirmarTransaccion
        Dim strResp As String = ""
        Dim objMensajeConfirmarFPOS As New MensajeTrnConfirmarFPOS(objTrn)
        strResp = Me.EnviarDatosAlPOS(False, objMensajeConfirmarFPOS)
        ProcesarRespuestaPOS(objTrn, strResp)
    End Sub

    Public Sub TarjetasReversarTransaccion(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.TarjetasReversarTransaccion
        Dim strResp As String = ""
        Dim objMensajeReversarFPOS As New MensajeTrnReversarFPOS(objTrn)
        strResp = Me.EnviarDatosAlPOS(False, objMensajeReversarFPOS)
        ProcesarRespuestaPOS(objTrn, strResp)
    End Sub

    Public Sub TarjetasConsultarConfirmacionTransaccion(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.TarjetasConsultarConfirmacionTransaccion
        Dim strResp As String = ""
        Dim objMensajeConsultaConfirmacionFPOS As New MensajeTrnConsultarConfirmacionFPOS(objTrn)
        strResp = Me.EnviarDatosAlPOS(False, objMensajeConsultaConfirmacionFPOS)
        ProcesarRespuestaPOS(objTrn, strResp)
    End Sub

    Public Sub TarjetasProcesarCierre(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.TarjetasProcesarCierre
        Dim strResp As String = ""
        Dim objMensajeProcesarCierreFPOS As New MensajeCierreProcesarFPOS(objTrn)
        strResp = Me.EnviarDatosAlPOS(False, objMensajeProcesarCierreFPOS)
        ProcesarRespuestaPOS(objTrn, strResp)
    End Sub

    Public Sub TarjetasConsultarEstadoCierre(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.TarjetasConsultarEstadoCierre
        Dim strResp As String = ""
        Dim objMensajeConsultarEstadoCierreFPOS As New MensajeCierreConsultarEstadoFPOS(objTrn)
        strResp = Me.EnviarDatosAlPOS(False, objMensajeConsultarEstadoCierreFPOS)
        ProcesarRespuestaPOS(objTrn, strResp)
    End Sub

    Public Sub TarjetasReimprimir(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.TarjetasReimprimir
        Dim strResp As String = ""
        Dim objMensajeReimprimirFPOS As New MensajeReimprimirFPOS(objTrn)
        strResp = Me.EnviarDatosAlPOS(False, objMensajeReimprimirFPOS)
        ProcesarRespuestaPOS(objTrn, strResp)
    End Sub

    Public Sub TarjetasLeerTarjeta(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.TarjetasLeerTarjeta
        Dim strResp As String = ""
        Dim objMensajeLeerTarjetaFPOS As New MensajeLeerTarjetaFPOS(objTrn)
        strResp = Me.EnviarDatosAlPOS(False, objMensajeLeerTarjetaFPOS)
        ProcesarRespuestaPOS(objTrn, strResp)
    End Sub

    Public Sub GestionarPinRSA(ByVal objTrn As ITransaccion) Implements WelmeVo.API.NET.IPOS.IPOS.GestionarPinRSA
        Dim StrResp As String = ""
        Dim ObjMsjFPOS As New MensajeGestionarPinRSAFPOS(objTrn)
        StrResp = Me.EnviarDatosAlPOS(False, ObjMsjFPOS)
        ProcesarRespuestaPOS(objTrn, StrResp)
    End Sub


#End Region

#Region "Funciones propias"

    ''' <summary>
    ''' Envia un string al POS, espera la respuesta y la retorna
    ''' </summary>
    ''' <param name="CompresionPermitida">Indica si el mensaje admite ser comprimido (True) o no (False)</param>
    ''' <param name="objMensajeEnvioAlFPOS">Objeto con el mensaje a ser enviado (sin compresion)</param>
    ''' <returns>La respuesta del POS en formato Sring</returns>
    Private Function EnviarDatosAlPOS(ByVal CompresionPermitida As Boolean, ByVal objMensajeEnvioAlFPOS As absMensajeEnvioAlFPOS) As String
        ' The plain message is built first, so the trace shows it uncompressed even when the text
        ' on the wire is compressed.
        Dim strMsgEnvPOS As String = objMensajeEnvioAlFPOS.ObtenerMensajeFPOS()
        Dim strResp As String = ""
        ' Both connection settings are reset on every call, because the other overload and the
        ' operation methods change them. Without this, a short ping timeout or an earlier cancel
        ' setting would carry over.
        _objCnx.SegundosTimeout = _SegundosTimeout
        _objCnx.PermiteCancelar = _PermiteCancelacionRemota
        Try
            ' Compression needs both the terminal's capability from the last ping and the caller's
            ' permission.
            If POSSOPORTACOMPRESION AndAlso CompresionPermitida Then
                Me.LoguearTraza("ENVIA AL POS (C) -- " & strMsgEnvPOS)

                Dim strCompressor As New StringCompressor
                ' The compressed text gets a leading "X" so the terminal can tell it from plain
                ' text. Replies use the same marker.
                strMsgEnvPOS = strCompressor.ComprimirTextoZLib(strMsgEnvPOS)
                strMsgEnvPOS = strMsgEnvPOS.Insert(0, "X")
            Else
                Me.LoguearTraza("ENVIA AL POS (D) -- " & strMsgEnvPOS)
            End If

            strResp = _objCnx.EnviarDatosAlPOS(strMsgEnvPOS)
            ' A reply that starts with "X" is decompressed whatever POSSOPORTACOMPRESION says. An
            ' empty reply makes ElementAt throw ArgumentOutOfRangeException, which the Catch below
            ' logs and rethrows.
            If strResp.ElementAt(0) = "X" Then
                Dim strCompressor As New StringCompressor
                strResp = strCompressor.DescomprimirTextoZLib(strResp.Substring(1))
                Me.LoguearTraza("RESPUESTA DEL POS (C) -- " & strResp)
            Else
                Me.LoguearTraza("RESPUESTA DEL POS (D) -- " & strResp)
            End If
        Catch ex As Exception
            ' The innermost exception message is logged when tracing is on, and the exception is
            ' passed on, so callers still see the failure.
            LoguearTraza("ERROR -- " & ex.GetBaseException.Message)
            Throw ex
        End Try
        Return strResp
    End Function

    ''' <summary>
    ''' Same send and receive as the overload above, but with a timeout chosen by the caller. It
    ''' does not touch PermiteCancelar, so the connection keeps the last value set. That is why the
    ''' prompt operations set it just before calling here.
    ''' </summary>
    Private Function EnviarDatosAlPOS(ByVal CompresionPermitida As Boolean, ByVal objMensajeEnvioAlFPOS As absMensajeEnvioAlFPOS,
                                      ByVal SegundosTimeOut As Integer) As String
        Dim strMsgEnvPOS As String = objMensajeEnvioAlFPOS.ObtenerMensajeFPOS()
        Dim strResp As String = ""
        _objCnx.SegundosTimeout = SegundosTimeOut
        'Usar _PermiteCancelacionRemota esta OK
        Try


            If POSSOPORTACOMPRESION AndAlso CompresionPermitida Then
                ' The trace includes the timeout, so long-running operations can be told apart in
                ' the log.
                Me.LoguearTraza("ENVIA AL POS (C) TO=" & SegundosTimeOut & " -- " & strMsgEnvPOS)

                Dim strCompressor As New StringCompressor
                strMsgEnvPOS = strCompressor.ComprimirTextoZLib(strMsgEnvPOS)
                strMsgEnvPOS = strMsgEnvPOS.Insert(0, "X")
            Else
                Me.LoguearTraza("ENVIA AL POS (D) TO=" & SegundosTimeOut & " -- " & strMsgEnvPOS)
            End If

            strResp = _objCnx.EnviarDatosAlPOS(strMsgEnvPOS)
            If strResp.ElementAt(0) = "X" Then
                Dim strCompressor As New StringCompressor
                strResp = strCompressor.DescomprimirTextoZLib(strResp.Substring(1))
                Me.LoguearTraza("RESPUESTA DEL POS (C) -- " & strResp)
            Else
                Me.LoguearTraza("RESPUESTA DEL POS (D) -- " & strResp)
            End If
        Catch ex As Exception
            LoguearTraza("ERROR -- " & ex.GetBaseException.Message)
            Throw ex
        End Try
        Return strResp
    End Function

    ''' <summary>
    ''' Ping send: never compressed, always with the fixed 2-second timeout, and it leaves
    ''' PermiteCancelar as it was.
    ''' </summary>
    Private Function EnviarPingAlPOS(ByVal objMensajeEnvioAlFPOS As absMensajeEnvioAlFPOS) As String
        Try

            Dim strMsgEnvPOS As String = objMensajeEnvioAlFPOS.ObtenerMensajeFPOS()
            Dim strResp As String = ""
            ' This overwrites the shared timeout. The next regular send resets it.
            _objCnx.SegundosTimeout = SEGUNDOS_TIMEOUT_PING
            Me.LoguearTraza("ENVIA AL POS PING (D) -- " & strMsgEnvPOS)
            strResp = _objCnx.EnviarDatosAlPOS(strMsgEnvPOS)
            ' A compressed reply is still accepted here, even though the request was sent plain.
            If strResp.ElementAt(0) = "X" Then
                Dim strCompressor As New StringCompressor
                strResp = strCompressor.DescomprimirTextoZLib(strResp.Substring(1))
                Me.LoguearTraza("RESPUESTA DEL POS PING (C) -- " & strResp)
            Else
                Me.LoguearTraza("RESPUESTA DEL POS PING (D) -- " & strResp)
            End If
            Return strResp
        Catch ex As Exception
            LoguearTraza("ERROR -- " & ex.GetBaseException.Message)
            ' LanzarErrorDePing always throws, so any failure, a timeout included, reaches the
            ' caller as "POS NO ESTA LISTO - " plus the uppercased message. The Return below is
            ' not reached.
            Me.LanzarErrorDePing(ex.GetBaseException.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Central dispatch for the card transactions. The reply text becomes a typed message;
    ''' intermediate types (field request, progress, print) are answered and recurse through this
    ''' method with the terminal's next reply, so one call can run many round trips. Final types
    ''' load objTrn and error types throw. A type with no Case, such as the operation replies,
    ''' leaves objTrn untouched and returns silently.
    ''' </summary>
    Private Sub ProcesarRespuestaPOS(ByVal objTrn As ITransaccion, ByVal strResp As String)
        Dim objMensajeRecibidoDesdeFPOS As absMensajeRecibidoDesdeFPOS
        ' The received object is passed below to methods typed with specific subclasses. The
        ' conversion is implicit, so a type code that does not match the object's class would
        ' throw InvalidCastException.
        objMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)

        Select Case objMensajeRecibidoDesdeFPOS.TipoMensajeRecibido
            ' Mensajes pendientes del POS que debe ser procesados
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.PedirCampoEnAPI
                Me.PedirCampoEnAPI(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.ReportarAvanceEnAPI
                Me.ReportarAvanceEnAPI(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.Imprimir
                Me.Imprimir(objTrn, objMensajeRecibidoDesdeFPOS)

                ' Mensajes finales del POS con respuestas a las Integradoras
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaRetornarTarjetaTrn
                Me.CargarRespuestaCargarIDatosTarjetaEnIDatosTarjeta(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaProcesarTrn
                Me.CargarRespuestaProcesarITransaccionEnITransaccion(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConfirmarTrn
                Me.CargarRespuestaConfirmarITransaccionEnITransaccion(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaReversarTrn
                Me.CargarRespuestaReversarITransaccionEnITransaccion(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConsultaConfirmacionTrn
                Me.CargarRespuestaConsultarConfirmacionEnITransaccion(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaProcesarCierre
                Me.CargarRespuestaProcesarCierreEnITransaccion(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConsultaEstadoCierre
                Me.CargarRespuestaConsultarEstadoCierreEnITransaccion(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaReimprimir
                Me.CargarRespuestaReimprimirEnITransaccion(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaLeerTarjeta
                Me.CargarRespuestaLeerTarjetaEnITransaccion(objTrn, objMensajeRecibidoDesdeFPOS)
            ' Mensajes finales del POS con ERRORES a las Integradoras
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaError
                Me.ProcesarRespuestaError(objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar
                ' A cancel coming from the terminal becomes PosException code 1, the same code
                ' ValidarErrorDeOperaciones uses for cancellations.
                Throw New PosException("OPERACION CANCELADA", 1)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaPing
                ' Only a transaction ping reaches this Case, and it is what updates RETARDO and
                ' the compression flag.
                Me.ProcesarRespuestaPing(objTrn, objMensajeRecibidoDesdeFPOS)
            Case absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaGestionPINRSA
                Me.CargarRespuestaGestionPinEnITransaccion(objTrn, objMensajeRecibidoDesdeFPOS)
        End Select

    End Sub

    ''' <summary>
    ''' Handles the terminal asking for a field value: apply defaults, let handlers fill the request
    ''' through the event, answer the terminal, then process its next reply. The answer is built
    ''' from the same request object after the event returns, so whatever handlers set on it is what
    ''' goes back.
    ''' </summary>
    Private Sub PedirCampoEnAPI(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespPedirCampoFPOS)
        Dim objRespPedirCampo As SolicitudCampoEnApiFPOS

        objRespPedirCampo = objMensResp.ObtenerSolicitudCampoEnAPI()

        ' Defaults are applied before the event, so handlers see them and may override them.
        Me.PerdirCampoValorPorDefecto(objTrn, objRespPedirCampo)

        ' Ticks taken before the event measure how long the handlers took, for the padding below.
        Dim dt As New TimeSpan(DateTime.Now.Ticks)
        RaiseEvent evtPedirCampoEnAPI(objRespPedirCampo)
        Dim objMensajePedirCampoRespFPOS As New MensajeResultPedirCampoFPOS(objRespPedirCampo)

        'CONTROL DE RETARDO#############################################################################
        Dim tiempoEnOutput As New TimeSpan(DateTime.Now.Ticks)
        ' Pads the wait so that at least RETARDO ms pass between the request and the answer.
        ' Example: RETARDO 300 with handlers taking 120 ms gives a sleep of 180 ms; handlers
        ' taking 400 ms give no sleep.
        Dim tiempoINT = tiempoEnOutput.Subtract(dt)
        Dim tiempotranscurrido = CInt(tiempoINT.TotalMilliseconds)
        If RETARDO <> 0 AndAlso tiempotranscurrido < RETARDO Then
            Dim s As Integer
            s = (RETARDO - tiempotranscurrido)
            System.Threading.Thread.Sleep(s)
        End If
        'CONTROL DE RETARDO#############################################################################

        Dim strResp As String = EnviarDatosAlPOS(False, objMensajePedirCampoRespFPOS)

        ' Recursion: the terminal's reply to this answer may be another request or the final
        ' reply.
        Me.ProcesarRespuestaPOS(objTrn, strResp)

    End Sub

    ''' <summary>
    ''' Only the "CUOTAS" field is adjusted, and only when the transaction carries
    ''' CUOTASOBLIGARINGRESO equal to 1.
    ''' </summary>
    Private Sub PerdirCampoValorPorDefecto(ByVal objTrn As ITransaccion, ByVal objSolicitud As SolicitudCampoEnApiFPOS)
        If objSolicitud.WFCampoKey = "CUOTAS" Then
            ' Se agrega parametrizacion de version 4 para cuotas
            ' Se define por el parametro CUOTASOBLIGARINGRESO
            Dim obligarIngreso As Boolean = Val("0" & objTrn.ObtenerValorCampoSiExiste("CUOTASOBLIGARINGRESO")) = 1

            ' "0" is prefixed so that a missing or empty value still parses, since Val("0") is 0.
            ' Example: "1" becomes "01", which is 1 and forces entry; "2" or "" do not.
            If obligarIngreso Then
                objSolicitud.ValorObligarIngreso = True
                ' Entry is forced and the default cleared to 0, so the user has to enter the
                ' CUOTAS value rather than accept a preset.
                objSolicitud.ValorPorDefecto = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Progress reports are always acknowledged with result 0. The wait here is the full RETARDO,
    ''' not padded against the handlers' time as in the field and print cases.
    ''' </summary>
    Private Sub ReportarAvanceEnAPI(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespReportarAvanceFPOS)
        Dim objReporteAvanceEnApiFPOS As ReporteAvanceEnApiFPOS
        objReporteAvanceEnApiFPOS = objMensResp.ObtenerReporteAvanceEnAPI()
        RaiseEvent evtReportarAvanceEnAPI(objReporteAvanceEnApiFPOS)
        Dim objMensRespReportarAvance As New MensajeResultReportarAvanceFPOS(0)
        If RETARDO <> 0 Then
            System.Threading.Thread.Sleep(RETARDO)
        End If
        Dim strRespReportarAvance As String = EnviarDatosAlPOS(False, objMensRespReportarAvance)
        Me.ProcesarRespuestaPOS(objTrn, strRespReportarAvance)
    End Sub

    ''' <summary>
    ''' Same cycle as PedirCampoEnAPI: raise the print event, build the result from the same
    ''' document object, pad to RETARDO, answer, then continue with the next reply.
    ''' </summary>
    Private Sub Imprimir(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespImprimirFPOS)
        Dim objDocumentoImpresionFPOS As DocumentoImpresionFPOS
        objDocumentoImpresionFPOS = objMensResp.ObtenerImprimirFPOS()

        Dim dt As New TimeSpan(DateTime.Now.Ticks)
        RaiseEvent evtImprimir(objDocumentoImpresionFPOS)

        Dim objMensRespImprimir As New MensajeResultImprimirFPOS(objDocumentoImpresionFPOS)

        'CONTROL DE RETARDO#############################################################################
        Dim tiempoEnOutput As New TimeSpan(DateTime.Now.Ticks)
        Dim tiempoINT = tiempoEnOutput.Subtract(dt)
        ' Example: RETARDO 500 and a print handler taking 650 ms give no extra sleep, because the
        ' elapsed time already exceeds the delay.
        Dim tiempotranscurrido = CInt(tiempoINT.TotalMilliseconds)
        If RETARDO <> 0 AndAlso tiempotranscurrido < RETARDO Then
            Dim s As Integer
            s = (RETARDO - tiempotranscurrido)
            System.Threading.Thread.Sleep(s)
        End If
        'CONTROL DE RETARDO#############################################################################
        Dim strRespImprimir As String = EnviarDatosAlPOS(False, objMensRespImprimir)

        Me.ProcesarRespuestaPOS(objTrn, strRespImprimir)
    End Sub

#Region "MENSAJES DE FINALIZACION DEL POS"

    ''' <summary>
    ''' These loaders hand the final reply to its own message class, which writes the results into
    ''' objTrn. They give ProcesarRespuestaPOS a typed target for each reply.
    ''' </summary>
    Private Sub CargarRespuestaCargarIDatosTarjetaEnIDatosTarjeta(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespTrnRetornarTarjetaFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

    Private Sub CargarRespuestaProcesarITransaccionEnITransaccion(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespTrnProcesarFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

    Private Sub CargarRespuestaGestionPinEnITransaccion(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespGestionPinRSAFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

    Private Sub CargarRespuestaReimprimirEnITransaccion(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespReimprimirFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

    Private Sub CargarRespuestaLeerTarjetaEnITransaccion(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespLeerTarjetaFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

    Private Sub CargarRespuestaConfirmarITransaccionEnITransaccion(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespTrnConfirmarFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

    Private Sub CargarRespuestaReversarITransaccionEnITransaccion(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespTrnReversarFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

    Private Sub CargarRespuestaConsultarConfirmacionEnITransaccion(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespTrnConsultaConfirmacionFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

    Private Sub CargarRespuestaProcesarCierreEnITransaccion(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespCierreProcesarFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

    Private Sub CargarRespuestaConsultarEstadoCierreEnITransaccion(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespCierreConsultarEstadoFPOS)
        objMensResp.CargarRespuestaEnTransaccion(objTrn)
    End Sub

#End Region

#Region "MENSAJES DE ERROR DEL POS"

    ''' <summary>
    ''' A non-zero CODRESP throws before the fields are read, so a failed ping leaves the earlier
    ''' RETARDO and compression setting in place.
    ''' </summary>
    Private Sub ProcesarRespuestaPing(ByVal objTrn As ITransaccion, ByVal objMensResp As MensajeRespPingFPOS)
        If objMensResp.CODRESP <> 0 Then
            Me.LanzarErrorDePing(objMensResp.MSGRESP)
        End If
        Me.RETARDO = objMensResp.RETARDO
        Me.POSSOPORTACOMPRESION = objMensResp.USACOMPRESION
        ' After a ping the code pauses RETARDO ms, or 250 ms when the terminal reports no delay.
        If Me.RETARDO <> 0 Then
            System.Threading.Thread.Sleep(Me.RETARDO)
        Else
            System.Threading.Thread.Sleep(250)
        End If

    End Sub

    Private Sub ProcesarRespuestaError(ByVal objMensResp As MensajeRespErrorFPOS)
        ' The exception type and its text come from the error message class itself.
        objMensResp.LanzarExceptionConError()
    End Sub

#End Region

#End Region

#Region "Privadas"

    ''' <summary>
    ''' Always throws a plain Exception. Example: MSGResp " busy " gives "POS NO ESTA LISTO - BUSY";
    ''' a blank MSGResp gives just "POS NO ESTA LISTO".
    ''' </summary>
    Private Sub LanzarErrorDePing(ByVal MSGResp As String)
        Dim strMsg As String = "POS NO ESTA LISTO"
        If Trim(MSGResp) <> "" Then
            strMsg = strMsg & " - " & Trim(MSGResp).ToUpper
        End If

        Throw New Exception(strMsg)
    End Sub

    ''' <summary>
    ''' Process-log writes happen only with tracing on, and this gate controls every ENVIA and
    ''' RESPUESTA trace above.
    ''' </summary>
    Private Sub LoguearTraza(ByVal Traza As String)
        If _TrazaEncendida Then
            Utilidades.APILog.Instancia.GrabarLogProc(Traza)
        End If
    End Sub

    ''' <summary>
    ''' The event log entry is written whether tracing is on or not; only the process log depends on
    ''' the trace setting.
    ''' </summary>
    Private Sub LoguearError(ByVal err As String, ByVal ex As Exception)
        If _TrazaEncendida Then
            Utilidades.APILog.Instancia.GrabarLogProc(err)
        End If
        Utilidades.APILog.Instancia.GrabarEventLog(err, ex)
    End Sub

    ''' <summary>
    ''' The order of the checks matters. An error reply always throws its own exception first. When
    ''' the caller expects RespuestaOPCancelar, the PC itself asked to cancel, so the cancel reply
    ''' passes and any other reply ends as PosException code 1. A cancel coming from the terminal
    ''' is also code 1. Any other type mismatch is code 2.
    ''' </summary>
    Private Sub ValidarErrorDeOperaciones(ByVal objMensajeRecibidoDesdeFPOS As absMensajeRecibidoDesdeFPOS,
                                          ByVal tipoMensajeEsperado As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS)

        If objMensajeRecibidoDesdeFPOS.TipoMensajeRecibido = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaError Then
            Dim objMensajeErrorFPOS As MensajeRespErrorFPOS
            ' Implicit conversion to the error subclass, so the error object can throw its own
            ' exception.
            objMensajeErrorFPOS = objMensajeRecibidoDesdeFPOS
            objMensajeErrorFPOS.LanzarExceptionConError()

        ElseIf tipoMensajeEsperado = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar Then
            If objMensajeRecibidoDesdeFPOS.TipoMensajeRecibido <> tipoMensajeEsperado Then Throw New PosException("OPERACION CANCELADA DESDE EL PC", 1)
        ElseIf objMensajeRecibidoDesdeFPOS.TipoMensajeRecibido = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar Then
            Throw New PosException("OPERACION CANCELADA", 1)

        ElseIf objMensajeRecibidoDesdeFPOS.TipoMensajeRecibido <> tipoMensajeEsperado Then

            Throw New PosException("TIPO MENSAJE DE RESPUESTA NO VALIDA", 2)
        End If


    End Sub

    ''' <summary>
    ''' Text and bytes are converted with the current culture's ANSI code page in both directions.
    ''' Base64 characters are ASCII, so each becomes one byte, byte counts equal character counts,
    ''' and the chunks sent reproduce the original text.
    ''' </summary>
    Private Function GetBytesFromString(ByVal str As String) As Byte()
        Dim enc = System.Text.Encoding.GetEncoding(System.Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)
        Return enc.GetBytes(str)
    End Function

    Private Function GetStringFromBytes(ByVal b As Byte()) As String
        Dim enc = System.Text.Encoding.GetEncoding(System.Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)
        Return New String(enc.GetChars(b))

    End Function
#End Region

#Region "NUEVAS VERSIONES"

    ''' <summary>
    ''' Sets the version that every newer operation passes into its message.
    ''' </summary>
    Public Sub SetAPIVER(ByVal APIVER As String) Implements IPOS.IPOS.SetAPIVER
        _APIVER = APIVER
    End Sub

#Region "Trn nueva API"
    ''' <summary>
    ''' Ping through the transaction path. Its reply goes through ProcesarRespuestaPOS, which is
    ''' where RETARDO and the compression flag get updated.
    ''' </summary>
    Public Sub EnviarPing(ByVal objTrn As ITransaccion) Implements IPOS.IPOS.EnviarPing
        Dim strResp As String = ""

        Dim objMensajePingFPOS As New MensajePingFPOS(objTrn)
        strResp = Me.EnviarPingAlPOS(objMensajePingFPOS)
        Me.ProcesarRespuestaPOS(objTrn, strResp)

    End Sub
#End Region

#Region "Operaciones POS Generales"

    ''' <summary>
    ''' Ping for the newer API. The reply is only type-checked, so unlike the transaction ping this
    ''' one does not change RETARDO or the compression flag.
    ''' </summary>
    Public Sub EnviarPing(ByVal EMPCOD As String, ByVal TERMCOD As String, ByVal PDVID As String) Implements IPOS.IPOS.EnviarPing
        Dim objMEnv = New MensajePingFPOS(_APIVER, EMPCOD, TERMCOD, PDVID)
        Dim strResp As String = Me.EnviarPingAlPOS(objMEnv)
        Dim objMRec As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMRec, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaPing)
    End Sub

    ''' <summary>
    ''' Waits RETARDO, sends with a fixed 5-second timeout, checks the reply type and copies the
    ''' four values out. Every path that does not throw returns True, so callers learn of failures
    ''' only through exceptions.
    ''' </summary>
    Public Function GetVersiones(ByRef vSO As String, ByRef vApp As String, ByRef SN As String, ByRef Dispositivo As String) As Boolean _
        Implements IPOS.IPOS.GetVersiones
        Dim objMensaje = New MensajeOpObtenerVersionesFPOS(_APIVER)

        ' While RETARDO is still 0, Sleep(0) only yields the thread.
        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, 5)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPObtenerVersiones)

        ' Implicit conversion to the versions reply, reached only after the type check above has
        ' passed.
        Dim MensRespOP As MensajeRespOpObtenerVersionesFPOS = objMensajeRecibido
        vSO = MensRespOP.VersionSO
        vApp = MensRespOP.VersionApp
        SN = MensRespOP.NroSerie
        Dispositivo = MensRespOP.Dispositivo

        Return True
    End Function

    ''' <summary>
    ''' Same pattern with a 5-second timeout. Nothing is read from the reply beyond its type.
    ''' </summary>
    Public Function DispositivoReiniciar(ByVal EMPCOD As String, ByVal TERMCOD As String, ByVal PDVID As String) As Boolean _
        Implements IPOS.IPOS.DispositivoReiniciar
        Dim objMensaje = New MensajeOpReiniciarFPOS(_APIVER, EMPCOD, TERMCOD, PDVID)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, 5)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPReiniciar)

        Return True
    End Function

    ''' <summary>
    ''' Uses a fixed 500 ms pause and a 3-second timeout regardless of RETARDO. The expected type is
    ''' the cancel acknowledgement, so ValidarErrorDeOperaciones throws code 1 for any other
    ''' non-error reply.
    ''' </summary>
    Public Function CancelarOperacion() As Boolean Implements IPOS.IPOS.CancelarOperacion
        Dim objMensaje = New MensajeOpCancelarFPOS(_APIVER)

        System.Threading.Thread.Sleep(500)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, 3)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar)

        Return True
    End Function

    ''' <summary>
    ''' Uploads base64 text in 5 KB chunks, one message per chunk. Each message carries the part
    ''' count, the SHA-1 of the whole text, the chunk's SHA-1, the total length and the 1-based part
    ''' index. A chunk reply that fails the type check aborts with an exception, and no part is
    ''' resent.
    ''' </summary>
    Public Function DescargarImagen(ByVal NomImagen As String, ByVal ImagenBase64 As String, ByRef Resultado As String) As Boolean _
        Implements IPOS.IPOS.DescargarImagen
        Dim LargoParteKB As Integer = 5
        ' This length is in characters. For base64 text it matches the byte count used for
        ' splitting.
        Dim LargoDatoEnviar = ImagenBase64.Length
        Dim base64Byte As Byte() = GetBytesFromString(ImagenBase64)
        Dim SHA As String = CalcularSHA1DeBase64(base64Byte)

        ' Example: 12000 characters with 5120-byte chunks give three parts of 5120, 5120 and 1760.
        ' Empty text gives no parts, so nothing is sent and the method still reports success.
        Dim partesArchivos As List(Of ArchivoParte) = Me.DividirArchivoEnPartesBase64(base64Byte, 1024 * LargoParteKB)
        Dim i As Integer = 1
        Dim totalPartes As Integer = partesArchivos.Count
        Dim textoParteEnviar As String = ""
        Dim shaPartes As String = ""
        Dim ErrorPrimerab As Boolean = False

        ' i is 1-based because it is sent as the part number. ElementAt(i - 1) maps it back to the
        ' list index.
        While i <= totalPartes

            textoParteEnviar = partesArchivos.ElementAt(i - 1).parteBase64
            shaPartes = partesArchivos.ElementAt(i - 1).sha1

            Dim objMensaje = New MensajeOpDescargarImagenFPOS(_APIVER, NomImagen, totalPartes, SHA,
                                                              shaPartes, LargoDatoEnviar, i, textoParteEnviar)


            ' The RETARDO pause is repeated before every chunk, so upload time grows with the
            ' number of parts.
            System.Threading.Thread.Sleep(RETARDO)

            Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje)
            ' Console progress line, written after the chunk was sent and answered.
            Console.WriteLine("Enviando parte " & i & "-- LARGO BASE64=" & textoParteEnviar.Count)
            Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
            Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarImagen)

            Dim mndesc As MensajeRespOpDescargarImagenFPOS = objMensajeRecibido

            i += 1
        End While
        Resultado = "IMAGEN DESCARGADA OK"
        Return True
    End Function

    ''' <summary>
    ''' The default timeout and the stored cancel setting apply here, because the first overload of
    ''' EnviarDatosAlPOS is used.
    ''' </summary>
    Public Function ActivarBridge() As Boolean Implements IPOS.IPOS.ActivarBridge
        Dim objMensaje = New MensajeOpActivarBridgeFPOS(_APIVER)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPActivarBridge)

        Return True
    End Function

    ''' <summary>
    ''' Version is assigned only after the reply has passed the type check. On any exception it
    ''' keeps the caller's value.
    ''' </summary>
    Public Function VersionBridge(ByRef Version As String) As Boolean Implements IPOS.IPOS.VersionBridge
        Dim objMensaje = New MensajeOpVersionBridgeFPOS(_APIVER)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPVersionBridge)
        Dim mensResp As MensajeRespOpVersionBridgeFPOS = objMensajeRecibido

        Version = mensResp.GetVersionBridge()

        Return True
    End Function

    ''' <summary>
    ''' Prompts on the terminal for text, passing LargoMin and LargoMax along. Cancel is enabled on
    ''' the connection, and the connection timeout is SegEspera + 2, so the terminal's own SegEspera
    ''' expires first. Example: SegEspera 30 gives a 32-second connection timeout.
    ''' </summary>
    Public Function IngresarDatosAlfanumerico(ByVal Titulo As String, ByVal Descripcion As String, ByVal SegEspera As Integer, ByVal LargoMin As Integer, ByVal LargoMax As Integer, ByRef TextoIng As String) As Boolean _
        Implements IPOS.IPOS.IngresarDatosAlfanumerico
        ' Set here because the timeout overload of EnviarDatosAlPOS does not set it.
        Me._objCnx.PermiteCancelar = Me._PermiteCancelacionRemota
        Dim objMensaje = New MensajeOpIngresarDatosAlfaFPOS(_APIVER, Titulo, Descripcion, SegEspera,
                                                            LargoMin, LargoMax)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SegEspera + 2)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarAlfa)

        Dim MensajeResp As MensajeRespOpIngresarAlfaFPOS = objMensajeRecibido
        TextoIng = MensajeResp.DatoIngresado

        Return True
    End Function

    ''' <summary>
    ''' Same flow as IngresarDatosAlfanumerico, with its own message and reply types; NumeroIng gets
    ''' the reply's value.
    ''' </summary>
    Public Function IngresarDatosNumerico(ByVal Titulo As String, ByVal Descripcion As String, ByVal SegEspera As Integer, ByVal LargoMin As Integer, ByVal LargoMax As Integer, ByRef NumeroIng As String) As Boolean _
        Implements IPOS.IPOS.IngresarDatosNumerico
        Me._objCnx.PermiteCancelar = Me._PermiteCancelacionRemota

        Dim objMensaje = New MensajeOpIngresarNumFPOS(_APIVER, Titulo, Descripcion, SegEspera,
                                                      LargoMin, LargoMax)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SegEspera + 2)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarNum)

        Dim MensajeResp As MensajeRespOpIngresarNumFPOS = objMensajeRecibido
        NumeroIng = MensajeResp.DatoIngresado

        Return True
    End Function

    ''' <summary>
    ''' Same flow: FechaMin and FechaMax go to the terminal, and FechaIng gets the reply's value
    ''' once the type check passes.
    ''' </summary>
    Public Function IngresarDatosFecha(ByVal Titulo As String, ByVal Descripcion As String, ByVal SegEspera As Integer, ByVal FechaMin As Date, ByVal FechaMax As Date, ByRef FechaIng As Date) As Boolean _
        Implements IPOS.IPOS.IngresarDatosFecha
        Me._objCnx.PermiteCancelar = Me._PermiteCancelacionRemota
        Dim objMensaje = New MensajeOpIngresarFECHFPOS(_APIVER, Titulo, Descripcion, SegEspera,
                                                       FechaMin, FechaMax)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SegEspera + 2)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarFech)

        Dim MensajeResp As MensajeRespOpIngresarFECHFPOS = objMensajeRecibido
        FechaIng = MensajeResp.DatoIngresado

        Return True
    End Function

    ''' <summary>
    ''' Same flow for a confirmation prompt; respuesta receives the reply's value as an Integer.
    ''' </summary>
    Public Function IngresarDatosConfirmacion(ByVal titulo As String, ByVal descripcion As String, ByVal segEspera As Integer,
                                              ByRef respuesta As Integer) As Boolean _
        Implements IPOS.IPOS.IngresarDatosConfirmacion

        Me._objCnx.PermiteCancelar = Me._PermiteCancelacionRemota
        Dim objMensaje = New MensajeOpIngresarConfirmacionFPOS(_APIVER, titulo, descripcion, segEspera)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, segEspera + 2)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarConfirmacion)

        Dim MensajeResp As MensajeRespOpIngresarConfirmacionFPOS = objMensajeRecibido
        respuesta = MensajeResp.DatoIngresado

        Return True

    End Function

    ''' <summary>
    ''' Survey prompt: CantidadBeep and NomImagen are passed to the terminal along with the wait
    ''' time. The connection again gets a 2-second margin over SegEspera.
    ''' </summary>
    Public Function IngresarEncuesta(ByVal Titulo As String, ByVal Descripcion As String, ByVal CantidadBeep As Integer, ByVal SegEspera As Integer, ByVal NomImagen As String, ByRef Resultado As Integer) As Boolean _
        Implements IPOS.IPOS.IngresarEncuesta
        Me._objCnx.PermiteCancelar = Me._PermiteCancelacionRemota
        Dim objMensaje = New MensajeOpIngresarEncFPOS(_APIVER, Titulo, Descripcion, SegEspera, CantidadBeep, NomImagen)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SegEspera + 2)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarEnc)

        Dim MensajeResp As MensajeRespOpIngresarEncFPOS = objMensajeRecibido
        Resultado = MensajeResp.DatoIngresado

        Return True
    End Function

    ''' <summary>
    ''' Stripe read with cancel enabled. The three outputs are set only after the type check, so on
    ''' an exception they keep the caller's values.
    ''' </summary>
    Public Function LeerBanda(ByVal TipoEncPP As Integer, ByVal SegEspera As Integer, ByVal NomCertificado As String, ByRef Banda As String, ByRef Track1 As String, ByRef Track2 As String) As Boolean _
        Implements IPOS.IPOS.LeerBanda
        Me._objCnx.PermiteCancelar = Me._PermiteCancelacionRemota

        Dim objMensaje = New MensajeOpLeerBandaFPOS(_APIVER, TipoEncPP, SegEspera, NomCertificado)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SegEspera + 2)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPLeerBanda)

        Dim MensajeResp As MensajeRespOpLeerBandaFPOS = objMensajeRecibido
        Banda = MensajeResp.DatoAT
        Track1 = MensajeResp.TRACKI
        Track2 = MensajeResp.TRACKII

        Return True
    End Function

    ''' <summary>
    ''' Sends a command with its packet data and checks the echo. A reply whose COMANDO differs from
    ''' the one sent throws before any output is set.
    ''' </summary>
    Public Function ProcesarComandoSTM(ByVal Comando As String, ByVal SecPaq As String, ByRef oSecCod As Integer, ByRef oSecPaq As String) As Boolean Implements IPOS.IPOS.ProcesarComandoSTM
        Dim objMensaje = New MensajeOpComandoSTMFPOS(_APIVER, Comando, SecPaq)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPComandoSTM)
        Dim MensajeResp As MensajeRespOpComandoSTMFPOS = objMensajeRecibido

        If Comando <> MensajeResp.COMANDO Then
            Throw New System.Exception("COMANDO ENVIADO DIFERENTE AL RECIBIDO (Enviado: " & Comando & " - Recibido: " & MensajeResp.COMANDO & ")")
        End If
        oSecCod = MensajeResp.RESPCOD
        oSecPaq = MensajeResp.DATO

        Return True

    End Function

#End Region

#Region "Operaciones POS Cedula"
    ''' <summary>
    ''' Uses a fixed 45 seconds, passed to the terminal, and 47 on the connection, ignoring
    ''' _SegundosTimeout. Cancel is enabled before the send.
    ''' </summary>
    Public Function CedulaLeerDatosBiograficos(ByRef Resultado As String) As Boolean Implements IPOS.IPOS.CedulaLeerDatosBiograficos
        Me._objCnx.PermiteCancelar = Me._PermiteCancelacionRemota
        Dim SECSTIMEOUT As Integer = 45

        Dim objMensaje = New MensajeOpCedulaLeerDatosBiograficosFPOS(_APIVER, SECSTIMEOUT)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SECSTIMEOUT + 2)

        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaDatosBiograficos)
        Dim rpm As MensajeRespOpCedulaLeerDatosBiograficosFPOS = objMensajeRecibido

        Resultado = rpm.Dato

        Return True
    End Function

    ''' <summary>
    ''' Default timeout path; Resultado receives the reply's Dato.
    ''' </summary>
    Public Function CedulaLiberar(ByRef Resultado As String) As Boolean Implements IPOS.IPOS.CedulaLiberar
        Dim objMensaje = New MensajeOpCedulaLiberarFPOS(_APIVER)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLiberar)

        Dim respLiberar As MensajeRespOpCedulaLiberarFPOS = objMensajeRecibido
        Resultado = respLiberar.Dato

        Return True
    End Function

    ''' <summary>
    ''' Short fixed 5-second timeout. Unlike the biographic read, cancel is not set here, so the
    ''' connection keeps its last value.
    ''' </summary>
    Public Function CedulaLeerMRZ(ByRef Resultado As String) As Boolean Implements IPOS.IPOS.CedulaLeerMRZ
        Dim secsTO As Integer = 5
        Dim objMensaje = New MensajeOpCedulaLeerMRZFPOS(_APIVER)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, secsTO)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerMRZ)

        Dim respLeerMrz As MensajeRespOpCedulaLeerMRZFPOS = objMensajeRecibido
        Resultado = respLeerMrz.Dato

        Return True
    End Function

    Public Function CedulaLeerNroDoc(ByRef Resultado As String) As Boolean Implements IPOS.IPOS.CedulaLeerNroDoc
        Dim secsTO As Integer = 5
        Dim objMensaje = New MensajeOpCedulaLeerNroDocFPOS(_APIVER)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, secsTO)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerNroDoc)

        Dim respNroDoc As MensajeRespOpCedulaLeerNroDocFPOS = objMensajeRecibido
        Resultado = respNroDoc.Dato

        Return True
    End Function

    ''' <summary>
    ''' Reads one numbered part per call, with CantPartes taken from the reply. The reply's part
    ''' number must match the one requested; otherwise the call throws and DatoParte and CantPartes
    ''' are left unchanged.
    ''' </summary>
    Public Function CedulaLeerCertificadoParte(ByVal NroParte As Integer, ByRef CantPartes As String, ByRef DatoParte As String) As Boolean Implements IPOS.IPOS.CedulaLeerCertificadoParte
        Dim SECSTIMEOUT As Integer = 3

        Dim objMensaje = New MensajeOpCedulaLeerCertificadoParteFPOS(_APIVER, NroParte)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SECSTIMEOUT)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerCertParte)

        Dim respLeerCertificadoParte As MensajeRespOpCedulaLeerCertificadoParteFPOS = objMensajeRecibido

        If NroParte <> respLeerCertificadoParte.NroParte Then
            Throw New System.Exception("ERROR DESCARGANDO CERTIFICADO NROPARTE ENVIANO NO CORRESPONDE AL NROPARTE RECIBIDO")
        End If

        DatoParte = respLeerCertificadoParte.Dato
        CantPartes = respLeerCertificadoParte.CantPartes
        Return True
    End Function

    ''' <summary>
    ''' Fixed 5-second timeout; CI and MinuciaHex are passed on as given.
    ''' </summary>
    Public Function CedulaMatchOnCard(ByVal CI As String, ByVal MinuciaHex As String, ByRef Resultado As String) As Boolean _
        Implements IPOS.IPOS.CedulaMatchOnCard
        Dim SECSTIMEOUT As Integer = 5
        Dim objMensaje = New MensajeOpCedulaMatchOnCardFPOS(_APIVER, CI, MinuciaHex)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SECSTIMEOUT)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaMatchOnCard)

        Dim respMatch As MensajeRespOpCedulaMatchOnCardFPOS = objMensajeRecibido
        Resultado = respMatch.Dato

        Return True

    End Function

    ''' <summary>
    ''' The terminal gets 90 seconds and the connection 92, with cancel enabled. RecordarPin is
    ''' passed through with the other values.
    ''' </summary>
    Public Function CedulaFirmarHash(ByVal Mensaje As String, ByVal ClaveId As String, ByVal AlgoId As String,
                                     ByVal Hash As String, ByVal RecordarPin As Boolean, ByRef Resultado As String) As Boolean Implements IPOS.IPOS.CedulaFirmarHash
        Me._objCnx.PermiteCancelar = Me._PermiteCancelacionRemota

        Dim SECSTIMEOUT As Integer = 90
        Dim objMensaje = New MensajeOpCedulaFirmarHashFPOS(_APIVER, Mensaje, ClaveId, AlgoId, Hash, SECSTIMEOUT,
                                                           RecordarPin)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SECSTIMEOUT + 2)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaFirmarHash)

        Dim respFirmarHash As MensajeRespOpCedulaFirmarHashFPOS = objMensajeRecibido
        Resultado = respFirmarHash.Dato

        Return True
    End Function

    Public Function CedulaLeerFotoParte(ByVal NroParte As Integer, ByRef CantPartes As String, ByRef DatoParte As String) As Boolean Implements IPOS.IPOS.CedulaLeerFotoParte
        Dim SECSTIMEOUT As Integer = 3

        ' Part 1 gets 30 seconds and every other part 3 seconds. The same part-number check as the
        ' certificate read follows.
        If NroParte = 1 Then
            SECSTIMEOUT = 30
        End If

        Dim objMensaje = New MensajeOpCedulaLeerFotoParteFPOS(_APIVER, NroParte)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje, SECSTIMEOUT)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerFotoParte)

        Dim respLeerFotoParte As MensajeRespOpCedulaLeerFotoParteFPOS = objMensajeRecibido

        If NroParte <> respLeerFotoParte.NroParte Then
            Throw New System.Exception("ERROR DESCARGANDO FOTO NROPARTE ENVIANO NO CORRESPONDE AL NROPARTE RECIBIDO")
        End If

        DatoParte = respLeerFotoParte.Dato
        CantPartes = respLeerFotoParte.CantPartes

        Return True
    End Function

#End Region

#Region "Operaciones POS Cargar Aplicacion"

    ''' <summary>
    ''' Sends Ruta to the terminal with the default timeout. Success means only that the reply had
    ''' the expected type.
    ''' </summary>
    Public Function DescargarActualizacion(ByVal Ruta As String) As Boolean Implements IPOS.IPOS.DescargarActualizacion
        Dim objMensaje = New MensajeOpDescargarActualizacionFPOS(_APIVER, Ruta)

        System.Threading.Thread.Sleep(RETARDO)

        Dim strResp As String = Me.EnviarDatosAlPOS(False, objMensaje)
        Dim objMensajeRecibido As absMensajeRecibidoDesdeFPOS = absMensajeRecibidoDesdeFPOS.ConstruirMensajeRecibido(strResp)
        Me.ValidarErrorDeOperaciones(objMensajeRecibido, absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarActualizacion)

        Dim msum As MensajeRespOpDescargarActualizacionFPOS = objMensajeRecibido

        Return True
    End Function

#End Region

#Region "Operaciones POS Privadas"
    ''' <summary>
    ''' Splits the bytes into consecutive chunks of largoParte, the last one holding the remainder.
    ''' Each chunk carries its own SHA-1 hex. A largoParte of 0 makes the Mod throw
    ''' DivideByZeroException.
    ''' </summary>
    Private Function DividirArchivoEnPartesBase64(ByVal bytes As Byte(), ByVal largoParte As Integer) As List(Of ArchivoParte)
        Dim muestraPartes = New List(Of ArchivoParte)
        Dim tamanoMensaje As Integer = bytes.Length
        ' Example: 12000 bytes with largoParte 5120 give resto 1760, i = 2 + 1 = 3 and largoUltima
        ' 1760. For 10240 bytes, resto is 0, i is 2 and the last part is full size.
        Dim resto As Integer = bytes.Length Mod largoParte
        Dim largoUltima As Integer
        Dim i As Integer
        If resto = 0 Then
            i = tamanoMensaje \ largoParte
            largoUltima = largoParte
        Else
            i = tamanoMensaje \ largoParte
            i = i + 1
            largoUltima = resto
        End If

        Dim totalPartes = i
        For j = 1 To totalPartes
            If j = totalPartes Then
                ' Skip and Take copy the slice. Take with largoUltima gets exactly the tail.
                Dim b = Enumerable.ToArray(Enumerable.Take(Enumerable.Skip(bytes, (j - 1) * largoParte), largoUltima))
                Dim Str = GetStringFromBytes(b)
                muestraPartes.Add(New ArchivoParte With {
                              .sha1 = CalcularSHA1DeBase64(b),
                              .parteBase64 = Str
                              })
            Else
                Dim b = Enumerable.ToArray(Enumerable.Take(Enumerable.Skip(bytes, (j - 1) * largoParte), largoParte))
                Dim s = GetStringFromBytes(b)
                muestraPartes.Add(New ArchivoParte With {
                                  .sha1 = CalcularSHA1DeBase64(b),
                                  .parteBase64 = s
                                  })
            End If

        Next

        Return muestraPartes

    End Function

    ''' <summary>
    ''' Returns the SHA-256 of the bytes as 64 uppercase hex characters.
    ''' </summary>
    Private Function CalcularSHA256DeBinario(ByVal bytes As Byte()) As String

        Dim sha256 As System.Security.Cryptography.SHA256

        sha256 = System.Security.Cryptography.SHA256.Create()
        Dim hash As Byte() = sha256.ComputeHash(bytes)

        Return GetStringFromHash(hash)
    End Function

    ''' <summary>
    ''' Hashes the raw bytes it is given; the result is 40 uppercase hex characters.
    ''' </summary>
    Private Function CalcularSHA1DeBase64(ByVal bytes As Byte()) As String

        Dim sha1 As System.Security.Cryptography.SHA1

        sha1 = System.Security.Cryptography.SHA1.Create()
        Dim hash As Byte() = sha1.ComputeHash(bytes)

        Return GetStringFromHash(hash)
    End Function

    ''' <summary>
    ''' Reads the whole file into memory before hashing. A missing path makes ReadAllBytes throw.
    ''' </summary>
    Private Function CalcularSHA256DeFichero(ByVal url As String) As String
        Dim bytes As Byte() = My.Computer.FileSystem.ReadAllBytes(url)
        Dim sha256 As System.Security.Cryptography.SHA256
        sha256 = System.Security.Cryptography.SHA256.Create()
        Dim hash As Byte() = sha256.ComputeHash(bytes)
        Return GetStringFromHash(hash)
    End Function

    ''' <summary>
    ''' Two uppercase hex digits per byte, in order. An empty array gives an empty string.
    ''' </summary>
    Private Function GetStringFromHash(ByVal hash As Byte()) As String

        Dim result As New System.Text.StringBuilder()
        Dim i As Integer = 0
        While i < hash.Length
            result.Append(hash(i).ToString("X2"))
            i += 1
        End While

        Return result.ToString()
    End Function

#End Region

#End Region

End Class
End Namespace
