Imports System.Threading

Namespace Core

    Friend Class TransAct

#Region "Constantes"
        Private Const VARIABLE_ENTORNO_PUERTODINAMICO_BRIDGE As String = "T4_PUERTO_BRIDGE"
        Private Const VARIABLE_ENTORNO_PUERTODINAMICO_IMPRESION As String = "T4_PUERTO_IMPRESION"
#End Region

#Region "Controles"
        Private Shared _instance As TransAct

        Private WithEvents _objConc As CnxConcentrador.Concentrador
        Private WithEvents _objPOS As IPOS.IPOS

        Private _objGUI As IGUIController.IGUIController
        Private _objImpresion As IImpresion.IImpresion
#End Region

#Region "Variables Internas"
        Private _GUIPosicionX As Integer = -1
        Private _GUIPosicionY As Integer = -1
        Private _GUIMostrarTouchPad As Boolean
        Private _UltimoImpresionTipo As Integer
        Private _UltimoImpresionModo As Integer
#End Region

#Region "Controles"

        Public Event ReporteDeAvance(ByVal Mensaje As String)    'Recibe logs y los subscribe a los eventuales subscriptores
        Public Event ReporteEscPressReportarAvance()             'Evento para tratar cuando el usuario apreta ESC durante proceso de PedirCampoEnAPI

#End Region

#Region "Constructores"
        Private Sub New()
            'DEBE SER PRIVADO PARA SINGLETON
        End Sub
#End Region

#Region "Métodos Publicos"
        ''' <summary>
        ''' Lazily created single instance. All fields are shared, so each operation overwrites the
        ''' POS, GUI, printer and position state left by the previous one.
        ''' </summary>
        Public Shared Function GetInstance() As TransAct
            If IsNothing(_instance) = True Then
                _instance = New TransAct()
            End If
            Return _instance
        End Function
#End Region

#Region "Métodos Privados"
        Private Function ContruirPOS(ByVal TipoPOS As Integer, ByVal TipoCnxPOS As Integer, ByVal EmpCod As String, ByVal TermCod As String, ByVal DireccionPOS As String, _
                                     ByVal PuertoPOS As Integer, ByVal SegsTimeoutPOS As Integer, ByVal ModoEmulacion As Boolean, ByVal TipoImpresion As Integer, _
                                     ByVal ModoImpresion As Integer, ByVal URLConcentrador As String, ByVal TrazaEncendida As Boolean, ByVal PermiteCancelar As Integer) _
                                     As IPOS.IPOS
            '06-05-2014
            'Inicialización del núcleo de la TransAct...

            'Acepta el URLConcentrador pasado por parámetro para indicarle al objeto Concentrador...
            'dicho parámetro te permite especificar si el API trabajará Centralizado o Local (sin Concentrador).
            _objConc = New CnxConcentrador.Concentrador(URLConcentrador, ModoEmulacion)
            ' Emulation overrides whatever connection type the request or config selected.
            If ModoEmulacion = True Then
                TipoCnxPOS = IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_EMULACION
            End If

            Dim _objCnxPOS As IConexionPOS.IConexionPOS = ConstruirCnxPOS(TipoCnxPOS, TipoImpresion, ModoImpresion) 'acepta un valor de tipo impresion
            ' FORTE is the only POS type that builds. Any other value throws after the
            ' concentrator object has already been replaced.
            If TipoPOS = IPOS.IPOS.TipoPOS.TIPO_POS_FPOS Then
                Return New FPOS.FPOS(_objCnxPOS, EmpCod, TermCod, DireccionPOS, PuertoPOS, SegsTimeoutPOS, TrazaEncendida, PermiteCancelar)
            Else
                Throw New Exception("Tipo de POS " & TipoPOS & " no soportado! - Verifique la configuración.".ToUpper)
            End If
        End Function

        Private Function ConstruirCnxPOS(ByVal TipoCnxPOS As IConexionPOS.IConexionPOS.TipoCnxPOS, ByVal TipoImpresion As String, _
                                         ByVal ModoImpresion As Integer) As IConexionPOS.IConexionPOS
            '06/09/2016
            'Acepta tipo de impresion
            If TipoCnxPOS = IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_TCPDIRECTO Then
                Return New CnxPOSTCPDirecto.CnxTCPDirectoAlPOS
            ElseIf TipoCnxPOS = IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_EMULACION Then
                '06/09/2016...Pasa el tipo de impresion a la conexion en modo emulacion para que la tenga en cuenta...
                Return New CnxPOSEmulacion.CnxModoEmulacion(CInt(TipoImpresion), ModoImpresion)
            ElseIf TipoCnxPOS = IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_USBBRIGE Then
                Return New CnxPOSBridgeUSB.CnxConBridgeUSB()
            Else
                Throw New Exception("Tipo de Conexion con POS " & TipoCnxPOS & " no soportado! - Verifique la configuración.".ToUpper)
            End If
        End Function

        Private Function ConstruirImpresion(ByVal TipoImpresion As IImpresion.IImpresion.TipoImpresion, ByVal DireccionImpresion As String, _
                                            ByVal PuertoImpresion As Integer, ByVal SegsTimeoutImpresion As Integer) _
                                            As IImpresion.IImpresion
            If TipoImpresion = IImpresion.IImpresion.TipoImpresion.TIPO_IMPRESION_BRIDGE Then
                Return New ImpresionBridge.ImpresionConBridge(DireccionImpresion, PuertoImpresion, SegsTimeoutImpresion)
            ElseIf TipoImpresion = IImpresion.IImpresion.TipoImpresion.TIPO_IMPRESION_NOIMPRIMIR Then
                ' No printer object. Imprimir then throws if the POS asks to print.
                Return Nothing
            Else
                Throw New Exception("Tipo de Impresion " & TipoImpresion & " no soportado! - Verifique la configuración.".ToUpper)
            End If
        End Function

        Private Function ConstruirGUI(ByVal TipoGUI As IGUIController.IGUIController.TipoGUI, ByVal PermiteCancelar As Boolean, ByVal ApagarVentanaOnTop As Boolean) As IGUIController.IGUIController
            '06-05-2014
            If TipoGUI = IGUIController.IGUIController.TipoGUI.TIPO_GUI_WINFORMS Then
                Return New WinFormsGUI.GUIController(PermiteCancelar, ApagarVentanaOnTop)
            ElseIf TipoGUI = IGUIController.IGUIController.TipoGUI.TIPO_GUI_NINGUNA Then
                ' No GUI. Field requests from the POS then throw, and progress goes only to
                ' ReporteDeAvance subscribers.
                Return Nothing
            Else
                Throw New Exception("Tipo de GUI " & TipoGUI & " no soportado! - Verifique la configuración.".ToUpper)
            End If
        End Function
#End Region

#Region "Implementación Métodos IAPI"
        Friend Function DispositivoReiniciar(ByVal objTrn As Transaccion) As Boolean
            Try
                ' Initialization is inside the Try so the Finally still releases the GUI if
                ' building the POS, GUI or printer throws partway.
                InicializarByTransaccion(objTrn)

                Dim EmpCod As Object = objTrn.ObtenerValorCampoSiExiste("EMPCOD")
                Dim TermCod As Object = objTrn.ObtenerValorCampoSiExiste("TERMCOD")
                Dim PdvId As Object = objTrn.ObtenerValorCampoSiExiste("PDVID")
                ' Reads EMPCOD, TERMCOD and PDVID only if present, so any of them may be Nothing.
                ' This operation does not call DepurarCamposConfiguracion, so the API
                ' configuration fields stay in the transaction passed to the POS.
                Dim Ret As Boolean = _objPOS.DispositivoReiniciar(EmpCod, TermCod, PdvId)

                'Se espera un ciclo hasta que este listo para operar...(este ciclo esta coordinado con el ciclo de las conexiones de sockets en la cnxtcpdirecto...
                If Ret = True Then
                    ' Waits a fixed 40 seconds before the first readiness check.
                    ' EsperarPorDispositivoListo starts its own clock only after this sleep, so a
                    ' reboot that never comes back takes about 40 s here plus at least 50 s there
                    ' before an exception.
                    Thread.Sleep(40000)  'El modem y pos tardan mas de 10 segundos en re-inicializar la PPPoE

                    'Pregunto si el dispositivo esta listo para operar despues del reinicio (este método se auto-bloquea por cantidad de reintentos, en caso que dispositivo no este listo para operar al cabo del tiempo)
                    EsperarPorDispositivoListo(objTrn, 50)
                End If

                'Retorna estado
                Return Ret
            Catch ex As Exception
                Throw ex
            Finally
                DesinicializarByTransaccion(objTrn)
            End Try
        End Function

        ''' <summary>
        ''' Pings the POS until one ping completes without an exception. Any exception counts as
        ''' "not ready", including configuration errors, so those are also retried until the limit.
        ''' The limit is measured from entering this method, not from the reboot command.
        ''' </summary>
        Private Sub EsperarPorDispositivoListo(ByVal objTrn As Transaccion, ByVal SegundosMaxEsperaPosReinicie As Integer)
            'Toma tiempo para inicio...(define el fin del autobloqueo si el POS no esta listo para operar...)
            Dim Listo As Boolean = False
            Dim FechaHoraInicio As DateTime = DateTime.Now
            While Listo = False
                Try
                    'Como poderia haber errores, simplemente lo prueba y si da error sigue intentando durante el tiempo definido...
                    '(Luego del reinicio del POS, el impresor se inicializa justo antes que el puerto TCP del POS...y la conexion al POS puede terminar fallando...)
                    'De esta forma garantiza de no retornar un reinicio inexistente, ni quedarse bloqueado indefinidamente...
                    EnviarPingAlPOS(objTrn)

                    'Si llego hasta aca, es pq esta listo el dispositivo...
                    Listo = True
                Catch ex1 As Exception
                    'No esta listo el dipositivo...verifica si se excedio del limite maximo de espera...
                    'Si paso el Max(SegundosMaxEspera...), tons interrumpe la espera por ciclo...
                    Dim FechaHoraFin As DateTime = DateTime.Now
                    Dim TimeSpanTranscurrido As TimeSpan = FechaHoraFin - FechaHoraInicio
                    Dim DifTotalSegundos As Double = TimeSpanTranscurrido.TotalSeconds
                    ' The check runs only after a failed ping, and each miss sleeps 5 s. The
                    ' method can therefore overrun the limit by up to one sleep plus the ping
                    ' time. With a 50 s limit, a miss at 48 s sleeps to about 53 s, and the next
                    ' failure throws.
                    If DifTotalSegundos > SegundosMaxEsperaPosReinicie Then
                        Throw New Exception("DISPOSITIVO NO ESTA LISTO PARA OPERAR DESPUES DE " & SegundosMaxEsperaPosReinicie & " SEGUNDOS. ERROR CAPTURADO=(" & ex1.Message & ")")
                    Else
                        'No supero el max, sigue esperando...
                        Thread.Sleep(5000) 'Plantea un tiempo de espera entre intentos...
                    End If
                End Try
            End While
        End Sub

        ''' <summary>
        ''' Reports only reachability. Any failure, including invalid configuration during
        ''' initialization, becomes False and is not rethrown.
        ''' </summary>
        Friend Function DispositivoEstado(ByVal objTrn As Transaccion) As Boolean
            Dim Estado As Boolean = False
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)

                'Consulta
                EnviarPingAlPOS(objTrn)
                Return True
            Catch ex As Exception
                Return False
            Finally
                DesinicializarByTransaccion(objTrn)
            End Try
        End Function

        Friend Sub TarjetasCargarDatosTarjeta(ByVal objTrn As Transaccion)
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)
                ' The centralized check runs after initialization, so a centralized request still
                ' builds the POS and GUI and still reaches ReportarFin before failing.
                If objTrn.EsCentralizada = True Then Throw New Exception("No soporta ésta operación en forma Centralizada!")

                EnviarPingAlPOS(objTrn)
                _objPOS.TarjetasCargarDatosTarjeta(objTrn)

            Catch exPOS As IPOS.PosException
                Throw New TransactApiException(exPOS.Message, exPOS.Codigo)
            Catch ex As Exception
                Throw ex
            Finally
                ReportarFin()
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub

        Public Sub TarjetasProcesarTransaccion(ByVal objTrn As IPOS.ITransaccion)
            Try
                InicializarByTransaccion(objTrn)
                ' Must come after InicializarByTransaccion. Initialization reads POSTIPO,
                ' POSDIRECCION, DIRECCION and the other fields this call removes, so stripping
                ' them first would drop the values sent in the request.
                DepurarCamposConfiguracion(objTrn)
                If objTrn.EsCentralizada = True Then Throw New Exception("No soporta ésta operación en forma Centralizada!")
                EnviarPingAlPOS(objTrn)

                _objPOS.TarjetasProcesarTransaccion(objTrn)
            Catch ex As Exception
                Throw ex
            Finally
                ReportarFin()
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub

        Public Sub TarjetasConfirmarTransaccion(ByVal objTrn As IPOS.ITransaccion)
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)
                If objTrn.EsCentralizada = True Then Throw New Exception("No soporta ésta operación en forma Centralizada!")

                ' No ping before confirming, unlike processing, reversal and reprint.
                _objPOS.TarjetasConfirmarTransaccion(objTrn)
            Catch ex As Exception
                Throw ex
            Finally
                ReportarFin()
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub

        Public Sub TarjetasReversarTransaccion(ByVal objTrn As IPOS.ITransaccion)
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)
                If objTrn.EsCentralizada = True Then Throw New Exception("No soporta ésta operación en forma Centralizada!")

                EnviarPingAlPOS(objTrn)
                _objPOS.TarjetasReversarTransaccion(objTrn)
            Catch ex As Exception
                Throw ex
            Finally
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub

        Friend Sub TarjetasConsultarConfirmacionTransaccion(ByVal objTrn As IPOS.ITransaccion)
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)
                If objTrn.EsCentralizada = True Then Throw New Exception("No soporta ésta operación en forma Centralizada!")

                _objPOS.TarjetasConsultarConfirmacionTransaccion(objTrn)
            Catch ex As Exception
                Throw ex
            Finally
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub

        Public Sub TarjetasProcesarCierre(ByVal objTrn As IPOS.ITransaccion)
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)

                ' Centralized closings go through the concentrator and never ping or call the
                ' local POS.
                If objTrn.EsCentralizada = True Then
                    '20-10-2014...
                    _objConc.ProcesarCierreCentralizado(objTrn)
                Else
                    EnviarPingAlPOS(objTrn)

                    '26-06-2014
                    'Llama al POS...
                    _objPOS.TarjetasProcesarCierre(objTrn)
                End If
            Catch ex As Exception
                Throw ex
            Finally
                ReportarFin()
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub

        Public Sub TarjetasConsultarEstadoCierre(ByVal objTrn As IPOS.ITransaccion)
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)

                'Reporta que va a consultar un cierre...
                ReportarConsultandoCierre()

                If objTrn.EsCentralizada = True Then
                    '20-10-2014...
                    _objConc.ConsultarEstadoCierreCentralizado(objTrn, 0)
                Else
                    ' Local status query. No ping first, and a "Procesando Cierre" message has
                    ' already been shown.
                    _objPOS.TarjetasConsultarEstadoCierre(objTrn)
                End If
            Catch ex As Exception
                Throw ex
            Finally
                ReportarFin()
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub

        Public Sub TarjetasReimprimir(ByVal objTrn As IPOS.ITransaccion)
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)
                If objTrn.EsCentralizada = True Then Throw New Exception("No soporta ésta operación en forma Centralizada!")

                EnviarPingAlPOS(objTrn)
                _objPOS.TarjetasReimprimir(objTrn)
            Catch ex As Exception
                Throw ex
            Finally
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub

        Public Sub TarjetasLeerTarjeta(ByVal objTrn As IPOS.ITransaccion)
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)
                If objTrn.EsCentralizada = True Then Throw New Exception("No soporta ésta operación en forma Centralizada!")

                EnviarPingAlPOS(objTrn)
                _objPOS.TarjetasLeerTarjeta(objTrn)
            Catch ex As Exception
                Throw ex
            Finally
                ReportarFin()
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub

#Region "Pines"
        Friend Sub GestionarPinRSA(ByVal objTrn As Transaccion)
            Try
                InicializarByTransaccion(objTrn)
                DepurarCamposConfiguracion(objTrn)

                EnviarPingAlPOS(objTrn)
                _objPOS.GestionarPinRSA(objTrn)
            Catch ex As Exception
                Throw ex
            Finally
                ReportarFin()
                DesinicializarByTransaccion(objTrn)
            End Try
        End Sub
#End Region

#End Region

#Region "Métodos Privados"
        Private Sub EnviarPingAlPOS(ByVal objTrn As IPOS.ITransaccion)
            _objPOS.EnviarPing(objTrn)
        End Sub

        ''' <summary>
        ''' Order matters. InicializarPOS reads IMPRESIONTIPO and IMPRESIONMODO before
        ''' IniciarlizarImpresion writes the config defaults back to the transaction. The POS
        ''' connection therefore gets the request values, which can still be -1. InicializarGUI and
        ''' InicializarPOS each resolve POSTIPOCNX from config on their own.
        ''' </summary>
        Private Sub InicializarByTransaccion(ByVal objTrn As IPOS.ITransaccion)
            'Parametriza el GUI, la conexión al POS y la Impresión con la propia transacción

            'Toma de transaccion el tipo de GUI a utilizar, modo de GUI, etc.
            InicializarGUI(objTrn)

            'Toma de transaccion la parametrizacion de la conexion al POS
            InicializarPOS(objTrn)

            'Toma de transaccion la parametrizacion de la Impresion
            IniciarlizarImpresion(objTrn)

            'Toma de transaccion otra parametrizacion de otros parametros generales...
            InicializarOtros(objTrn)

        End Sub


        ''' <summary>
        ''' Only the GUI is released. The POS and printer objects stay referenced until the next
        ''' initialization replaces them. Errors are swallowed so they cannot hide the operation's
        ''' own result or exception.
        ''' </summary>
        Private Sub DesinicializarByTransaccion(ByVal objTrn As IPOS.ITransaccion)
            Try
                'Libera el objeto GUI
                DesinicializarGUI(objTrn)
            Catch ex As Exception
                'Se Silencia esta excepción...
                'No vamos a detener toda la transacción por no poder liberar el PAD...
            End Try
        End Sub

        ''' <summary>
        ''' TOLECTTARJFACTURA of -1 takes the config value. The resolved number is stored back as a
        ''' NUM field for the POS.
        ''' </summary>
        Private Sub InicializarOtros(ByVal objTrn As IPOS.ITransaccion)
            'Parametriza otras opciones de la transacción

            'Otras...
            Dim ToLectura As Integer = CInt(objTrn.ObtenerValorCampo("TOLECTTARJFACTURA"))
            If ToLectura = -1 Then ToLectura = Configuracion.ObtenerToLectTarjFactura()
            objTrn.SetearValorCampo("TOLECTTARJFACTURA", ToLectura, False, "NUM")
        End Sub


        Private Sub InicializarPOS(ByVal objTrn As IPOS.ITransaccion)
            'Parametriza el POS con la transacción

            'Define los datos de conexión con el POS
            '****************************************************************************************
            Dim ModoEmulacion As Boolean = objTrn.ObtenerValorCampo("MODOEMULACION")
            ' Numeric fields use -1 to mean "not sent, take the config file value". Text fields
            ' use an empty string for the same purpose.
            Dim TipoPOS As Integer = objTrn.ObtenerValorCampo("POSTIPO")
            Dim TipoCnxPOS As Integer = objTrn.ObtenerValorCampo("POSTIPOCNX")
            ' A blank or whitespace-only EMPCOD aborts initialization before the concentrator or
            ' POS object is built.
            Dim EmpCod As String = objTrn.ObtenerValorCampo("EMPCOD")
            Dim TermCod As String = objTrn.ObtenerValorCampoSiExiste("TERMCOD")
            Dim PosDireccion As String = objTrn.ObtenerValorCampo("POSDIRECCION")
            ' An empty or blank request value means "use config", and config may itself return ""
            ' for no concentrator. When config has a URL, a request cannot force local mode by
            ' sending "".
            Dim URLConcentrador As String = objTrn.ObtenerValorCampo("URLCONCENTRADOR")
            Dim PosPuerto As Integer = objTrn.ObtenerValorCampo("POSPUERTO")
            Dim PosSegsTimeout As Integer = objTrn.ObtenerValorCampo("POSSEGSTIMEOUT")
            Dim PermiteCancelar As Integer = objTrn.ObtenerValorCampo("PERMITECANCELAR")

            'Define los datos del tipo de impresionES
            _UltimoImpresionTipo = objTrn.ObtenerValorCampo("IMPRESIONTIPO")
            _UltimoImpresionModo = objTrn.ObtenerValorCampo("IMPRESIONMODO")
            '************************************************************************************************

            'Valida y toma valores necesarios...
            '***********************************************************************************
            'No permite NULO EMPCOD
            If Trim(EmpCod) = "" Then Throw New Exception("EmpCod es obligatorio para utilizar API!".ToUpper)

            'Acepta el valor del Tipo de POS desde el archivo de configuracion
            If TipoPOS = -1 Then TipoPOS = Configuracion.ObtenerPOSTipo()

            'Acepta valor del Tipo de Conexion al POSP desde el archivo de configuración
            If TipoCnxPOS = -1 Then TipoCnxPOS = Configuracion.ObtenerPOSTipoCnx()

            'Si no llego hasta aca el valor de conexion POSDireccion, obtiene de la config.
            If Trim(PosDireccion) = "" Then PosDireccion = Configuracion.ObtenerPOSDireccionIP()

            'Si no llego hasta aca el valor de la conexion al POSPuerto, utiliza el puerto estandar desde config.
            If PosPuerto = -1 Then PosPuerto = Configuracion.ObtenerPOSPuerto()
            ' Runs after the -1 default, so both a request port of 0 and a configured port of 0
            ' select the port from the user environment variable. Example: request -1, config 0,
            ' variable unset gives 2986.
            If PosPuerto = 0 Then PosPuerto = ObtenerPuertoDinamicoDeBridge()

            'Si no llego hasta aca el valor de la conexion al POSTimeout, utiliza el timeout Typico desde config.
            If PosSegsTimeout = -1 Then PosSegsTimeout = Configuracion.ObtenerPOSSegsTimeout()

            'Si no llego hasta aca procura de la config. la ventana si/no puede dar a elegir al usuaerio...(Opcional)
            If PermiteCancelar = -1 Then PermiteCancelar = Configuracion.ObtenerPermiteCancelar()

            'Si no llego hasta aca el valor de conexion a la URL del Concentrador...
            'OJO El URL del Conce. puede ser "" para indicar que no habra Concentrador.
            'Se busca la direccion de Config sólo si la propiedad no fue enviada
            If Trim(URLConcentrador) = "" Then URLConcentrador = Configuracion.ObtenerURLConcentrador()

            'Toma valores de funcionamiento de la API desde el archivo de configuración
            Dim TrazaEncendida As Boolean = Configuracion.ObtenerTrazaEncendida()
            '*******************************************************************************************

            'Define el objeto para conectarme POS...
            'Coloca un wrapper sobre el ConexionPOS que permite integrarle el concentrador en forma programada y transparente al POS
            '****************************************************************************************************************
            _objPOS = ContruirPOS(TipoPOS, TipoCnxPOS, EmpCod, TermCod, PosDireccion, PosPuerto, PosSegsTimeout, ModoEmulacion, _UltimoImpresionTipo, _
                                  _UltimoImpresionModo, URLConcentrador, TrazaEncendida, PermiteCancelar)
            '*****************************************************************************************************************

        End Sub

        Private Sub InicializarGUI(ByVal objTrn As IPOS.ITransaccion)
            'Parametriza el GUI con la transacción

            'Define el tipo y modo del GUI con que se interaccionara con el Operador
            '*****************************************************************************************
            Dim TipoGUI As Integer = objTrn.ObtenerValorCampo("GUITIPO")
            Dim ModoGUI As Integer = objTrn.ObtenerValorCampo("GUIMODO")
            Dim GUIMostrarTouchPad As Boolean = objTrn.ObtenerValorCampo("GUIMOSTRARTOUCHPAD")
            Dim GUIPosicionX As Integer = objTrn.ObtenerValorCampo("GUIPOSICIONX")
            Dim GUIPosicionY As Integer = objTrn.ObtenerValorCampo("GUIPOSICIONY")
            Dim PosTipoCnx As Integer = objTrn.ObtenerValorCampo("POSTIPOCNX")
            '*****************************************************************************************

            'Busca configuraciones por defecto...
            If PosTipoCnx = -1 Then PosTipoCnx = Configuracion.ObtenerPOSTipoCnx()

            'Acepta por config el comportamiento para el ESC de un PedirCampo
            Dim PermiteCancelarPedirCampo As Integer = objTrn.ObtenerValorCampo("PERMITECANCELAR")
            ' The Esc option shown in field prompts is on only when this flag is non-zero and the
            ' connection type resolves to 0. The concentrator state is not considered.
            If PermiteCancelarPedirCampo = -1 Then PermiteCancelarPedirCampo = Configuracion.ObtenerPermiteCancelar()

            'Al unir estos dos indicadores, independientemente de los ESTADOs del Concentrador y por config, 
            'fuerza a que se muestre y se le pueda presionar ESC por el usuario, como requerimiento E11-S12,MCR1106x
            Dim PermiteEscPresionarEnPedirCampo As Boolean = ((PermiteCancelarPedirCampo <> 0) And PosTipoCnx = IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_TCPDIRECTO)

            ' Unlike the other -1 fields, -1 here is treated as 0 (keep on top) instead of reading
            ' config.
            Dim ApagarVentanaOnTop As Integer = objTrn.ObtenerValorCampo("APAGARVENTANAONTOP")
            If ApagarVentanaOnTop = -1 Then ApagarVentanaOnTop = 0
            Dim ApagarVentanaOnTopBool As Boolean = (ApagarVentanaOnTop <> 0)

            ' The touchpad is a one-way merge. True from the request stays true, and true from
            ' config cannot be turned off by the request. Config is consulted only when the
            ' request sent false.
            _GUIMostrarTouchPad = GUIMostrarTouchPad
            _GUIPosicionX = GUIPosicionX
            _GUIPosicionY = GUIPosicionY

            'Toma valores de funcionamiento de la API desde el archivo de configuración
            If _GUIPosicionX = -1 Then _GUIPosicionX = Configuracion.ObtenerGUIPosicionX()
            If _GUIPosicionY = -1 Then _GUIPosicionY = Configuracion.ObtenerGUIPosicionY()

            'Si llegara a setearse desde GUIMotrarTouchPad=1 desde la transaccion...
            'Confirma si fue seteado por config. o por transaccion....
            'Si fue seteado por config, la transaccion nunca pude destildarlo !!!! no retro-compatible con desktop...
            If _GUIMostrarTouchPad = False Then
                'La navegación Desktop Móvil requiere que se parametrice en archivo...
                'Por config puede ser obligado a mostrar el touchpad...(navegacion Desktop/Movil integrados)
                'El PAD solo no se toma desde transaccion, sino que es una excepcion retrocompatible con el Desktop de Windows...
                If Configuracion.ObtenerGUIMostrarTouchPad() = True Then
                    _GUIMostrarTouchPad = True
                End If
            End If


            'Define el tipo de GUI que se utilizara para interaccionar con el operador
            '****************************************************************************************************************
            If TipoGUI = -1 Then
                'Acepta valor del tipo de GUI desde el archivo de configuracion
                TipoGUI = Configuracion.ObtenerGUITipo()
                ' Resolved GUITIPO and GUIMODO are written back so later code sees the real value.
                ' The position and touchpad fields are not written back and are removed later by
                ' DepurarCamposConfiguracion.
                objTrn.SetearValorCampo("GUITIPO", TipoGUI, False, "NUM")
            End If
            If ModoGUI = -1 Then
                'Acepta valor del modo de GUI desde el archivo de configuracion
                ModoGUI = Configuracion.ObtenerGUIModo()
                objTrn.SetearValorCampo("GUIMODO", ModoGUI, False, "NUM")
            End If

            'Ajusta y coloca el tipo de GUI
            _objGUI = ConstruirGUI(TipoGUI, PermiteEscPresionarEnPedirCampo, ApagarVentanaOnTopBool)
            'Se subscribe al evento de ESC en PedirCampo...
            If IsNothing(_objGUI) = False Then
                ' Each transaction builds a new GUI object, so the Esc handler is attached to that
                ' new instance only when Esc is allowed.
                If PermiteEscPresionarEnPedirCampo = True Then
                    AddHandler _objGUI.ReporteEscPressReportarAvance, AddressOf EvtReporteEscPressReportarAvanceRec
                End If
            End If
            '****************************************************************************************************************

        End Sub


        ''' <summary>
        ''' Drops the GUI reference after unsubscribing. Events arriving later then find _objGUI as
        ''' Nothing and skip the window.
        ''' </summary>
        Private Sub DesinicializarGUI(ByVal objTrn As IPOS.ITransaccion)
            'Libera el GUI del Hilo de GUI Singleton...

            'Se desuscribe del evento de ESC en PedirCampo, desde el IGUI...
            Dim PermiteCancelarPedirCampo As Boolean = objTrn.ObtenerValorCampo("PERMITECANCELAR")
            If IsNothing(_objGUI) = False Then
                If PermiteCancelarPedirCampo = True Then
                    RemoveHandler _objGUI.ReporteEscPressReportarAvance, AddressOf EvtReporteEscPressReportarAvanceRec
                End If
            End If
            '****************************************************************************************************************

            _objGUI = Nothing
        End Sub

        Private Sub EvtReporteEscPressReportarAvanceRec()
            'Acá se recibe el evento si el usuario presiono SI...
            'Acá capta el ESC de cualquier pedir campo para abortar (TransAct)/Batcher el proceso de ejecución actual...
            RaiseEvent ReporteEscPressReportarAvance()
        End Sub


        Private Sub IniciarlizarImpresion(ByVal objTrn As IPOS.ITransaccion)
            'Define el tipo de Impresión y la parametrizacion de la misma
            '**********************************************************************************************************************************************
            Dim ImpresionTipo As Integer = objTrn.ObtenerValorCampo("IMPRESIONTIPO")
            Dim ImpresionModo As Integer = objTrn.ObtenerValorCampo("IMPRESIONMODO")
            Dim ImpresionTipoImpresora As Integer = objTrn.ObtenerValorCampo("IMPRESIONTIPOIMPRESORA")
            Dim ImpresionNombreImpresora As String = objTrn.ObtenerValorCampo("IMPRESIONNOMBREIMPRESORA")
            Dim ImpresionCopias As Integer = objTrn.ObtenerValorCampo("IMPRESIONCOPIAS")
            Dim Direccion As String = objTrn.ObtenerValorCampo("DIRECCION")
            Dim Puerto As Integer = objTrn.ObtenerValorCampo("PUERTO")
            Dim SegsTimeout As Integer = objTrn.ObtenerValorCampo("SEGSTIMEOUT")
            '**********************************************************************************************************************************************

            'Acepta valor de la Impresion Direccion desde el archivo de configuracion
            If Direccion = "" Then Direccion = Configuracion.ObtenerImpresionDireccionIP()

            'Si no llego hasta aca el valor de la conexion a la Impresion, utiliza el puerto estandar desde config.
            If Puerto = -1 Then Puerto = Configuracion.ObtenerImpresionPuerto()
            ' Same rule as the POS port: after the -1 default, 0 selects the dynamic print port,
            ' which defaults to 2987.
            If Puerto = 0 Then Puerto = ObtenerPuertoDinamicoDeImpresion()

            'Si no llego hasta aca el valor de la conexion a la Impresion SegsTimeout, utiliza el timeout Typico desde config.
            If SegsTimeout = -1 Then SegsTimeout = Configuracion.ObtenerImpresionSegsTimeout()

            'Si no llego hasta aca, utiliza la misma dirección del POS para la misma via ConBridge...
            'Graba la dirección del POS en la Impresion para que no tenga que definir 2 veces
            'una para el POS y otra vez para Bridge...
            If Direccion = "" Then
                ' Reached only when both the request and config left the print address empty, so
                ' the printer uses the POS address from the request or config.
                Dim PosDireccion As String = objTrn.ObtenerValorCampo("POSDIRECCION")
                If Trim(PosDireccion) = "" Then PosDireccion = Configuracion.ObtenerPOSDireccionIP()
                Direccion = PosDireccion
            End If

            'Acepta por defecto el tipo de impresion desde el archivo de config.
            If ImpresionTipo = -1 Then
                ImpresionTipo = Configuracion.ObtenerImpresionTipo()
                objTrn.SetearValorCampo("IMPRESIONTIPO", ImpresionTipo, False, "NUM")
            End If
            If ImpresionModo = -1 Then
                ImpresionModo = Configuracion.ObtenerImpresionModo()
                objTrn.SetearValorCampo("IMPRESIONMODO", ImpresionModo, False, "NUM")
            End If
            If ImpresionTipoImpresora = -1 Then
                ImpresionTipoImpresora = Configuracion.ObtenerImpresionTipoImpresora()
                objTrn.SetearValorCampo("IMPRESIONTIPOIMPRESORA", ImpresionTipoImpresora, False, "NUM")
            End If
            ' An empty printer name falls back to config and is stored as an ALN field. The
            ' numeric print fields are stored as NUM.
            If ImpresionNombreImpresora = "" Then
                ImpresionNombreImpresora = Configuracion.ObtenerImpresionNombreImpresora()
                objTrn.SetearValorCampo("IMPRESIONNOMBREIMPRESORA", ImpresionNombreImpresora, False, "ALN")
            End If
            If ImpresionCopias = -1 Then
                ImpresionCopias = Configuracion.ObtenerImpresionCopias()
                objTrn.SetearValorCampo("IMPRESIONCOPIAS", ImpresionCopias, False, "NUM")
            End If

            'Objeto Impresion que se va a utilizar
            _objImpresion = ConstruirImpresion(ImpresionTipo, Direccion, Puerto, SegsTimeout)
        End Sub


        ''' <summary>
        ''' The port comes from the user-scope environment variable, so it depends on the account
        ''' running the process. Val reads leading digits only: "3000x" gives 3000 and "abc" keeps
        ''' 2986. A value too large for Integer throws on assignment, is caught, and leaves 2986.
        ''' </summary>
        Private Function ObtenerPuertoDinamicoDeBridge() As Integer
            Dim PuertoTCP As Integer = 2986
            Try
                '02-10-2014...
                'El puerto de Bridge esta coordinado con el setup desde el OCX para determinar la instalación de N-Bridges..
                'y definir un puerto TCP no estandar para el caso que tenga multiples instalaciones de Bridge en paralelo...
                Dim PuertoTCPDinamico As String = Environment.GetEnvironmentVariable(VARIABLE_ENTORNO_PUERTODINAMICO_BRIDGE, EnvironmentVariableTarget.User)
                ' Val of Nothing is 0, so an unset or non-numeric variable keeps the default.
                If Val(PuertoTCPDinamico) > 0 Then PuertoTCP = Val(PuertoTCPDinamico)
            Catch ex As Exception
                'Deja el puerto default
            End Try
            Return PuertoTCP
        End Function

        Private Function ObtenerPuertoDinamicoDeImpresion() As Integer
            Dim PuertoTCP As Integer = 2987
            Try
                '02-10-2014...
                'El puerto de Bridge esta coordinado con el setup desde el OCX para determinar la instalación de N-Bridges..
                'y definir un puerto TCP no estandar para el caso que tenga multiples instalaciones de Bridge en paralelo...
                Dim PuertoTCPDinamico As String = Environment.GetEnvironmentVariable(VARIABLE_ENTORNO_PUERTODINAMICO_IMPRESION, EnvironmentVariableTarget.User)
                If Val(PuertoTCPDinamico) > 0 Then PuertoTCP = Val(PuertoTCPDinamico)
            Catch ex As Exception
                'Deja el puerto default
            End Try
            Return PuertoTCP
        End Function


        ''' <summary>
        ''' Only the listed API, POS connection and print-connection fields are removed. GUITIPO,
        ''' GUIMODO, IMPRESION*, EMPCOD, TERMCOD, PERMITECANCELAR, URLCONCENTRADOR and
        ''' TOLECTTARJFACTURA remain in the transaction.
        ''' </summary>
        Private Sub DepurarCamposConfiguracion(ByVal objTrn As IPOS.ITransaccion)
            'Depura la transacción eliminando campos parámtricos de configuración de la API que no le corresponden al POS...
            'Dado que el POS es muy sensible a los campos que recibe...

            'De configuración del API...
            objTrn.EliminarCampo("GUIMOSTRARTOUCHPAD")
            objTrn.EliminarCampo("GUIPOSICIONX")
            objTrn.EliminarCampo("GUIPOSICIONY")
            objTrn.EliminarCampo("APAGARVENTANAONTOP")
            objTrn.EliminarCampo("MODOEMULACION")

            'De configuración del POS...
            objTrn.EliminarCampo("POSTIPO")
            objTrn.EliminarCampo("POSTIPOCNX")
            objTrn.EliminarCampo("POSDIRECCION")
            objTrn.EliminarCampo("POSPUERTO")
            objTrn.EliminarCampo("POSSEGSTIMEOUT")


            'De configuración de la impresion...
            objTrn.EliminarCampo("DIRECCION")
            objTrn.EliminarCampo("PUERTO")
            objTrn.EliminarCampo("SEGSTIMEOUT")
        End Sub

        ''' <summary>
        ''' Raised by the POS during an operation. An exception thrown here surfaces inside the POS
        ''' call that raised the event.
        ''' </summary>
        Private Sub PedirCampoEnAPI(ByVal objSolicitud As IGUIController.ISolicitudCampoEnAPI) Handles _objPOS.PedirCampoEnAPI
            '10-02-2014
            'Inicia el hilo dedicado al monitoreo de PedirCampo, por primera vez...
            If IsNothing(_objGUI) = True Then
                'Si llegara a pasar en la transacción GUIVISIBLE=0, TRANSACT no puede generar reportes de todos los PedirCampos...
                Throw New Exception("API configurada como no visible por el usuario, no se puede pedir campo " & objSolicitud.WFCampoDescripcion & _
                                    " en API! - Verifique la configuración.".ToUpper)
            End If


            '(15-03-2014)Es requisito E11-S12, que en caso de TouchPad, si se coloca en la transaccion, se coloca despues que ejecuta....
            'así que el valor hay que asignar y utilizarlo inmediatamente.
            objSolicitud.MostrarTouchPad = _GUIMostrarTouchPad
            ' Always overwrites the request's touchpad and position with the values resolved for
            ' this transaction.
            objSolicitud.PosicionX = _GUIPosicionX
            objSolicitud.PosicionY = _GUIPosicionY

            '10-02-2014
            'Invoca solicitud de campo...
            _objGUI.PedirCampo(objSolicitud)

        End Sub


        ''' <summary>
        ''' Subscribers always receive the description trimmed and uppercased. The GUI gets the
        ''' report object itself, with the position added.
        ''' </summary>
        Private Sub ReportarAvanceEnAPI(ByVal objReporte As IGUIController.IReporteAvanceEnAPI) Handles _objPOS.ReportarAvanceEnAPI
            '7-02-2014
            'Recibe el reporte desde el IPOS y lo formatea y envia al suscriptor del evento y al IGUIController...
            If IsNothing(objReporte) = False Then
                'Sólo si llega ALGO informado...
                RaiseEvent ReporteDeAvance(Trim(objReporte.Descripcion).ToUpper)
            End If

            'Invoca al GUI para que se informe el avance...(el GUI verifica que configuración genera o no el reporte...)
            If IsNothing(_objGUI) = True OrElse IsNothing(objReporte) Then Return

            objReporte.PosicionX = _GUIPosicionX
            objReporte.PosicionY = _GUIPosicionY

            _objGUI.ReportarAvance(objReporte)
        End Sub

        ''' <summary>
        ''' "#FIN#" is the marker subscribers receive for the end of an operation.
        ''' </summary>
        Private Sub ReportarFin()
            'Notifica que acabó la transacción...
            'Para sacar el flash si corresponde...
            RaiseEvent ReporteDeAvance("#FIN#")

            If IsNothing(_objGUI) = True Then Return

            _objGUI.ReportarFin()
        End Sub

        Private Sub ReportarConsultandoCierre()
            Dim MensajeCierre As String = "Procesando Cierre"

            'Informa que  va a consultar un cierre...
            RaiseEvent ReporteDeAvance(MensajeCierre.ToUpper)

            If IsNothing(_objGUI) = True Then Return

            _objGUI.ReportarMensaje(MensajeCierre, _GUIPosicionX, _GUIPosicionY)

        End Sub

        Private Sub Imprimir(ByVal objDocImpr As IImpresion.IDocumentoImpresion) Handles _objPOS.Imprimir
            'objDocImpr viene vacio...SÓLO es útil la impresion parametrizada en la Tx Original.....(el muleta no conoce la impresion del POS)
            'Llama al método Imprimir del objeto Impresion IN-WRAPPED
            If IsNothing(_objImpresion) = True Then Throw New Exception("API no configurada para imprimir en PDV! - Verifique la configuración.".ToUpper)

            ' The document is forwarded as received; the printer object was built from this
            ' transaction's print settings.
            _objImpresion.Imprimir(objDocImpr)
        End Sub
#End Region

    End Class

End Namespace
