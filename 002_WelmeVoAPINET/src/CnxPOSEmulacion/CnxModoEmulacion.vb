' Emulates a point-of-sale terminal in memory. It takes the framed request strings the API would
' send, reads the six-character command name, and answers with fixed framed replies instead of
' contacting a device. EnviarDatosAlPOS is the single entry point: it hands each command to a
' ModoEmulacion function, which picks one of the MOCK builders. Two values persist between calls.
' _UltimoPaso walks a purchase through nine exchanges and, when printing happens at the point of
' sale, adds a print request before the confirmation or close status. _Cierre tells a print result
' whether it belongs to a close or to a transaction. Commands must therefore arrive in the order
' the real flow uses, one request per reply, on the same instance.
Namespace CnxPOSEmulacion

    ''' <summary>
    ''' Implements the connection interface so the API can run its whole command flow without a
    ''' device. Every reply is literal text, and because _UltimoPaso and _Cierre persist between
    ''' calls, one instance should carry one conversation at a time.
    ''' </summary>
    Public Class CnxModoEmulacion
        Implements IConexionPOS.IConexionPOS

        Const IMPRESIONMODO_PDV = 1 'paraLaConfiguracionImpresion, en el POS.. por ejemplo en el Tranact Mini POS-, indica que la FiscalPrinter es "Impresion Conectada con aplicacion PDV"
        Const IMPRESIONTIPO_NOIMPRIMIR = 9 'paraLaConfiguracionImpresion. impresora no imprimir
        ''' <summary>
        ''' Every command constant below is exactly six characters. EnviarDatosAlPOS cuts exactly
        ''' this many characters after the opening tag, so a name of any other length could never
        ''' match.
        ''' </summary>
        Protected Const LARGO_NOMBRE_COMANDO As Integer = 6 '6
        Protected Const INICIO_ELEMENTO As String = "<"
        Protected Const FIN_ELEMENTO As String = ">"
        ''' <summary>
        ''' Together with the delimiters this forms the eight-character tag "&lt;INICMD&gt;", which
        ''' starts every request and every reply built here.
        ''' </summary>
        Protected Const PREFIJO_MENSAJE As String = "INICMD"

        Protected Const COMANDO_PING As String = "APIRQC"
        ''' <summary>
        ''' These two are the API's answers to requests the emulator itself sends: ACARQC field
        ''' requests and ARARQC progress reports. The dispatcher treats both as "continue the
        ''' purchase".
        ''' </summary>
        Protected Const COMANDO_RESULTADO_PEDIR_CAMPO As String = "ACARSP"
        Protected Const COMANDO_RESULTADO_REPORTARAVANCEENAPI = "ARARSP"

        ''' <summary>
        ''' These commands start or act on a card transaction. The dispatcher clears _Cierre for
        ''' each of them, and for the ping, so a later print result is routed to the transaction
        ''' confirmation.
        ''' </summary>
        Protected Const COMANDO_RETORNARTARJTRN = "ATJRQC"
        Protected Const COMANDO_PROCESARTRN As String = "ATRRQC"
        Protected Const COMANDO_CONFIRMARTRN As String = "ATCRQC"
        Protected Const COMANDO_CONSULTARCONFIRMACIONTRN As String = "ATORQC"
        Protected Const COMANDO_REVERSARTRN As String = "ARVRQC"


        ''' <summary>
        ''' The API's answer after it has printed a PRNRQC request. It carries no operation of its
        ''' own and is routed by _Cierre.
        ''' </summary>
        Protected Const COMANDO_RESULTADO_IMPRIMIR As String = "PRNRSP"
        ''' <summary>
        ''' Both close commands set _Cierre, so a following print result resumes the close status
        ''' query rather than the confirmation.
        ''' </summary>
        Protected Const COMANDO_PROCESARCIE As String = "ACRRQC"
        Protected Const COMANDO_CONSULTARESTADOCIE As String = "ACORQC"
        Protected Const COMANDO_REIMPRIMIR As String = "PRRRQC"
        Protected Const COMANDO_LECTURAMSR As String = "AMSRQC"

        Private _EmpCod As String
        Private _TermCod As String
        Private _IP As String
        Private _Puerto As Integer
        Private _SegundosTimeout As Integer

        Private _PermiteCancelar As Integer = 0
        ''' <summary>
        ''' Step counter shared by three flows. The purchase sequence uses values 0 to 8, while the
        ''' confirmation and the close status use 0 and 1 to remember that a print request is
        ''' pending. Each completed flow leaves it at 0.
        ''' </summary>
        Private _UltimoPaso As Integer = 0
        ''' <summary>
        ''' True after a close command and false after any transaction command or ping. It is read
        ''' only when a print result arrives.
        ''' </summary>
        Private _Cierre As Boolean = False
        ''' <summary>
        ''' Fixed at construction. When true, the confirmation and the close status each take an
        ''' extra round trip through a print request.
        ''' </summary>
        Private _ImprimirEnPDV As Boolean = False

        ''' <summary>
        ''' Example: ModoImpresion 1 with TipoImpresion 3 gives True. ModoImpresion 1 with
        ''' TipoImpresion 9 gives False, and so does ModoImpresion 2 with any type. Both operands
        ''' are Boolean, so And is their logical conjunction.
        ''' </summary>
        Public Sub New(ByVal TipoImpresion As Integer, ByVal ModoImpresion As Integer)
            _ImprimirEnPDV = (ModoImpresion = IMPRESIONMODO_PDV) And (TipoImpresion <> IMPRESIONTIPO_NOIMPRIMIR)
        End Sub

        ''' <summary>
        ''' The interface requires these write-only settings. Each setter only stores its value, and
        ''' none of the replies built in this class depend on them.
        ''' </summary>
        Public WriteOnly Property EmpCod() As String Implements WelmeVo.API.NET.IConexionPOS.IConexionPOS.EmpCod
            Set(ByVal value As String)
                _EmpCod = value
            End Set
        End Property

        Public WriteOnly Property IP() As String Implements WelmeVo.API.NET.IConexionPOS.IConexionPOS.IP
            Set(ByVal value As String)
                _IP = value
            End Set
        End Property

        Public WriteOnly Property Puerto() As Integer Implements WelmeVo.API.NET.IConexionPOS.IConexionPOS.Puerto
            Set(ByVal value As Integer)
                _Puerto = value
            End Set
        End Property


        Public WriteOnly Property TermCod() As String Implements WelmeVo.API.NET.IConexionPOS.IConexionPOS.TermCod
            Set(ByVal value As String)
                _TermCod = value
            End Set
        End Property

        Public WriteOnly Property SegundosTimeout() As Integer Implements WelmeVo.API.NET.IConexionPOS.IConexionPOS.SegundosTimeout
            Set(ByVal value As Integer)
                _SegundosTimeout = value
            End Set
        End Property

        Public WriteOnly Property PermiteCancelar() As Integer Implements WelmeVo.API.NET.IConexionPOS.IConexionPOS.PermiteCancelar
            Set(ByVal value As Integer)
                _PermiteCancelar = value
            End Set
        End Property

        ''' <summary>
        ''' Only the command name is examined. With the eight-character prefix, a request such as
        ''' "&lt;INICMD&gt;ATRRQC&lt;CAMPO&gt;..." gives Substring(8, 6) = "ATRRQC", and any fields
        ''' after it are ignored. A message shorter than fourteen characters makes Substring throw
        ''' ArgumentOutOfRangeException before any dispatch.
        ''' </summary>
        Function EnviarDatosAlPOS(ByVal strMensaje As String) As String Implements WelmeVo.API.NET.IConexionPOS.IConexionPOS.EnviarDatosAlPOS
            Dim nPosComando = Len("<INICMD>")
            Dim strComando = strMensaje.Substring(nPosComando, LARGO_NOMBRE_COMANDO)

            Select Case strComando
                ' The API's reply to each field request and each progress report feeds straight
                ' back into the purchase sequence. Every answer it sends therefore yields the
                ' emulator's next request, until the final ATRRSP.
                Case COMANDO_RESULTADO_PEDIR_CAMPO
                    Return ModoEmulacionTrnProcesarTransaccion()
                Case COMANDO_RESULTADO_REPORTARAVANCEENAPI
                    Return ModoEmulacionTrnProcesarTransaccion()
                Case COMANDO_RETORNARTARJTRN
                    ' Clearing _Cierre here and in the other transaction cases means a print
                    ' result after this command goes to the confirmation path, even if a close ran
                    ' earlier on this instance.
                    _Cierre = False
                    Return ModoEmulacionRetornarTarjeta()
                Case COMANDO_PROCESARTRN
                    _Cierre = False
                    ' A new purchase does not reset _UltimoPaso; it continues from the current
                    ' step. That step is 0 only when the previous flow ran to its final reply.
                    Return ModoEmulacionTrnProcesarTransaccion()
                Case COMANDO_CONFIRMARTRN
                    _Cierre = False
                    Return ModoEmulacionTrnConfirmarTransaccion()
                Case COMANDO_REVERSARTRN
                    _Cierre = False
                    Return ModoEmulacionTrnReversarTransaccion()
                Case COMANDO_PING
                    _Cierre = False
                    Return ModoEmulacionPing()
                Case COMANDO_CONSULTARCONFIRMACIONTRN
                    _Cierre = False
                    Return ModoEmulacionTrnConsultarConfirmacionTransaccion()
                Case COMANDO_PROCESARCIE
                    ' _Cierre must be set before the status query so that the PRNRSP following the
                    ' close print request is routed back to
                    ' ModoEmulacionCierreConsultarEstadoCierre.
                    _Cierre = True
                    Return ModoEmulacionCierreProcesarCierre()
                Case COMANDO_CONSULTARESTADOCIE
                    _Cierre = True
                    Return ModoEmulacionCierreConsultarEstadoCierre()
                Case COMANDO_RESULTADO_IMPRIMIR
                    ' Here _UltimoPaso is normally 1, set when the print request was issued. The
                    ' routed call therefore returns the final status or confirmation and resets
                    ' the counter to 0.
                    If (_Cierre) Then
                        Return ModoEmulacionCierreConsultarEstadoCierre()
                    Else
                        Return ModoEmulacionTrnConfirmarTransaccion()
                    End If
                ' Reprint and card reading neither change _Cierre nor consult the counter. They
                ' can be sent at any point without disturbing a pending flow.
                Case COMANDO_REIMPRIMIR
                    Return ModoEmulacionReimprimir()
                Case COMANDO_LECTURAMSR
                    Return ModoEmulacionLeerTarjeta()
                Case Else
                    ' An unknown name stops the exchange with a general Exception whose message
                    ' includes the six characters that were read.
                    Throw New Exception("Comando " & strComando & " no reconocido por el Emulador de POS!".ToUpper)
            End Select
        End Function

#Region "PROCESO EMULACION DE MSR + CHIP"
        ''' <summary>
        ''' Each call returns one message and advances the counter, so a purchase takes nine calls.
        ''' ATRRQC at step 0 returns the amount request; the API's ACARSP moves on to the CVC
        ''' report; its ARARSP leads to the consumer-final request; then come cuotas, titular,
        ''' expiry, mobile number and the PIN report. Step 8 returns ATRRSP and sets the counter
        ''' back to 0. Every value this class assigns to the counter lies between 0 and 8, so one
        ''' case always matches.
        ''' </summary>
        Private Function ModoEmulacionTrnProcesarTransaccion() As String
            Dim res = ""

            Select Case _UltimoPaso
                Case 0
                    res = MOCK_SimularPedirCampoMonto()
                    _UltimoPaso = 1
                Case 1
                    res = MOCK_SimularReporteAvanceCVC()
                    _UltimoPaso = 2
                Case 2
                    ' Blocks the calling thread for three seconds before returning, which delays
                    ' the reply that follows the CVC progress report. The same pause comes before
                    ' the final reply at step 8.
                    System.Threading.Thread.Sleep(3000)
                    res = MOCK_SimularPedirCampoConsumidorFinal()
                    _UltimoPaso = 3
                Case 3
                    res = MOCK_SimularPedirCampoCuotas()
                    _UltimoPaso = 4
                Case 4
                    res = MOCK_SimularPedirCampoTitular()
                    _UltimoPaso = 5
                Case 5
                    res = MOCK_SimularPedirCampoVencimiento()
                    _UltimoPaso = 6
                Case 6
                    res = MOCK_SimularPedirCampoNroCelular()
                    _UltimoPaso = 7
                Case 7
                    res = MOCK_SimularReporteAvancePIN()
                    _UltimoPaso = 8
                Case 8
                    System.Threading.Thread.Sleep(3000)
                    res = MOCK_SimularRespuestaProcesar()
                    ' Resetting to 0 here lets the next ATRRQC start a fresh purchase and lets the
                    ' confirmation begin at its own step 0.
                    _UltimoPaso = 0
            End Select

            Return res
        End Function

        ''' <summary>
        ''' Without point-of-sale printing, one call finishes the confirmation. With it, the first
        ''' call returns a PRNRQC request and sets the counter to 1; the API prints and answers
        ''' PRNRSP; the dispatcher, with _Cierre false, calls back here to return ATCRSP and reset
        ''' the counter. A counter value other than 0 or 1, such as 4 in the middle of a purchase,
        ''' matches no case: the empty string is returned and the counter is left unchanged.
        ''' </summary>
        Private Function ModoEmulacionTrnConfirmarTransaccion() As String
            Dim res = ""
            Select Case _UltimoPaso
                Case 0
                    ' Without point-of-sale printing the confirmation comes back at once and the
                    ' counter stays at 0.
                    If _ImprimirEnPDV Then
                        _UltimoPaso = 1
                        res = MOCK_SimularRespuestaImprimirTransaccion()
                    Else
                        res = MOCK_SimularRespuestaConfirmarTransaccion()
                    End If
                Case 1
                    res = MOCK_SimularRespuestaConfirmarTransaccion()
                    _UltimoPaso = 0
            End Select

            Return res
        End Function

        ''' <summary>
        ''' Ping neither reads nor changes the counter, so its reply is the same at any point of a
        ''' flow.
        ''' </summary>
        Private Function ModoEmulacionPing() As String
            Dim res = ""
            res = MOCK_SimularRespuestaPing()
            Return res
        End Function

        ''' <summary>
        ''' Reversal, like the confirmation consultation below, returns its fixed reply without
        ''' reading or changing the counter.
        ''' </summary>
        Private Function ModoEmulacionTrnReversarTransaccion() As String
            Dim res = ""
            res = MOCK_SimularRespuestaReversarTransaccion()
            Return res
        End Function

        Private Function ModoEmulacionTrnConsultarConfirmacionTransaccion() As String
            Dim res = ""
            res = MOCK_SimularRespuestaConsultarConfirmacionTransaccion()
            Return res
        End Function

        ''' <summary>
        ''' The close request returns its token at once and leaves the counter alone. Printing, when
        ''' enabled, is deferred to the status query that follows.
        ''' </summary>
        Private Function ModoEmulacionCierreProcesarCierre() As String
            Dim res = ""
            res = MOCK_SimularRespuestaProcesarCierre()
            Return res
        End Function
        ''' <summary>
        ''' Same two-step pattern as the confirmation. With printing, ACORQC first yields a close
        ''' print request and sets the counter to 1. The PRNRSP that comes back is routed here
        ''' because _Cierre is true, and this call returns the final status and resets the counter
        ''' to 0. A counter outside 0 and 1 yields the empty string.
        ''' </summary>
        Private Function ModoEmulacionCierreConsultarEstadoCierre() As String
            Dim res = ""
            Select Case _UltimoPaso
                Case 0
                    ' Also left at 0 when there is no point-of-sale printing, as in the
                    ' confirmation.
                    If _ImprimirEnPDV Then
                        _UltimoPaso = 1
                        res = MOCK_SimularRespuestaImprimirCierre()
                    Else
                        res = MOCK_SimularRespuestaConsultarEstadoCierre()
                    End If
                Case 1
                    res = MOCK_SimularRespuestaConsultarEstadoCierre()
                    _UltimoPaso = 0
            End Select
            Return res
        End Function
        ''' <summary>
        ''' Returns card data without reading or changing the counter, so it can come before a
        ''' purchase.
        ''' </summary>
        Private Function ModoEmulacionRetornarTarjeta() As String
            Dim res = ""
            res = MOCK_SimularRespuestaRetornarTarjeta()
            Return res
        End Function

        Private Function ModoEmulacionReimprimir() As String
            Dim res = ""
            res = MOCK_SimularRespuestaReimprimir()
            Return res
        End Function

        Private Function ModoEmulacionLeerTarjeta() As String
            Dim res = ""
            res = MOCK_SimularRespuestaLeerTarjeta()
            Return res
        End Function


#End Region


#Region "MOCK ENVIO DE MENSAJES AL POS"

        ''' <summary>
        ''' Built as one literal. The card block is an XML fragment nested inside the TRJRSPXML
        ''' field value, and it gives the card number only in masked form, alongside its separate
        ''' PANIIN and PAN4 parts. The LRC trailer is part of the literal rather than computed, so
        ''' editing the text does not update it.
        ''' </summary>
        Private Function MOCK_SimularRespuestaRetornarTarjeta() As String
            Return "<INICMD>ATJRSP<CAMPO>CODRESP<VALOR>0<FS><CAMPO>MSGRESP<VALOR><FS><CAMPO>TRJRSPXML<VALOR><TRJRSPXML><EMISORID><VALOR>1</VALOR></EMISORID><ADQID><VALOR>2</VALOR></ADQID><TARJETATIPO><VALOR>DEB</VALOR></TARJETATIPO><TARJETAALIMENTACION><VALOR>FALSE</VALOR></TARJETAALIMENTACION><TARJETAPRESTACIONES><VALOR>FALSE</VALOR></TARJETAPRESTACIONES><TARJETAPREPAGA><VALOR>FALSE</VALOR></TARJETAPREPAGA><PANIIN><VALOR>421300</VALOR></PANIIN><PAN4><VALOR>6413</VALOR></PAN4><PANLARGO><VALOR>16</VALOR></PANLARGO><PANENMASCARADO><VALOR>421300******6413</VALOR></PANENMASCARADO></TRJRSPXML><FS><FINCMD><LRC>00571"
        End Function


        'SOLICITUD DE CAMPO AL POS
        Private Function MOCK_SimularPedirCampoMonto() As String
            ' Each field is written as <CAMPO>name<VALOR>value<FS>, with the same field order in
            ' every field request. The message ends with <FINCMD> and a fixed <LRC> value. The API
            ' answers with ACARSP, which advances the purchase to the CVC report.
            Dim strMensaje = ""

            strMensaje = "<INICMD>ACARQC"
            strMensaje += "<CAMPO>KEY<VALOR>MONTO<FS>"
            strMensaje += "<CAMPO>TIPODATOS<VALOR>MNT<FS>"
            strMensaje += "<CAMPO>DESCRIPCION<VALOR>MONTO<FS>"
            strMensaje += "<CAMPO>MENSAJE<VALOR>Ingrese el monto de la transacción<FS>"
            strMensaje += "<CAMPO>VALORPORDEFECTO<VALOR>89050<FS>"
            strMensaje += "<CAMPO>LARGOMIN<VALOR>0<FS>"
            strMensaje += "<CAMPO>LARGOMAX<VALOR>0<FS>"
            strMensaje += "<CAMPO>VALORDESDE<VALOR>0<FS>"
            strMensaje += "<CAMPO>VALORHASTA<VALOR>1000<FS>"
            strMensaje += "<CAMPO>NOLEGIBLE<VALOR>FALSE<FS>"
            strMensaje += "<CAMPO>MASCARA<VALOR>999999.99<FS>"
            strMensaje += "<CAMPO>REQUERIDO<VALOR>TRUE<FS>"
            strMensaje += "<CAMPO>SOLOLECTURA<VALOR>FALSE<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00439"
            Return strMensaje
        End Function

        'SOLICITUD DE CAMPO AL POS
        Private Function MOCK_SimularPedirCampoCuotas() As String
            ' The MULTISELECTOPCION entries are separated by "|" and each is two parts joined by
            ' "@". That gives seven choices, 1 to 6 and 12, against a length limit of 1 to 2.
            Dim strMensaje = ""

            strMensaje = "<INICMD>ACARQC"
            strMensaje += "<CAMPO>KEY<VALOR>CUOTAS<FS>"
            strMensaje += "<CAMPO>TIPODATOS<VALOR>MUL<FS>"
            strMensaje += "<CAMPO>DESCRIPCION<VALOR>CANT. CUOTAS<FS>"
            strMensaje += "<CAMPO>MENSAJE<VALOR>Ingrese la cantidad de cuotas<FS>"
            strMensaje += "<CAMPO>VALORPORDEFECTO<VALOR>1<FS>"
            strMensaje += "<CAMPO>LARGOMIN<VALOR>1<FS>"
            strMensaje += "<CAMPO>LARGOMAX<VALOR>2<FS>"
            strMensaje += "<CAMPO>VALORDESDE<VALOR><FS>"
            strMensaje += "<CAMPO>VALORHASTA<VALOR><FS>"
            strMensaje += "<CAMPO>NOLEGIBLE<VALOR>FALSE<FS>"
            strMensaje += "<CAMPO>MASCARA<VALOR>99<FS>"
            strMensaje += "<CAMPO>REQUERIDO<VALOR>TRUE<FS>"
            strMensaje += "<CAMPO>SOLOLECTURA<VALOR>FALSE<FS>"
            strMensaje += "<CAMPO>MULTISELECTOPCION<VALOR>1@1|2@2|3@3|4@4|5@5|6@6|12@12<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00490"
            Return strMensaje
        End Function

        'SOLICITUD DE CAMPO AL POS
        Private Function MOCK_SimularPedirCampoVencimiento() As String
            ' Minimum and maximum length are both 4, while the mask adds a separator between the
            ' two-character month and year parts.
            Dim strMensaje = ""

            strMensaje = "<INICMD>ACARQC"
            strMensaje += "<CAMPO>KEY<VALOR>VENCIMIENTO<FS>"
            strMensaje += "<CAMPO>TIPODATOS<VALOR>FCH<FS>"
            strMensaje += "<CAMPO>DESCRIPCION<VALOR>VENCIMIENTO<FS>"
            strMensaje += "<CAMPO>MENSAJE<VALOR>Ingrese el Vencimiento (mm/yy)<FS>"
            strMensaje += "<CAMPO>VALORPORDEFECTO<VALOR>01/16<FS>"
            strMensaje += "<CAMPO>LARGOMIN<VALOR>4<FS>"
            strMensaje += "<CAMPO>LARGOMAX<VALOR>4<FS>"
            strMensaje += "<CAMPO>VALORDESDE<VALOR>01/16<FS>"
            strMensaje += "<CAMPO>VALORHASTA<VALOR>12/30<FS>"
            strMensaje += "<CAMPO>NOLEGIBLE<VALOR>FALSE<FS>"
            strMensaje += "<CAMPO>MASCARA<VALOR>mm/yy<FS>"
            strMensaje += "<CAMPO>REQUERIDO<VALOR>TRUE<FS>"
            strMensaje += "<CAMPO>SOLOLECTURA<VALOR>FALSE<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00448"
            Return strMensaje
        End Function

        'SOLICITUD DE CAMPO AL POS
        Private Function MOCK_SimularPedirCampoConsumidorFinal() As String
            ' The field is sent under the key NROCONTROL, so the API's answer comes back under
            ' that key, whatever the description and message say.
            Dim strMensaje = ""

            strMensaje = "<INICMD>ACARQC"
            strMensaje += "<CAMPO>KEY<VALOR>NROCONTROL<FS>"
            strMensaje += "<CAMPO>TIPODATOS<VALOR>BLN<FS>"
            strMensaje += "<CAMPO>DESCRIPCION<VALOR>CONS. FINAL<FS>"
            strMensaje += "<CAMPO>MENSAJE<VALOR>Especifique si es consumidor final<FS>"
            strMensaje += "<CAMPO>VALORPORDEFECTO<VALOR>0<FS>"
            strMensaje += "<CAMPO>LARGOMIN<VALOR>4<FS>"
            strMensaje += "<CAMPO>LARGOMAX<VALOR>4<FS>"
            strMensaje += "<CAMPO>VALORDESDE<VALOR>0<FS>"
            strMensaje += "<CAMPO>VALORHASTA<VALOR>9999<FS>"
            strMensaje += "<CAMPO>NOLEGIBLE<VALOR>FALSE<FS>"
            strMensaje += "<CAMPO>MASCARA<VALOR>9999<FS>" 'debe tener la misma longitud del VALORDESDE VALORHASTA
            strMensaje += "<CAMPO>REQUERIDO<VALOR>TRUE<FS>"
            strMensaje += "<CAMPO>SOLOLECTURA<VALOR>FALSE<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00441"
            Return strMensaje
        End Function

        'SOLICITUD DE CAMPO AL POS
        Private Function MOCK_SimularPedirCampoTitular() As String
            ' Free-text field. VALORDESDE and VALORHASTA are sent empty, as in the cuotas request,
            ' leaving only the length limits of 1 and 40.
            Dim strMensaje = ""

            strMensaje = "<INICMD>ACARQC"
            strMensaje += "<CAMPO>KEY<VALOR>TITULAR<FS>"
            strMensaje += "<CAMPO>TIPODATOS<VALOR>ALN<FS>"
            strMensaje += "<CAMPO>DESCRIPCION<VALOR>TITULAR<FS>"
            strMensaje += "<CAMPO>MENSAJE<VALOR>Ingrese el nombre del titular<FS>"
            strMensaje += "<CAMPO>VALORPORDEFECTO<VALOR>Juan Perez<FS>"
            strMensaje += "<CAMPO>LARGOMIN<VALOR>1<FS>"
            strMensaje += "<CAMPO>LARGOMAX<VALOR>40<FS>"
            strMensaje += "<CAMPO>VALORDESDE<VALOR><FS>"
            strMensaje += "<CAMPO>VALORHASTA<VALOR><FS>"
            strMensaje += "<CAMPO>NOLEGIBLE<VALOR>FALSE<FS>"
            strMensaje += "<CAMPO>MASCARA<VALOR>XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX<FS>"
            strMensaje += "<CAMPO>REQUERIDO<VALOR>TRUE<FS>"
            strMensaje += "<CAMPO>SOLOLECTURA<VALOR>FALSE<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00466"
            Return strMensaje
        End Function

        'SOLICITUD DE CAMPO AL POS
        Private Function MOCK_SimularPedirCampoNroCelular() As String
            ' Minimum and maximum length are both 8, and the value range runs from 1 to 99999999.
            Dim strMensaje = ""

            strMensaje = "<INICMD>ACARQC"
            strMensaje += "<CAMPO>KEY<VALOR>NROCELULAR<FS>"
            strMensaje += "<CAMPO>TIPODATOS<VALOR>NUM<FS>"
            strMensaje += "<CAMPO>DESCRIPCION<VALOR>N° CELULAR<FS>"
            strMensaje += "<CAMPO>MENSAJE<VALOR>Ingrese el N° de Celular<FS>"
            strMensaje += "<CAMPO>VALORPORDEFECTO<VALOR>099123456<FS>"
            strMensaje += "<CAMPO>LARGOMIN<VALOR>8<FS>"
            strMensaje += "<CAMPO>LARGOMAX<VALOR>8<FS>"
            strMensaje += "<CAMPO>VALORDESDE<VALOR>1<FS>"
            strMensaje += "<CAMPO>VALORHASTA<VALOR>99999999<FS>"
            strMensaje += "<CAMPO>NOLEGIBLE<VALOR>FALSE<FS>"
            strMensaje += "<CAMPO>MASCARA<VALOR>999999999<FS>"
            strMensaje += "<CAMPO>REQUERIDO<VALOR>TRUE<FS>"
            strMensaje += "<CAMPO>SOLOLECTURA<VALOR>FALSE<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00447"
            Return strMensaje
        End Function


        'REPORTE SIN OPCIONES AL POS
        Private Function MOCK_SimularReporteAvanceCVC() As String
            ' A progress report carries a single DESCRIPCION field. The API's ARARSP
            ' acknowledgement advances the sequence, and the consumer-final request follows after
            ' the three-second pause.
            Dim strMensaje = ""

            strMensaje = "<INICMD>ARARQC"
            strMensaje += "<CAMPO>DESCRIPCION<VALOR>SOLICITANDO CVC EN EL POS<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00060"
            Return strMensaje
        End Function

        'REPORTE SIN OPCIONES AL POS
        Private Function MOCK_SimularReporteAvancePIN() As String
            ' Same shape and LRC literal as the CVC report. Its acknowledgement leads to the final
            ' pause and the ATRRSP reply.
            Dim strMensaje = ""

            strMensaje = "<INICMD>ARARQC"
            strMensaje += "<CAMPO>DESCRIPCION<VALOR>SOLICITANDO PIN EN EL POS<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00060"
            Return strMensaje
        End Function
        ''' <summary>
        ''' Final purchase reply: CODRESP 0 and APROBADA TRUE, followed by a TRNRSPXML block whose
        ''' lines are joined with vbCrLf. Every purchase gets the same approved data, whatever was
        ''' answered to the field requests.
        ''' </summary>
        Private Function MOCK_SimularRespuestaProcesar() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>ATRRSP"

            strMensaje += "<CAMPO>CODRESP<VALOR>0<FS>"
            strMensaje += "<CAMPO>MSGRESP<VALOR>TRN OK!<FS>"
            strMensaje += "<CAMPO>CODRESPADQ<VALOR>00<FS>"
            strMensaje += "<CAMPO>APROBADA<VALOR>TRUE<FS>"
            strMensaje += "<CAMPO>TRNRSPXML<VALOR>" + vbCrLf + "<TRNRSPXML>" + vbCrLf + "<TRNID><VALOR>995505647</VALOR></TRNID>" + vbCrLf + "<NROAUTORIZACION><VALOR>40150</VALOR></NROAUTORIZACION>" + vbCrLf + "<LOTE><VALOR>401</VALOR></LOTE>" + vbCrLf + "<ESOFFLINE><VALOR>FALSE</VALOR></ESOFFLINE>" + vbCrLf + "<TICKET><VALOR>9641</VALOR></TICKET>" + vbCrLf + "<DISVOUCHER><VALOR>DISEÑO DEL VOUCHER PRONTO PARA IMPRIMIR(RENDEREADO)</VALOR></DISVOUCHER>" + vbCrLf + "<MONEDA><VALOR>0858</VALOR></MONEDA>" + vbCrLf + "<MONTO><VALOR>80050</VALOR></MONTO>" + vbCrLf + "<PROPINA><VALOR>8050</VALOR></PROPINA>" + vbCrLf + "<CASHBACK><VALOR>7050</VALOR></CASHBACK>" + vbCrLf + "<CUOTAS><VALOR>6</VALOR></CUOTAS>" + vbCrLf + "<ADQID><VALOR>2</VALOR></ADQID>" + vbCrLf + "<PAN><VALOR>************2368</VALOR></PAN>" + vbCrLf + "<PANIIN><VALOR>300215</VALOR></PANIIN>" + vbCrLf + "<TARJETATIPO><VALOR>CRE</VALOR></TARJETATIPO>" + vbCrLf + "<TARJETAEXTRANJERA><VALOR>TRUE</VALOR></TARJETAEXTRANJERA>" + vbCrLf + "<TARJETAPRESTACIONES><VALOR>TRUE</VALOR></TARJETAPRESTACIONES>" + vbCrLf + "<TARJETAALIMENTACION><VALOR>TRUE</VALOR></TARJETAALIMENTACION>" + vbCrLf + "<DECRETOLEYAPLICADO><VALOR>TRUE</VALOR></DECRETOLEYAPLICADO>" + vbCrLf + "<DECRETOLEYNRO><VALOR>19210</VALOR></DECRETOLEYNRO>" + vbCrLf + "<DECRETOLEYMONTO><VALOR>210</VALOR></DECRETOLEYMONTO>" + vbCrLf + "<FCHHORA><VALOR>2016-02-22T09:30:30Z</VALOR></FCHHORA>" + vbCrLf + "<EMPRUT><VALOR>219999990010</VALOR></EMPRUT>" + vbCrLf + "<EMPNOM><VALOR>EMPRESA DEMO</VALOR></EMPNOM>" + vbCrLf + "<SUCNOM><VALOR>CASA PRINCIPAL</VALOR></SUCNOM>" + vbCrLf + "<SUCDIR><VALOR>CALLE FALSA 1234</VALOR></SUCDIR>" + vbCrLf + "<MID><VALOR>M02654678</VALOR></MID>" + vbCrLf + "<TID><VALOR>T0254887</VALOR></TID>" + vbCrLf + "<OPERACION><VALOR>VTA</VALOR></OPERACION>" + vbCrLf + "<MEDIO><VALOR>BAN</VALOR></MEDIO>" + vbCrLf + "<ADQNOM><VALOR>VISA</VALOR></ADQNOM>" + vbCrLf + "<TITULAR><VALOR>MARIA RODRIGUEZ</VALOR></TITULAR>" + vbCrLf + "<VENCIMIENTO><VALOR>1120</VALOR></VENCIMIENTO>" + vbCrLf + "<DOCIDENTIDAD><VALOR>42565206</VALOR></DOCIDENTIDAD>" + vbCrLf + "<FACTURA><VALOR>9845206</VALOR></FACTURA>" + vbCrLf + "<MONTOFACTURA><VALOR>9846</VALOR></MONTOFACTURA>" + vbCrLf + "<MONTOGRAVADO><VALOR>6846</VALOR></MONTOGRAVADO>" + vbCrLf + "<MONTOGRAVADOTRN><VALOR>846</VALOR></MONTOGRAVADOTRN>" + vbCrLf + "<MONTOIVA><VALOR>6846</VALOR></MONTOIVA>" + vbCrLf + "<MONTOIVATRN><VALOR>846</VALOR></MONTOIVATRN>" + vbCrLf + "<DECRETOLEY><VALOR>6</VALOR></DECRETOLEY>" + vbCrLf + "<DECRETOLEYNOM><VALOR>LEY. 19210</VALOR></DECRETOLEYNOM>" + vbCrLf + "<DECRETOLEYADQID><VALOR>6</VALOR></DECRETOLEYADQID>" + vbCrLf + "<DECRETOLEYVOUCHER><VALOR>APLICA DEVOLUCIÓN POR LEY. 19210</VALOR></DECRETOLEYVOUCHER>" + vbCrLf + "<PLAN><VALOR>1</VALOR></PLAN>" + vbCrLf + "<PLANNOM><VALOR>COMBUSTIBLE</VALOR></PLANNOM>" + vbCrLf + "<PLANADQPLAN><VALOR>3</VALOR></PLANADQPLAN>" + vbCrLf + "<PLANADQTIPOPLAN><VALOR>1</VALOR></PLANADQTIPOPLAN>" + vbCrLf + "<TIPOCUENTA><VALOR>1</VALOR></TIPOCUENTA>" + vbCrLf + "<TIPOCUENTANOM><VALOR>CAJA AHORRO $</VALOR></TIPOCUENTANOM>" + vbCrLf + "<CUENTA><VALOR>1502655789534</VALOR></CUENTA>" + vbCrLf + "<EMVAPPID><VALOR>A00000300010</VALOR></EMVAPPID>" + vbCrLf + "<EMVAPPNAME><VALOR>VISA CREDIT</VALOR></EMVAPPNAME>" + vbCrLf + "<FIRMARVOUCHER><VALOR>TRUE</VALOR></FIRMARVOUCHER>" + vbCrLf + "<TEXTOADICIONAL><VALOR>SALDO $6243.50</VALOR></TEXTOADICIONAL>" + vbCrLf + "</TRNRSPXML><FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>02862"
            Return strMensaje
        End Function

        ''' <summary>
        ''' Returned instead of the confirmation when printing happens at the point of sale. The
        ''' DISVOUCHER value spans many lines joined with vbCrLf and keeps its own layout markers.
        ''' The dispatcher expects PRNRSP back once it has been printed.
        ''' </summary>
        Private Function MOCK_SimularRespuestaImprimirTransaccion() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>PRNRQC"
            strMensaje += "<CAMPO>NROSERIE<VALOR>325-423-359<FS>"
            strMensaje += "<CAMPO>APPVER<VALOR>100<FS>"
            strMensaje += "<CAMPO>TIPOIMPRESORA<VALOR>0<FS>"
            strMensaje += "<CAMPO>NOMIMPRESORA<VALOR>TICKETS<FS>"
            strMensaje += "<CAMPO>COPIAS<VALOR>1<FS>"
            strMensaje += "<CAMPO>DISVOUCHER<VALOR>--" + vbCrLf + "#LOGO#" + vbCrLf + "/H           VENTA VISA           " + vbCrLf + "/N" + vbCrLf + "          EMPRESA DEMO          " + vbCrLf + "        CALLE FALSA 1234        " + vbCrLf + "        RUT 219999990010        " + vbCrLf + "   15//03//2016 03:18:40 p.m.   " + vbCrLf + vbCrLf + "    DEBITO - ON LINE - BANDA    " + vbCrLf + "Com.:VI000001 Term.:90000002" + vbCrLf + "Ticket: 10     Lote: 8     " + vbCrLf + "Tarjeta: ************6413" + vbCrLf + "Plan//Cuotas: 0//1   Vto.: 07//19" + vbCrLf + "Autorización: 000010" + vbCrLf + "Factura: " + vbCrLf + vbCrLf + "/HTotal: $ 50.00/N" + vbCrLf + vbCrLf + vbCrLf + "Imp. Factura: $ 0.00" + vbCrLf + "Imp. Gravado TRX: $ 0.00" + vbCrLf + vbCrLf + "      NO SE REQUIERE FIRMA      " + vbCrLf + vbCrLf + " /I   ***ORIGINAL COMERCIO***   /N" + vbCrLf + "#BR#" + vbCrLf + "#LOGO#" + vbCrLf + "/H           VENTA VISA           " + vbCrLf + "/N" + vbCrLf + "          EMPRESA DEMO          " + vbCrLf + "        CALLE FALSA 1234        " + vbCrLf + "        RUT 219999990010        " + vbCrLf + "   15//03//2016 03:18:40 p.m.   " + vbCrLf + vbCrLf + "    DEBITO - ON LINE - BANDA    " + vbCrLf + "Com.:VI000001 Term.:90000002" + vbCrLf + "Ticket: 10     Lote: 8     " + vbCrLf + "Tarjeta: ************6413" + vbCrLf + "Plan//Cuotas: 0//1   Vto.: 07//19" + vbCrLf + "Autorización: 000010" + vbCrLf + "Factura: " + vbCrLf + vbCrLf + "/HTotal: $ 50.00/N" + vbCrLf + vbCrLf + vbCrLf + "Imp. Factura: $ 0.00" + vbCrLf + "Imp. Gravado TRX: $ 0.00" + vbCrLf + vbCrLf + vbCrLf + " /I    ***ORIGINAL CLIENTE***    /N" + vbCrLf + "--" + vbCrLf + "<FS>"
            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>01217"

            Return strMensaje
        End Function

        ''' <summary>
        ''' Same header fields as the transaction print request, but with close report text. It is
        ''' returned only from the close status path.
        ''' </summary>
        Private Function MOCK_SimularRespuestaImprimirCierre() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>PRNRQC"
            strMensaje += "<CAMPO>NROSERIE<VALOR>325-423-359<FS>"
            strMensaje += "<CAMPO>APPVER<VALOR>100<FS>"
            strMensaje += "<CAMPO>TIPOIMPRESORA<VALOR>0<FS>"
            strMensaje += "<CAMPO>NOMIMPRESORA<VALOR>TICKETS<FS>"
            strMensaje += "<CAMPO>COPIAS<VALOR>1<FS>"
            strMensaje += "<CAMPO>DISVOUCHER<VALOR>--" + vbCrLf + "#LOGO#" + vbCrLf + "/H       CIERRE FIRST DATA        " + vbCrLf + "/N" + vbCrLf + "          EMPRESA DEMO          " + vbCrLf + "        RUT 219999990010        " + vbCrLf + "        CALLE FALSA 1234        " + vbCrLf + "   16//03//2016 04:29:14 p.m.   " + vbCrLf + "  Lote: 3      Term.: 05002011  " + vbCrLf + "/I     ***CIERRE DENEGADO***      /N" + vbCrLf + vbCrLf + "/HMotivo: /N" + vbCrLf + vbCrLf + "FIRST DATA NO CONTESTA, " + vbCrLf + "REINTENTE O COMUNIQUESE CON " + vbCrLf + "FIRST DATA" + vbCrLf + "#BR#" + vbCrLf + "#LOGO#" + vbCrLf + "/H         CIERRE VISANET         " + vbCrLf + "/N" + vbCrLf + "          EMPRESA DEMO          " + vbCrLf + "        RUT 219999990010        " + vbCrLf + "        CALLE FALSA 1234        " + vbCrLf + "   16//03//2016 04:29:39 p.m.   " + vbCrLf + "  Lote: 9      Term.: 90000002  " + vbCrLf + vbCrLf + "#CF#" + vbCrLf + "/H            VISA ELECTRON - $             /N" + vbCrLf + "/I     VISA ELECTRON  -  Com.: VI000001     /N" + vbCrLf + vbCrLf + "               Sin Dev. IVA               " + vbCrLf + "Ventas:  1                        $ 890.00" + vbCrLf + "Anul: 0                             $ 0.00" + vbCrLf + "Devol: 0                            $ 0.00" + vbCrLf + "Subtotal: 1                       $ 890.00" + vbCrLf + vbCrLf + "__________________________________________" + vbCrLf + "TOTAL: 1                          $ 890.00" + vbCrLf + vbCrLf + "#CF#" + vbCrLf + "/I      ***LOTE 9 CERRADO***      /N" + vbCrLf + "--" + vbCrLf + "<FS>"
            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>01228"

            Return strMensaje
        End Function

        ''' <summary>
        ''' Ends a confirmation, either directly or after the print round trip. It carries only
        ''' CODRESP and MSGRESP.
        ''' </summary>
        Private Function MOCK_SimularRespuestaConfirmarTransaccion() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>ATCRSP"
            strMensaje += "<CAMPO>CODRESP<VALOR>0<FS>"
            strMensaje += "<CAMPO>MSGRESP<VALOR>TRN OK!<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00064"
            Return strMensaje
        End Function

        ''' <summary>
        ''' The ping, reversal and confirmation replies share the same two fields and the same LRC
        ''' literal, and differ only in the command name.
        ''' </summary>
        Private Function MOCK_SimularRespuestaPing() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>APIRSP"
            strMensaje += "<CAMPO>CODRESP<VALOR>0<FS>"
            strMensaje += "<CAMPO>MSGRESP<VALOR>TRN OK!<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00064"
            Return strMensaje
        End Function

        Private Function MOCK_SimularRespuestaReversarTransaccion() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>ARVRSP"
            strMensaje += "<CAMPO>CODRESP<VALOR>0<FS>"
            strMensaje += "<CAMPO>MSGRESP<VALOR>TRN OK!<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00064"
            Return strMensaje
        End Function

        ''' <summary>
        ''' Always reports the transaction as confirmed, with CONFIRMADA TRUE.
        ''' </summary>
        Private Function MOCK_SimularRespuestaConsultarConfirmacionTransaccion() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>ATORSP"
            strMensaje += "<CAMPO>CODRESP<VALOR>0<FS>"
            strMensaje += "<CAMPO>MSGRESP<VALOR>TRN OK!<FS>"
            strMensaje += "<CAMPO>CONFIRMADA<VALOR>TRUE<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00096"
            Return strMensaje
        End Function
        ''' <summary>
        ''' The TOKEN is a fixed literal, so every close returns the same one.
        ''' </summary>
        Private Function MOCK_SimularRespuestaProcesarCierre() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>ACRRSP"
            strMensaje += "<CAMPO>CODRESP<VALOR>0<FS>"
            strMensaje += "<CAMPO>MSGRESP<VALOR>TRN OK!<FS>"
            strMensaje += "<CAMPO>TOKEN<VALOR>419ef6ea-ee75-4b65-a77c-2d23910e2200<FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00123"
            Return strMensaje
        End Function
        ''' <summary>
        ''' Reports the close as finished. The CCORSPXML block carries an empty voucher and a
        ''' DATOSCIERRE payload kept as an opaque literal, with its lines joined by vbCrLf.
        ''' </summary>
        Private Function MOCK_SimularRespuestaConsultarEstadoCierre() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>ACORSP"
            strMensaje += "<CAMPO>CODRESP<VALOR>0<FS>"
            strMensaje += "<CAMPO>MSGRESP<VALOR>TRN OK!<FS>"
            strMensaje += "<CAMPO>FINALIZADO<VALOR>TRUE<FS>"
            strMensaje += "<CAMPO>CCORSPXML<VALOR>" + vbCrLf + "<CCORSPXML>" + vbCrLf + "<DISVOUCHER><VALOR></VALOR></DISVOUCHER>" + vbCrLf + "<DATOSCIERRE>ICYAAB+LCAAAAAAABAC1WgtyozAM9VFygZ18mqa00+kMgbRNt6FsINnP/Q+ysoACtiwL40wm1B/p6VmWZcf0WWXqS32qA/zN1BHKhXpRz1g+qDN8DlgvofQFrQdVqVTlUD6DRI59V2j5xJYXtYX6ctSi65y2lqtbK0O9e7UhsYbyaYu8b1FNjBqeF5ClcCjdAltS0Klbjv+gNvSLiWLW/Qja3zn6tQIGJuaKRLV1TlB6c6KMx5aSmDbC2IrW/EXwkzDsdV+h5x0+WjK10DaAtlY79QOeG3iuoFxD+V49qTtoeYKWBDxIWbSRDzCmEme8JixpCzv4rPG7QsuPJLKJ09QLkDhZuAX0/lYLaHmD0gK9XTs8buJUYCFz4JYYOwV8deyU2ENhmhhNPQeds4W5x7WgZStkfGznawH+fnD4wsQ7kav+ET479OkO5msLNXrt9tq1I3vcways4bnCvxRGr5lBTwH1K46qJuJr7YxWSvOEa1SvWzdiAmNbtR96hDRGZ1F7/IqZtWLtaB9wzDmcnoPc2hpjQDIuDrNjp58X0HfnTn5eaP2eQyi+D4H27tzRSNBc/p0/UglexzRHWX0euASO1YXQ8wm34cegPT5/VDI8l89jjFiG2Oz6ObbWmOfNcxx92jP1mrOV3sPlZ7yxfFOj97YU2g7qD4PS6zX1jh/Fht4laL1xayg7W19nrLP6AL0a93+9Y9un0Qxngd7TXPrjnrLdsevB+tV109IrliuRNQ5zLKlRjuidYiQ9xzqHeWq56DOVNJKHOlR9vOYS2PUSZuX1evoctMe1UaNklxk4fNfpQ4plyvXZgLO6a08oCXOik6GWuE800SDNI43GsCxfs6ZGV2/W2f7b9lCvwlPy4luWwzVxuvZuVffc/ZnZrTvu6dbyHHQKI9Y53BWLLr5TY3qI4448l7XwWObs5hi3Z8xATRT/dTLQvxsf0I/0eXwqdjHIcSn222uLwnC1p4h+RH9PvQGR4lFyzT2HHR0JzhbtKx7HFUFjrbnxaKO5Y4i3/IgjXeG9wrTYtHG7CAn/RcsjdL0xfuH6sOz+5rxUYqZO2bFx/pyGa0tneIp4xzuxTP1keEjHzSPa8lT8u1n4Mk8Ivhklc28jpuDZfOPdTkzD9kWSlNcWWMkZyW34I03KMDSSp7Gj4k7KcAPzmsB3J+Y61ZoZo6E3KjIcm+9cez4kX6TFsy/B9cdWPD4yZFkExWMlR+ezZ6w4laD68mc874Sx4XLnreI7jCmfSW8X+2Fs/bn0tutiCuv5d9RSJJr7PJt+LF88xuQgQ/ZHXUxOUmxZZMWeMSk+n33jxa70fQCff2N6KZQRl3VvF/OhbPm8e8v1EMrYn3dvvVZk1uj7oaZHcmum39nodaH5fGAP9dZgKZYb3totHffdvRTFyH6L4Mbh33V0/0E1fkPHsfK9B1ySLTbaf2t2+BcgJgAA</DATOSCIERRE>" + vbCrLf + "</CCORSPXML><FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>01673"
            Return strMensaje
        End Function

        ''' <summary>
        ''' Reprint reply with no state change. Its MSGRESP is "OK!" rather than "TRN OK!".
        ''' </summary>
        Private Function MOCK_SimularRespuestaReimprimir() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>PRRRSP"
            strMensaje += "<CAMPO>CODRESP<VALOR>0<FS>"
            strMensaje += "<CAMPO>MSGRESP<VALOR>OK!<FS>"
            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00060"

            Return strMensaje
        End Function

        ''' <summary>
        ''' Card-read reply in which only TRACK1 is filled; TRACK2 and TRACK3 are sent empty.
        ''' </summary>
        Private Function MOCK_SimularRespuestaLeerTarjeta() As String
            Dim strMensaje = ""

            strMensaje = "<INICMD>AMSRSP"
            strMensaje += "<CAMPO>CODRESP<VALOR>0<FS>"
            strMensaje += "<CAMPO>MSGRESP<VALOR>OK!<FS>"
            strMensaje += "<CAMPO>MSRRSPXML<VALOR><MSRRSPXML><TRACK2><VALOR></VALOR></TRACK2><TRACK1><VALOR>544E4D31323030303031393734</VALOR></TRACK1><TRACK3><VALOR></VALOR></TRACK3></MSRRSPXML><FS>"

            strMensaje += "<FINCMD>"
            strMensaje += "<LRC>00232"
            Return strMensaje
        End Function

#End Region

        ''' <summary>
        ''' Returns the emulation value of TipoCnxPOS, which marks this connection as emulated
        ''' rather than a device connection.
        ''' </summary>
        Public Function TipoConexion() As IConexionPOS.IConexionPOS.TipoCnxPOS Implements IConexionPOS.IConexionPOS.TipoConexion
            Return WelmeVo.API.NET.IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_EMULACION
        End Function

    End Class

End Namespace
