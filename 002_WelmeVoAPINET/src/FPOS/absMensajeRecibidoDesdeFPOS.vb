' Decodes text frames received from the FPOS terminal into typed message objects.
' ConstruirMensajeRecibido classifies a frame with GetTipoMensajeFromStr, which reads the
' 6-character command code after the <INICMD> tag. It then builds the matching subclass and passes
' it the raw string. Derived classes can use the protected helpers to parse the frame:
' ControlarCRCYRecortarMensajePOS checks the length carried after <LRC> and strips the framing,
' ObtenerCamposMensaje splits the body into a name-to-value dictionary, and ObtenerValorCampo
' reads from that dictionary without throwing. A separate shared path, CargarTransaccionByXML,
' walks an XML payload and pushes its VALOR texts and COLECCION groups into an ITransaccion.
Imports WelmeVo.API.NET.IPOS

Namespace FPOS
    Friend MustInherit Class absMensajeRecibidoDesdeFPOS
#Region "Defino Constantes"
        ''' <summary>
        ''' Every command constant below is exactly this long. GetTipoMensajeFromStr reads this many
        ''' characters right after the prefix tag, so a code of any other length could never match.
        ''' </summary>
        Protected Const LARGO_NOMBRE_COMANDO = 6
        ''' <summary>
        ''' Tags are built by wrapping a name in these two characters. For example, INICIO_ELEMENTO
        ''' &amp; PREFIJO_MENSAJE &amp; FIN_ELEMENTO gives "&lt;INICMD&gt;", which is 8 characters.
        ''' </summary>
        Protected Const INICIO_ELEMENTO = "<"
        Protected Const FIN_ELEMENTO = ">"

        ''' <summary>
        ''' A frame is &lt;INICMD&gt;, the command code, the fields, &lt;FINCMD&gt;, &lt;LRC&gt; and
        ''' a 5-digit number, in that order. ControlarCRCYRecortarMensajePOS depends on that suffix
        ''' being the very end of the string.
        ''' </summary>
        Protected Const PREFIJO_MENSAJE = "INICMD"
        Protected Const SUFIJO_MENSAJE = "FINCMD"

        Protected Const CAMPO_LRC = "LRC"
        ''' <summary>
        ''' The 5 characters after &lt;LRC&gt; are read as a number and compared with the body
        ''' length; they are not used as a checksum. For example, "00026" means a 26-character body.
        ''' </summary>
        Protected Const LARGO_LRC = 5

        ''' <summary>
        ''' Each field in the body has the form &lt;CAMPO&gt;name&lt;VALOR&gt;value&lt;FS&gt;.
        ''' VALOR_CAMPO is also the XML element name that ObtenerValorXML treats as holding a value.
        ''' </summary>
        Protected Const NOMBRE_CAMPO = "CAMPO"
        Protected Const VALOR_CAMPO = "VALOR"
        Protected Const SEPARADOR_CAMPO = "FS"

        ''' <summary>
        ''' Response codes end in RSP. The three codes ending in RQC (ACARQC, ARARQC, PRNRQC) map to
        ''' PedirCampoEnAPI, ReportarAvanceEnAPI and Imprimir.
        ''' </summary>
        Protected Const COMANDO_RESPUESTAPING = "APIRSP"
        Protected Const COMANDO_PEDIRCAMPOENAPI = "ACARQC"
        Protected Const COMANDO_REPORTARAVANCEENAPI = "ARARQC"

        Protected Const COMANDO_RESPUESTARETORNARTARJETATRN = "ATJRSP"
        Protected Const COMANDO_RESPUESTATRNPROCESAR = "ATRRSP"
        Protected Const COMANDO_RESPUESTATRNCONFIRMAR = "ATCRSP"
        Protected Const COMANDO_RESPUESTATRNCONSULTARCONFIRMACION = "ATORSP"
        Protected Const COMANDO_RESPUESTATRNREVERSAR = "ARVRSP"

        Protected Const COMANDO_RESPUESTACIEPROCESAR = "ACRRSP"
        Protected Const COMANDO_RESPUESTACIECONSULTARESTADO = "ACORSP"

        Protected Const COMANDO_IMPRIMIR = "PRNRQC"
        Protected Const COMANDO_RESPUESTAREIMPRIMIR = "PRRRSP"

        Protected Const COMANDO_RESPUESTALEERTARJETA = "AMSRSP"

        Protected Const COMANDO_RESPUESTAERROR = "ERRRSP"

        Protected Const COMANDO_RESPUESTA_PIN_RSA = "RSARSP"

        'OPERACIONES
        Protected Const COMANDO_RESPUESTA_OP_VERSIONES = "VERRSP"
        Protected Const COMANDO_RESPUESTA_OP_REINICIAR = "REBRSP"
        Protected Const COMANDO_RESPUESTA_OP_INGRESARALFA = "INARSP"
        Protected Const COMANDO_RESPUESTA_OP_INGRESARNUM = "INNRSP"
        Protected Const COMANDO_RESPUESTA_OP_INGRESARCONFIRMACION = "INCRSP"
        Protected Const COMANDO_RESPUESTA_OP_INGRESARFECH = "INFRSP"
        Protected Const COMANDO_RESPUESTA_OP_INGRESARENC = "INERSP"
        Protected Const COMANDO_RESPUESTA_OP_CANCELAR = "CANRSP"
        Protected Const COMANDO_RESPUESTA_OP_DESCARGAR_IMAGEN = "DWIRSP"
        Protected Const COMANDO_RESPUESTA_OP_DESCARGAR_ACTUALIZACION = "UPFRSP"
        Protected Const COMANDO_RESPUESTA_OP_CEDULA_DATOS_BIOGRAFICOS = "CDBRSP"
        Protected Const COMANDO_RESPUESTA_OP_CEDULA_LIBERAR = "CLIRSP"
        Protected Const COMANDO_RESPUESTA_OP_CEDULA_LEER_MRZ = "CMRRSP"
        Protected Const COMANDO_RESPUESTA_OP_CEDULA_LEER_NRODOC = "CNDRSP"
        Protected Const COMANDO_RESPUESTA_OP_CEDULA_LEER_CERTPART = "CCTRSP"
        Protected Const COMANDO_RESPUESTA_OP_CEDULA_MATCH_ON_CARD = "CMCRSP"
        Protected Const COMANDO_RESPUESTA_OP_CEDULA_FIRMAR_HASH = "CFHRSP"
        Protected Const COMANDO_RESPUESTA_OP_CEDULA_LEER_FOTO = "CLFRSP"
        Protected Const COMANDO_RESPUESTA_OP_LEER_BANDA = "BANRSP"
        Protected Const COMANDO_RESPUESTA_OP_STM = "STMRSP"
        Protected Const COMANDO_RESPUESTA_OP_ACTIVAR_BRIDGE = "BRGRSP"
        Protected Const COMANDO_RESPUESTA_OP_VERSION_BRIDGE = "BVERSP"
#End Region

#Region "Enumeraciones"
        ''' <summary>
        ''' A new member needs two cases: one in GetTipoMensajeFromStr, which produces it from a
        ''' code, and one in ConstruirMensajeRecibido, which builds its class. If the second case is
        ''' missing, the factory throws for that message.
        ''' </summary>
        Enum TipoMensajeRecibidoDesdePOS
            RespuestaPing

            RespuestaRetornarTarjetaTrn
            RespuestaProcesarTrn
            RespuestaConfirmarTrn
            RespuestaConsultaConfirmacionTrn
            RespuestaReversarTrn

            RespuestaProcesarCierre
            RespuestaConsultaEstadoCierre

            PedirCampoEnAPI
            ReportarAvanceEnAPI

            Imprimir
            RespuestaReimprimir

            RespuestaLeerTarjeta

            RespuestaError

            'PIN Online
            RespuestaGestionPINRSA

            'OPERACIONES
            RespuestaOPObtenerVersiones
            RespuestaOPReiniciar
            RespuestaOPIngresarAlfa
            RespuestaOPIngresarNum
            RespuestaOPIngresarFech
            RespuestaOPIngresarConfirmacion
            RespuestaOPIngresarEnc
            RespuestaOPCancelar
            RespuestaOPDescargarImagen
            RespuestaOPActivarBridge
            RespuestaOPVersionBridge
            RespuestaOPDescargarActualizacion
            RespuestaOPCedulaDatosBiograficos
            RespuestaOPCedulaLiberar
            RespuestaOPCedulaLeerMRZ
            RespuestaOPCedulaLeerNroDoc
            RespuestaOPCedulaLeerCertParte
            RespuestaOPCedulaMatchOnCard
            RespuestaOPCedulaFirmarHash
            RespuestaOPCedulaLeerFotoParte
            RespuestaOPLeerBanda
            RespuestaOPComandoSTM
        End Enum
#End Region

        ''' <summary>
        ''' Each concrete message returns the kind it represents, so callers can switch on it after
        ''' ConstruirMensajeRecibido hands back the base type.
        ''' </summary>
        Public MustOverride ReadOnly Property TipoMensajeRecibido() As TipoMensajeRecibidoDesdePOS

        ''' <summary>
        ''' Factory for all received messages. The full raw frame, prefix included, is passed
        ''' unchanged to the chosen subclass constructor. Too-short strings and unknown codes throw
        ''' from GetTipoMensajeFromStr before any object is built.
        ''' </summary>
        Public Shared Function ConstruirMensajeRecibido(ByVal strMensajeRecibido As String) As absMensajeRecibidoDesdeFPOS
            Dim xTipoMensaje As TipoMensajeRecibidoDesdePOS
            xTipoMensaje = GetTipoMensajeFromStr(strMensajeRecibido)
            Select Case xTipoMensaje
                Case TipoMensajeRecibidoDesdePOS.RespuestaPing
                    Return New MensajeRespPingFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaError
                    Return New MensajeRespErrorFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaRetornarTarjetaTrn
                    Return New MensajeRespTrnRetornarTarjetaFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaProcesarTrn
                    Return New MensajeRespTrnProcesarFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaConfirmarTrn
                    Return New MensajeRespTrnConfirmarFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaConsultaConfirmacionTrn
                    Return New MensajeRespTrnConsultaConfirmacionFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaReversarTrn
                    Return New MensajeRespTrnReversarFPOS(strMensajeRecibido)

                Case TipoMensajeRecibidoDesdePOS.RespuestaProcesarCierre
                    Return New MensajeRespCierreProcesarFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaConsultaEstadoCierre
                    Return New MensajeRespCierreConsultarEstadoFPOS(strMensajeRecibido)

                Case TipoMensajeRecibidoDesdePOS.RespuestaReimprimir
                    Return New MensajeRespReimprimirFPOS(strMensajeRecibido)

                Case TipoMensajeRecibidoDesdePOS.PedirCampoEnAPI
                    Return New MensajeRespPedirCampoFPOS(strMensajeRecibido)

                Case TipoMensajeRecibidoDesdePOS.Imprimir
                    Return New MensajeRespImprimirFPOS(strMensajeRecibido)

                Case TipoMensajeRecibidoDesdePOS.RespuestaLeerTarjeta
                    Return New MensajeRespLeerTarjetaFPOS(strMensajeRecibido)

                Case TipoMensajeRecibidoDesdePOS.ReportarAvanceEnAPI
                    Return New MensajeRespReportarAvanceFPOS(strMensajeRecibido)

                    'PIN Online
                Case TipoMensajeRecibidoDesdePOS.RespuestaGestionPINRSA
                    Return New MensajeRespGestionPinRSAFPOS(strMensajeRecibido)

                    'OPERACIONES
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPObtenerVersiones
                    Return New MensajeRespOpObtenerVersionesFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPReiniciar
                    Return New MensajeRespOpReiniciarFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarAlfa
                    Return New MensajeRespOpIngresarAlfaFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarNum
                    Return New MensajeRespOpIngresarNumFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarConfirmacion
                    Return New MensajeRespOpIngresarConfirmacionFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarFech
                    Return New MensajeRespOpIngresarFECHFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarEnc
                    Return New MensajeRespOpIngresarEncFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar
                    Return New MensajeRespOpCancelarFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarImagen
                    Return New MensajeRespOpDescargarImagenFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPActivarBridge
                    Return New MensajeRespOpActivarBridgeFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPVersionBridge
                    Return New MensajeRespOpVersionBridgeFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarActualizacion
                    Return New MensajeRespOpDescargarActualizacionFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaDatosBiograficos
                    Return New MensajeRespOpCedulaLeerDatosBiograficosFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLiberar
                    Return New MensajeRespOpCedulaLiberarFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerMRZ
                    Return New MensajeRespOpCedulaLeerMRZFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerNroDoc
                    Return New MensajeRespOpCedulaLeerNroDocFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerCertParte
                    Return New MensajeRespOpCedulaLeerCertificadoParteFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaMatchOnCard
                    Return New MensajeRespOpCedulaMatchOnCardFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaFirmarHash
                    Return New MensajeRespOpCedulaFirmarHashFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerFotoParte
                    Return New MensajeRespOpCedulaLeerFotoParteFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPLeerBanda
                    Return New MensajeRespOpLeerBandaFPOS(strMensajeRecibido)
                Case TipoMensajeRecibidoDesdePOS.RespuestaOPComandoSTM
                    Return New MensajeRespOpComandoSTMFPOS(strMensajeRecibido)

                ' Only reached if GetTipoMensajeFromStr returns a member with no case here. Every
                ' member of the enum has a case above.
                Case Else
                    Throw New Exception("Tipo de mensaje de Respuesta " & xTipoMensaje.ToString & " no soportado!")
            End Select
        End Function


#Region "Funciones Genéricas"
        ''' <summary>
        ''' Returns a field-name-to-value dictionary for a frame. The frame is first validated and
        ''' unwrapped, then the command code is dropped, then fields are consumed from the front one
        ''' &lt;FS&gt; at a time. A value containing &lt;FS&gt; is cut at that point, and text after
        ''' the last &lt;FS&gt; is ignored. A repeated field name makes Dictionary.Add throw
        ''' ArgumentException.
        ''' </summary>
        Protected Function ObtenerCamposMensaje(ByVal Msg As String) As Dictionary(Of String, String)
            Dim valor As New Dictionary(Of String, String)

            ' Must run before the field loop: it throws on a length mismatch and leaves only the
            ' command code plus the fields, e.g. "APIRSP<CAMPO>A<VALOR>1<FS>".
            Msg = ControlarCRCYRecortarMensajePOS(Msg)

            Dim campo As String
            Dim ini_campo As String
            Dim ini_valor As String
            Dim strCampo As String
            Dim strValor As String

            'Cargo todos los campos del mensaje en un diccionario
            'POScampo campos separados por FS
            Msg = Right$(Msg, Len(Msg) - 6) 'Recorto el <xxxxxx>
            Do While Msg.IndexOf("<FS>") <> -1
                ' campo is one field without its trailing <FS>, e.g. "<CAMPO>A<VALOR>1", which is
                ' 16 characters.
                campo = Left$(Msg, Msg.IndexOf("<FS>"))
                ' Each offset points just past its tag. In that example ini_campo is 0 + 7 = 7 and
                ' ini_valor is 8 + 7 = 15.
                ini_campo = campo.IndexOf(INICIO_ELEMENTO & NOMBRE_CAMPO & FIN_ELEMENTO) + Len(INICIO_ELEMENTO & NOMBRE_CAMPO & FIN_ELEMENTO)
                ini_valor = campo.IndexOf(INICIO_ELEMENTO & VALOR_CAMPO & FIN_ELEMENTO) + Len(INICIO_ELEMENTO & VALOR_CAMPO & FIN_ELEMENTO)
                ' The name runs from ini_campo up to the start of <VALOR>: length 15 - 7 - 7 = 1,
                ' giving "A".
                strCampo = campo.Substring(CInt(ini_campo), CInt(ini_valor - ini_campo - Len(INICIO_ELEMENTO & VALOR_CAMPO & FIN_ELEMENTO)))
                ' The value is everything after <VALOR> within the field: length 16 - 15 = 1,
                ' giving "1".
                strValor = campo.Substring(CInt(ini_valor), CInt(Len(campo) - ini_valor))

                'Relleno la colección.
                valor.Add(strCampo, strValor)

                'Recorto el msg para dejarlo en condiciones de leer el siguiente campo
                Msg = Right$(Msg, Len(Msg) - Len(campo) - Len(INICIO_ELEMENTO & SEPARADOR_CAMPO & FIN_ELEMENTO))
            Loop

            ObtenerCamposMensaje = valor
        End Function

        ''' <summary>
        ''' Looks up a field in the dictionary built by ObtenerCamposMensaje. Any exception,
        ''' including a missing key or a Nothing dictionary, yields "", so an absent field and a
        ''' field sent with an empty value look the same to the caller.
        ''' </summary>
        Protected Function ObtenerValorCampo(ByVal ListaCampos As Dictionary(Of String, String), _
                                             ByVal Campo As String) As String
            Try
                ObtenerValorCampo = ""

                Dim strValor As String = ""
                strValor = ListaCampos(Campo)

                ObtenerValorCampo = strValor
            Catch ex As Exception
                ObtenerValorCampo = ""
            End Try
        End Function

        ''' <summary>
        ''' Shared, so the factory can classify a frame before any instance exists. It examines only
        ''' the string length and the 6 characters at offset 8; the LRC length check happens later,
        ''' in ControlarCRCYRecortarMensajePOS.
        ''' </summary>
        Protected Shared Function GetTipoMensajeFromStr(ByVal StrMensaje As String) As TipoMensajeRecibidoDesdePOS
            Dim NombreComando As String
            Dim PosIniComando As Integer

            PosIniComando = Len(INICIO_ELEMENTO & PREFIJO_MENSAJE & FIN_ELEMENTO)
            ' Requires at least 8 + 6 = 14 characters so that Substring cannot run past the end.
            ' Shorter input throws, with the message text included in the error.
            If StrMensaje.Length < PosIniComando + LARGO_NOMBRE_COMANDO Then Throw New Exception("Mensaje: " & StrMensaje & " ,respondido por el POS, no reconocido!")
            ' For example, "<INICMD>APIRSP..." yields "APIRSP". The first 8 characters are skipped
            ' by position and are not compared with the prefix tag.
            NombreComando = StrMensaje.Substring(PosIniComando, LARGO_NOMBRE_COMANDO)

            Select Case NombreComando
                Case COMANDO_RESPUESTAPING
                    Return TipoMensajeRecibidoDesdePOS.RespuestaPing

                Case COMANDO_RESPUESTAERROR
                    Return TipoMensajeRecibidoDesdePOS.RespuestaError

                Case COMANDO_PEDIRCAMPOENAPI
                    Return TipoMensajeRecibidoDesdePOS.PedirCampoEnAPI

                Case COMANDO_REPORTARAVANCEENAPI
                    Return TipoMensajeRecibidoDesdePOS.ReportarAvanceEnAPI

                Case COMANDO_RESPUESTATRNPROCESAR
                    Return TipoMensajeRecibidoDesdePOS.RespuestaProcesarTrn

                Case COMANDO_RESPUESTARETORNARTARJETATRN
                    Return TipoMensajeRecibidoDesdePOS.RespuestaRetornarTarjetaTrn

                Case COMANDO_RESPUESTATRNREVERSAR
                    Return TipoMensajeRecibidoDesdePOS.RespuestaReversarTrn

                Case COMANDO_RESPUESTAREIMPRIMIR
                    Return TipoMensajeRecibidoDesdePOS.RespuestaReimprimir

                Case COMANDO_RESPUESTALEERTARJETA
                    Return TipoMensajeRecibidoDesdePOS.RespuestaLeerTarjeta

                Case COMANDO_RESPUESTATRNCONFIRMAR
                    Return TipoMensajeRecibidoDesdePOS.RespuestaConfirmarTrn

                Case COMANDO_RESPUESTATRNCONSULTARCONFIRMACION
                    Return TipoMensajeRecibidoDesdePOS.RespuestaConsultaConfirmacionTrn

                Case COMANDO_RESPUESTACIEPROCESAR
                    Return TipoMensajeRecibidoDesdePOS.RespuestaProcesarCierre

                Case COMANDO_IMPRIMIR
                    Return TipoMensajeRecibidoDesdePOS.Imprimir

                Case COMANDO_RESPUESTACIECONSULTARESTADO
                    Return TipoMensajeRecibidoDesdePOS.RespuestaConsultaEstadoCierre

                Case COMANDO_RESPUESTA_PIN_RSA
                    Return TipoMensajeRecibidoDesdePOS.RespuestaGestionPINRSA

                    'OPERACIONES
                Case COMANDO_RESPUESTA_OP_VERSIONES
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPObtenerVersiones
                Case COMANDO_RESPUESTA_OP_REINICIAR
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPReiniciar
                Case COMANDO_RESPUESTA_OP_INGRESARALFA
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarAlfa
                Case COMANDO_RESPUESTA_OP_INGRESARNUM
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarNum
                Case COMANDO_RESPUESTA_OP_INGRESARCONFIRMACION
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarConfirmacion
                Case COMANDO_RESPUESTA_OP_INGRESARFECH
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarFech
                Case COMANDO_RESPUESTA_OP_CANCELAR
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar
                Case COMANDO_RESPUESTA_OP_INGRESARENC
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarEnc
                Case COMANDO_RESPUESTA_OP_DESCARGAR_IMAGEN
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarImagen
                Case COMANDO_RESPUESTA_OP_ACTIVAR_BRIDGE
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPActivarBridge
                Case COMANDO_RESPUESTA_OP_VERSION_BRIDGE
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPVersionBridge
                Case COMANDO_RESPUESTA_OP_DESCARGAR_ACTUALIZACION
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarActualizacion
                Case COMANDO_RESPUESTA_OP_CEDULA_DATOS_BIOGRAFICOS
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaDatosBiograficos
                Case COMANDO_RESPUESTA_OP_CEDULA_LIBERAR
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLiberar
                Case COMANDO_RESPUESTA_OP_CEDULA_LEER_MRZ
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerMRZ
                Case COMANDO_RESPUESTA_OP_CEDULA_LEER_NRODOC
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerNroDoc
                Case COMANDO_RESPUESTA_OP_CEDULA_LEER_CERTPART
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerCertParte
                Case COMANDO_RESPUESTA_OP_CEDULA_MATCH_ON_CARD
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaMatchOnCard
                Case COMANDO_RESPUESTA_OP_CEDULA_FIRMAR_HASH
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaFirmarHash
                Case COMANDO_RESPUESTA_OP_CEDULA_LEER_FOTO
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerFotoParte
                Case COMANDO_RESPUESTA_OP_LEER_BANDA
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPLeerBanda
                Case COMANDO_RESPUESTA_OP_STM
                    Return TipoMensajeRecibidoDesdePOS.RespuestaOPComandoSTM

                ' Any code not listed throws instead of falling back to a default type, so the
                ' factory never builds an object for an unknown command.
                Case Else
                    Throw New Exception("Comando " & NombreComando & " respondido por el POS, no reconocido!")
            End Select
        End Function

        ''' <summary>
        ''' Validates the frame by length and returns the body between the prefix and suffix tags.
        ''' It assumes the string ends exactly with &lt;FINCMD&gt;&lt;LRC&gt; and five digits. A
        ''' non-numeric LRC makes CInt throw.
        ''' </summary>
        Protected Function ControlarCRCYRecortarMensajePOS(ByVal Msg As String) As String
            Dim LargoMsg As Integer
            ' LastIndexOf picks the final <LRC>, so an "<LRC>" appearing earlier inside a value
            ' does not affect where the number is read.
            LargoMsg = CInt(Msg.Substring(Msg.LastIndexOf(INICIO_ELEMENTO & CAMPO_LRC & FIN_ELEMENTO) + Len(INICIO_ELEMENTO & CAMPO_LRC & FIN_ELEMENTO), LARGO_LRC))

            Dim strMsgAControlar As String
            ' Drops the trailing 18 characters: 13 for "<FINCMD><LRC>" plus 5 for the number. A
            ' 52-character frame keeps its first 34.
            strMsgAControlar = Left$(Msg, Len(Msg) - (Len(INICIO_ELEMENTO & SUFIJO_MENSAJE & FIN_ELEMENTO & INICIO_ELEMENTO & CAMPO_LRC & FIN_ELEMENTO) + LARGO_LRC))

            Dim CuerpoMsg As String
            ' Removes the 8-character "<INICMD>", which leaves 26 characters in that example. An
            ' LRC of "00026" passes; any other value throws.
            CuerpoMsg = strMsgAControlar.Substring(Len(INICIO_ELEMENTO & PREFIJO_MENSAJE & FIN_ELEMENTO), Len(strMsgAControlar) - Len(INICIO_ELEMENTO & PREFIJO_MENSAJE & FIN_ELEMENTO))
            If Len(CuerpoMsg) <> LargoMsg Then Throw New Exception("Error de comprabcion de LRC de respuesta. Largo en LRC: " & LargoMsg & " , Largo real: " & Len(CuerpoMsg))

            Return CuerpoMsg
        End Function

#End Region

#Region "Funciones del responder"
        ''' <summary>
        ''' Parses XML text and loads every element named RootName into objTrn. GetElementsByTagName
        ''' searches the whole document, so a RootName that occurs at several depths is processed
        ''' once for each occurrence. Malformed XML throws from Load.
        ''' </summary>
        Friend Shared Sub CargarTransaccionByXML(ByVal objTrn As ITransaccion, ByVal XML As String, ByVal RootName As String)
            Dim objXML As New System.Xml.XmlDocument
            ' Trim removes leading whitespace, which XmlDocument.Load rejects when it precedes an
            ' XML declaration.
            Dim objStringReader As New System.IO.StringReader(XML.Trim)
            objXML.Load(objStringReader)
            objStringReader.Close()

            Dim elemXMLList As System.Xml.XmlNodeList
            elemXMLList = objXML.GetElementsByTagName(RootName)

            CargarValoresDeXMLRespuesta(objTrn, RootName, elemXMLList)
        End Sub

        ''' <summary>
        ''' Recursive walk in which Padre is the name of the parent of the nodes in elemList, and
        ''' that name becomes the field name. For example,
        ''' &lt;RESP&gt;&lt;IMPORTE&gt;&lt;VALOR&gt;100&lt;/VALOR&gt;&lt;/IMPORTE&gt;&lt;/RESP&gt;
        ''' with root RESP descends through RESP and IMPORTE; at VALOR it calls
        ''' SetearValorCampo("IMPORTE", "100", False, "ALN").
        ''' </summary>
        Private Shared Sub CargarValoresDeXMLRespuesta(ByVal objTrn As ITransaccion, ByVal Padre As String, ByVal elemList As System.Xml.XmlNodeList)
            Dim i As Integer
            For i = 0 To elemList.Count - 1
                ' Nodes without children are skipped. This drops bare text nodes and empty
                ' elements such as <VALOR/> or <VALOR></VALOR>.
                If elemList(i).HasChildNodes Then
                    ' Each COLECCION becomes a separate transaction, filled from its own children
                    ' and attached to objTrn under the enclosing element's name. Repeated
                    ' COLECCION siblings therefore give one entry each.
                    If elemList(i).Name = "COLECCION" Then
                        Dim NextTrn As ITransaccion = objTrn.ConstruirTransaccionParaColeccion
                        CargarValoresDeXMLRespuesta(NextTrn, elemList(i).Name, elemList(i).ChildNodes)
                        objTrn.AgregarColeccion(Padre, NextTrn)
                    Else
                        ' The result is non-empty only for VALOR elements. Every other element,
                        ' and any VALOR whose text is empty, is descended into with its own name
                        ' as the new Padre.
                        If ObtenerValorXML(elemList(i)) <> "" Then
                            objTrn.SetearValorCampo(Padre, ObtenerValorXML(elemList(i)), False, "ALN")
                        Else
                            CargarValoresDeXMLRespuesta(objTrn, elemList(i).Name, elemList(i).ChildNodes)
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' InnerText joins all descendant text, so any markup nested inside VALOR is flattened into
        ''' one string.
        ''' </summary>
        Private Shared Function ObtenerValorXML(ByVal xmlNode As System.Xml.XmlNode) As String
            If xmlNode.Name = VALOR_CAMPO Then
                Return xmlNode.InnerText
            Else
                Return ""
            End If
        End Function
#End Region

    End Class




End Namespace
