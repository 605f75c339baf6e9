' Wraps one POS device behind a single object. The constructor fills any setting passed as -1 or
' blank from Core.Configuracion, picks a connection kind and builds an FPOS device object. Most
' public operations ping the device with the company, terminal and point-of-sale codes stored at
' construction, then delegate to that object and turn IPOS.PosException into TransactApiException
' carrying the same message and code. The update flow first waits for the device and reads its app
' version. It then scans a folder for signed zip packages newer than that version, sends them in
' ascending version order, waits for each reboot and deletes the patch files it used.
Namespace Core
    Public Class TransActOperaciones

        ''' <summary>
        ''' Names the current-user environment variable that ObtenerPuertoDinamicoDeBridge reads
        ''' when the resolved port is 0.
        ''' </summary>
        Private Const VARIABLE_ENTORNO_PUERTODINAMICO_BRIDGE = "T4_PUERTO_BRIDGE"
        Private _EMPCOD As String
        Private _TERMCOD As String
        Private _PDVID As String
        Private Shared _instance As TransActOperaciones
        ''' <summary>
        ''' Assigned once in the constructor, after configuration is resolved; every device
        ''' operation in this class goes through it.
        ''' </summary>
        Private WithEvents _objPOS As IPOS.IPOS = Nothing

        ''' <summary>
        ''' An integer argument of -1 or a blank DireccionPOS means "take it from configuration".
        ''' TrazaEncendida is not a parameter and always ends up with the configured value.
        ''' ModoEmulacion forces the emulation connection whatever TipoCnxPOS says. SetAPIVER runs
        ''' last because it needs the device object built by ConstruirPOS.
        ''' </summary>
        Public Sub New(ByVal APIVER As String, _
                       ByVal TipoPOS As Integer, _
                       ByVal TipoCnxPOS As Integer, _
                       ByVal EmpCod As String, _
                       ByVal TermCod As String, _
                       ByVal PDVId As String, _
                       ByVal DireccionPOS As String, _
                       ByVal PuertoPOS As Integer, _
                       ByVal SegsTimeoutPOS As Integer, _
                       ByVal ModoEmulacion As Boolean, _
                       ByVal PermiteCancelar As Integer)

            'Tipo de Traza
            Dim TrazaEncendida As Boolean = False
            ' Stored before validation; if CargarConfiguracion throws, the constructor fails and
            ' no instance exists, so these are never seen half-set.
            _EMPCOD = EmpCod
            _TERMCOD = TermCod
            _PDVID = PDVId

            ' CargarConfiguracion takes every argument ByRef and overwrites the constructor's
            ' parameters with resolved values, so it must run before ConstruirPOS, which receives
            ' those resolved values.
            Call CargarConfiguracion(TipoPOS, TipoCnxPOS, EmpCod, TermCod, DireccionPOS, PuertoPOS, SegsTimeoutPOS, ModoEmulacion, TrazaEncendida, PermiteCancelar)
            _objPOS = ConstruirPOS(TipoPOS, TipoCnxPOS, EmpCod, TermCod, DireccionPOS, PuertoPOS, SegsTimeoutPOS, ModoEmulacion, TrazaEncendida, PermiteCancelar)

            'Reportar la version al Objeto Operaciones
            _objPOS.SetAPIVER(APIVER)

        End Sub

        ''' <summary>
        ''' Resolves each -1 or blank argument in place. TermCod and ModoEmulacion are passed ByRef
        ''' but left unchanged. The port is resolved in two steps: -1 becomes the configured port,
        ''' and only then is 0 replaced by the bridge port. So a configured 0 also reaches the
        ''' environment-variable lookup, e.g. -1 -&gt; 0 from configuration -&gt; 2986 if the
        ''' variable is unset.
        ''' </summary>
        Private Sub CargarConfiguracion(ByRef TipoPOS As Integer, _
                                      ByRef TipoCnxPOS As Integer, _
                                      ByRef EmpCod As String, _
                                      ByRef TermCod As String, _
                                      ByRef DireccionPOS As String, _
                                      ByRef PuertoPOS As Integer, _
                                      ByRef SegsTimeoutPOS As Integer, _
                                      ByRef ModoEmulacion As Boolean, _
                                      ByRef TrazaEncendida As Boolean, _
                                      ByRef PermiteCancelar As Integer)

            ' Trim also treats Nothing as empty, so a missing, empty or whitespace-only EmpCod all
            ' throw here before any configuration is read.
            If Trim(EmpCod) = "" Then
                Throw New Exception("EmpCod es obligatorio para utilizar API!".ToUpper)
            End If

            'Si no se especificó...
            If TipoPOS = -1 Then
                TipoPOS = Core.Configuracion.ObtenerPOSTipo()
            End If

            'Si no se especificó...
            If TipoCnxPOS = -1 Then
                TipoCnxPOS = Core.Configuracion.ObtenerPOSTipoCnx()
            End If

            'Si no se especificó...
            If Trim(DireccionPOS) = "" Then
                DireccionPOS = Core.Configuracion.ObtenerPOSDireccionIP()
            End If

            'Si no se especificó...
            If PuertoPOS = -1 Then
                PuertoPOS = Core.Configuracion.ObtenerPOSPuerto()
            End If

            'Si es un puerto dinámico
            If PuertoPOS = 0 Then
                PuertoPOS = ObtenerPuertoDinamicoDeBridge()
            End If

            'Si no se especificó...
            If SegsTimeoutPOS = -1 Then
                SegsTimeoutPOS = Core.Configuracion.ObtenerPOSSegsTimeout()
            End If

            'Si no se especificó...
            If PermiteCancelar = -1 Then
                PermiteCancelar = Core.Configuracion.ObtenerPermiteCancelar()
            End If

            'Cargar Trazas...
            TrazaEncendida = Core.Configuracion.ObtenerTrazaEncendida()

        End Sub

        ''' <summary>
        ''' Returns 2986 unless the variable parses to a positive number. Val returns a Double that
        ''' is converted to Integer on assignment, so "3000.6" gives 3001. A value too large for
        ''' Integer throws inside the Try, is swallowed, and leaves 2986.
        ''' </summary>
        Private Function ObtenerPuertoDinamicoDeBridge() As Integer
            Dim ret As Integer = 2986
            Try
                ' Reads only the current user's variable, not the process or machine one. Val
                ' keeps the leading digits, so "3000x" gives 3000; an unset or non-numeric
                ' variable keeps 2986.
                Dim PuertoTCPDinamico As String = Environment.GetEnvironmentVariable(VARIABLE_ENTORNO_PUERTODINAMICO_BRIDGE, EnvironmentVariableTarget.User)
                If Val(PuertoTCPDinamico) > 0 Then ret = Val(PuertoTCPDinamico)
            Catch ex As Exception
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Builds the connection before checking the POS type, so an unsupported connection type is
        ''' reported even when the POS type is also unsupported. FPOS is the only device type this
        ''' method can return.
        ''' </summary>
        Private Function ConstruirPOS(ByVal TipoPOS As Integer, _
                                      ByVal TipoCnxPOS As Integer, _
                                      ByVal EmpCod As String, _
                                      ByVal TermCod As String, _
                                      ByVal DireccionPOS As String, _
                                      ByVal PuertoPOS As Integer, _
                                      ByVal SegsTimeoutPOS As Integer, _
                                      ByVal ModoEmulacion As Boolean, _
                                      ByVal TrazaEncendida As Boolean, _
                                      ByVal PermiteCancelar As Integer) As IPOS.IPOS

                Dim CnxPos As IConexionPOS.IConexionPOS

                'Si el preconfigurada la emulacion...
                If ModoEmulacion Then
                    'Tipo de conexion emulacion:
                    TipoCnxPOS = IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_EMULACION
                End If

                'Construir la Conexion a POS
                CnxPos = ConstruirCnxPOS(TipoCnxPOS)

                Select Case TipoPOS

                    Case IPOS.IPOS.TipoPOS.TIPO_POS_FPOS
                        Return New FPOS.FPOS(CnxPos, EmpCod, TermCod, DireccionPOS, PuertoPOS, SegsTimeoutPOS, TrazaEncendida, PermiteCancelar)

                    Case Else
                        ' ToUpper applies only to the trailing literal, because member access
                        ' binds tighter than the & operator; the leading text and the number keep
                        ' their case.
                        Throw New Exception("Tipo de POS " & TipoPOS & " no soportado! - Verifique la configuración.".ToUpper)

                End Select

        End Function

        ''' <summary>
        ''' Maps the resolved connection type to a new concrete connection object, one per call. The
        ''' integer from ConstruirPOS is converted to the enum on the way in, so values outside the
        ''' three listed cases throw.
        ''' </summary>
        Private Function ConstruirCnxPOS(ByVal TipoCnxPOS As IConexionPOS.IConexionPOS.TipoCnxPOS) As IConexionPOS.IConexionPOS

            Select Case TipoCnxPOS

                Case IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_TCPDIRECTO
                    Return New CnxPOSTCPDirecto.CnxTCPDirectoAlPOS()

                Case IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_EMULACION
                    ' Emulation is built with the no-print option and a second argument of 0.
                    Return New CnxPOSEmulacion.CnxModoEmulacion(IImpresion.IImpresion.TipoImpresion.TIPO_IMPRESION_NOIMPRIMIR, 0)

                Case IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_USBBRIGE
                    Return New CnxPOSBridgeUSB.CnxConBridgeUSB()

                Case Else
                    Throw New Exception("Tipo de Conexion con POS " & TipoCnxPOS & " no soportado! - Verifique la configuración.".ToUpper)

            End Select


        End Function

        ''' <summary>
        ''' Doubles as a readiness probe: the waiting loops treat a ping that returns without
        ''' throwing as "device ready". Called directly, its exceptions propagate unwrapped.
        ''' </summary>
        Public Sub EnviarPingAlPOS()
            _objPOS.EnviarPing(_EMPCOD, _TERMCOD, _PDVID)
        End Sub

        ''' <summary>
        ''' The ping sits inside the Try, so a PosException raised by the ping is also converted to
        ''' TransactApiException. Any other exception is rethrown as the same object.
        ''' </summary>
        Public Function GetVersiones(ByRef vSO As String, ByRef vApp As String, ByRef SN As String, ByRef Dispositivo As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.GetVersiones(vSO, vApp, SN, Dispositivo)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Does not ping first. A False from the device returns at once. On True, the calling
        ''' thread is blocked for a fixed 40 seconds and then up to about 55 more while
        ''' EsperarPorDispositivoListo polls, so a successful restart takes at least 40 seconds.
        ''' </summary>
        Public Function DispositivoReiniciar() As Boolean
            Try
                Dim ret As Boolean = _objPOS.DispositivoReiniciar(_EMPCOD, _TERMCOD, _PDVID)
                If ret Then
                    Threading.Thread.Sleep(40000)
                    ' A timeout here throws a plain Exception, which the Catch below rethrows
                    ' unwrapped rather than as TransactApiException.
                    EsperarPorDispositivoListo(50)
                End If
                Return ret
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Any exception from the ping counts as "not ready". Elapsed time is checked only after a
        ''' failure, before the 5-second sleep. With 50, failures at about 0, 5 … 50 s keep waiting;
        ''' the attempt near 55 s exceeds 50 and throws, so the real wait can pass the limit by one
        ''' interval plus the ping's own time.
        ''' </summary>
        Private Sub EsperarPorDispositivoListo(ByVal SegundosMaxEsperaPosReinicie As Integer)

            Dim bolListo As Boolean = False
            Dim fecInicial As Date = Date.Now

            While Not bolListo
                Try
                    EnviarPingAlPOS()
                    bolListo = True
                Catch ex As Exception
                    Dim fecActual As Date = Date.Now
                    If (fecActual - fecInicial).TotalSeconds > SegundosMaxEsperaPosReinicie Then
                        Throw New Exception("DISPOSITIVO NO ESTA LISTO PARA OPERAR DESPUES DE " & SegundosMaxEsperaPosReinicie & " SEGUNDOS. ERROR CAPTURADO=(" & ex.Message & ")")
                    End If

                    'Funcion de espera de 5 segundos
                    Threading.Thread.Sleep(5000)

                End Try
            End While

        End Sub

        ''' <summary>
        ''' Sends the cancel without a ping first.
        ''' </summary>
        Public Function CancelarOperacion() As Boolean
            Try
                Return _objPOS.CancelarOperacion()
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#Region " Funciones para la Actualizacion de la Aplicacion "

        ''' <summary>
        ''' Describes one update zip found by ObtenerListaActualizacionesOrdenadas. CompareTo
        ''' compares Version as text; with the six-character digit strings EsActualizacion produces,
        ''' text order matches numeric order. The list sort orders by Version directly and does not
        ''' call this method.
        ''' </summary>
        Public Class PaqueteActualizacion
            Implements IComparable

            ''' <summary>
            ''' Fichero is the zip; Version is its six-character id; Parche is True for the
            ''' 20-character name form, and only those files are deleted after a successful install.
            ''' </summary>
            Property Fichero As IO.FileInfo
            Property Version As String
            Property Parche As Boolean

            Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
                Dim Otro As PaqueteActualizacion = obj
                Return String.Compare(Me.Version, Otro.Version)
            End Function

        End Class


        ''' <summary>
        ''' Waits up to 90 seconds for the device, reads its app version, then installs every newer
        ''' signed package from Ruta in ascending order. Returns True also when no package
        ''' qualifies. A failure mid-way throws, leaving the packages already installed in place and
        ''' their patch files already deleted.
        ''' </summary>
        Public Function ActualizarAplicacion(ByVal Ruta As String) As Boolean

            Try
                ''1. Establecer Conexion con VPOS
                Dim vSO As String = String.Empty
                Dim vApp As String = String.Empty
                Dim vSN As String = String.Empty
                Dim vDispositivo As String = String.Empty
                Dim bolListo As Boolean = False

                Dim fecInicial As Date = Date.Now
                Dim SegundosMaxEsperaPosReinicie As Integer = 90
                ' Same polling as EsperarPorDispositivoListo: 5-second retries, with the 90-second
                ' limit checked only after a failed ping.
                While Not bolListo
                    Try
                        EnviarPingAlPOS()
                        bolListo = True
                    Catch ex As Exception

                        Dim fecActual As Date = Date.Now
                        If (fecActual - fecInicial).TotalSeconds > SegundosMaxEsperaPosReinicie Then
                            Throw New Exception("DISPOSITIVO NO CONECTADO (" & ex.Message & ")")
                        End If

                        'Funcion de espera de 5 segundos
                        Threading.Thread.Sleep(5000)

                    End Try
                End While

                ''2. Obtener la version actual del dispositivo
                If Not Me.GetVersiones(vSO, vApp, vSN, vDispositivo) Then
                    Throw New Exception("NO SE PUEDE OBTENER LA VERSION DE LA APLICACION EN EL DISPOSITIVO")
                End If

                ''3. Recuperar la lista de paquetes actualización mayores a la version actual

                'normalizo la version
                vApp = vApp.Replace(".", "")

                ' Dots are stripped from the reported version before this call, e.g. "01.02.03"
                ' becomes "010203", which is later compared to file versions with CInt. A version
                ' that is still non-numeric makes that CInt throw, but only once a file name
                ' passes EsActualizacion.
                Dim lista As List(Of PaqueteActualizacion) = Me.ObtenerListaActualizacionesOrdenadas(Ruta, vApp)

                ' LINQ Order By is stable, so a full package and a patch with the same version
                ' keep the order in which GetFiles returned them.
                For Each pkt As PaqueteActualizacion In lista 'orden ascendente

                    Dim VersionPosRESULT As String = String.Empty

                    'Verificamos que el dispositivo POS este ON antes de lanzar la actualización
                    EnviarPingAlPOS()

                    ''4. Enviar el PAQUETE al POS para que lo cargue
                    _objPOS.DescargarActualizacion(pkt.Fichero.FullName)

                    ''5. Esperar el reinicio del POS
                    ''6. Esperar por las REQ que nos indiquen que el POS esta listo
                    If Not Me.EsperarPorActualizacionCompletada(pkt.Fichero.Length, VersionPosRESULT) Then
                        Throw New Exception("NO SE PUEDE OBTENER LA VERSION DE LA APLICACION EN EL DISPOSITIVO")
                    End If

                    ''7. Borrar el fichero y el sgn usados
                    If pkt.Parche Then
                        'Elimina fichero
                        My.Computer.FileSystem.DeleteFile(pkt.Fichero.FullName)


                        'Elimina la Firma
                        Dim nombresgn As String = pkt.Fichero.Name.Substring(0, pkt.Fichero.Name.IndexOf(pkt.Fichero.Extension))
                        ' The signature sits beside the zip with the same base name, e.g.
                        ' ABCDEF_000123_01.zip -> ABCDEF_000123_01.sgn. It is deleted only if
                        ' present.
                        Dim fullpathsgn As String = pkt.Fichero.DirectoryName & IO.Path.DirectorySeparatorChar & nombresgn & ".sgn"
                        If IO.File.Exists(fullpathsgn) Then
                            My.Computer.FileSystem.DeleteFile(fullpathsgn)
                        End If

                    End If
                Next

                Return True

            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Sleeps one minute per megabyte, at least one minute. A 2,621,440-byte (2.5 MB) file
        ''' gives 150000 ms; a 300 KB file gives about 17578, raised to 60000. Above about 35,791 MB
        ''' the Integer conversion overflows and throws. Then polls GetVersiones, which also pings,
        ''' every 30 seconds. The 600-second limit counts from entry and includes the first sleep.
        ''' </summary>
        Private Function EsperarPorActualizacionCompletada(ByVal LargoArchivo As Long, ByRef VersionPos As String) As Boolean

            Dim fecInicial As Date = Date.Now

            'Se calcula el tiempo
            Dim milisEspera As Integer = (LargoArchivo / 1024 / 1024) * 60000
            If milisEspera < 60000 Then
                milisEspera = 60000
            End If
            'esperar 1 minuto por cada megabyte de archivo
            Threading.Thread.Sleep(milisEspera)

            ' En el ciclo, bolListo determina el tiempo maximo a esperar por la finalización del proceso
            Dim bolListo As Boolean = False

            ' At least one attempt always runs. For a 12 MB file the first sleep is 720 s, already
            ' past the limit, so a single failed attempt plus its 30-second sleep ends the loop
            ' with False.
            While Not bolListo

                Try

                    '5. Preguntar por la VERSION DE APP
                    Dim vSO As String = String.Empty
                    Dim vApp As String = String.Empty
                    Dim vSN As String = String.Empty
                    Dim vDispositivo As String = String.Empty
                    Me.GetVersiones(vSO, vApp, vSN, vDispositivo)
                    bolListo = True
                    ' Set only on success; on timeout VersionPos keeps whatever the caller passed
                    ' in.
                    VersionPos = vApp

                Catch ex As Exception

                    'Funcion de espera de 30 segundos
                    Threading.Thread.Sleep(30000)

                End Try

                ' CONDICIONES DE ERROR
                Try

                    '2.1 Fin del Proceso por TIMEOUT (10 minutos desde el inicio)
                    Dim fecActual As Date = Date.Now
                    ' DateDiff counts whole elapsed seconds, so exit happens on the first check
                    ' after 601 seconds.
                    If DateDiff(DateInterval.Second, fecInicial, fecActual) > 600 Then
                        Exit While
                    End If

                Catch ex As Exception
                    'Funcion de espera de 1 segundo
                    Threading.Thread.Sleep(1000)
                End Try

            End While

            Return bolListo

        End Function

        ''' <summary>
        ''' Accepts only names of length 17 or 20 ending in .zip (any case), with '_' at index 6
        ''' and, for length 20, also at index 13; the six characters at indexes 7 to 12 must be
        ''' numeric. "ABCDEF_000123.zip" gives updVer "000123", not a patch. "ABCDEF_000123_01.zip"
        ''' gives the same version, marked as a patch.
        ''' </summary>
        Private Function EsActualizacion(ByVal file As IO.FileInfo, ByRef updVer As String, ByRef updEsParche As Boolean) As Boolean

            'Convenio para nombres
            'XXXXXX_999999.zip (17 caracteres)
            'XXXXXX_999999_XX.zip (20 caracteres, parche)
            '"_" Separador
            '999999  id version app

            Dim NombreArchivoBase As String = file.Name
            ' These outputs can be left changed even when the function returns False, e.g. a
            ' 20-character name with a non-numeric version sets updEsParche True; callers read
            ' them only after True.
            updEsParche = False
            updVer = "0"

            'Verifica que el nombre tenga 17 o 20 caracteres
            'Verifica que en la posicion 6 haya una _
            If (((NombreArchivoBase.Count = 17 OrElse NombreArchivoBase.Count = 20) AndAlso IO.Path.GetExtension(file.FullName).ToLower = ".zip") AndAlso NombreArchivoBase(6) = "_") Then
                ' Stops a 20-character name with no second separator from being taken as a patch.
                If NombreArchivoBase.Count = 20 AndAlso NombreArchivoBase(13) <> "_" Then
                    Return False
                End If

                If NombreArchivoBase.Count = 20 Then updEsParche = True

                updVer = NombreArchivoBase.Substring(7, 6)
                If IsNumeric(updVer) Then
                    Return True
                End If
            End If

            Return False

        End Function

        ''' <summary>
        ''' A file is kept only if its version is newer than the device's, or equal and a patch, and
        ''' its signature checks out. With device "000120": 000119 is skipped, a 000120 full package
        ''' is skipped, and a 000120 patch and 000121 are kept. GetFiles throws if Ruta does not
        ''' exist.
        ''' </summary>
        Private Function ObtenerListaActualizacionesOrdenadas(ByVal Ruta As String, ByVal VersionActual As String) As List(Of PaqueteActualizacion)

            Dim updfile As IO.FileInfo = Nothing

            Dim versionP As String = String.Empty
            Dim EsParche As Boolean = False

            Dim dirInfo As New IO.DirectoryInfo(Ruta)

            Dim lista As New List(Of PaqueteActualizacion)
            For Each file As IO.FileInfo In dirInfo.GetFiles()

                Dim updVer As String = String.Empty
                Dim updEsParche As Boolean = False

                'determinar si es actualizacion
                If EsActualizacion(file, updVer, updEsParche) Then
                    'determinar si es mayor que la vactual
                    If CInt(updVer) > CInt(VersionActual) OrElse (CInt(updVer) = CInt(VersionActual) AndAlso updEsParche = True) Then
                        'determinar si esta firmada
                        If ValidaFirmaActualizacion(file) Then
                            'agregar a la lista
                            Dim paquete As New PaqueteActualizacion With {.Fichero = file, .Version = updVer, .Parche = updEsParche}
                            lista.Add(paquete)
                        End If
                    End If
                End If
            Next
            ' ordenar de menor a mayor
            lista = (From x In lista Order By x.Version Ascending).ToList 'orden ascendente

            Return lista

        End Function

        ''' <summary>
        ''' A missing public-key file throws and aborts the update. A missing .sgn only returns
        ''' False, so that package is silently skipped. The .sgn file's whole text is passed as the
        ''' signature.
        ''' </summary>
        Private Function ValidaFirmaActualizacion(ByVal file As IO.FileInfo) As Boolean

            Dim nombresgn As String = file.Name.Substring(0, file.Name.IndexOf(file.Extension))


            Dim llavepublica As String = Core.Configuracion.ObtenerPublicKey()

            If Not IO.File.Exists(llavepublica) Then
                Throw New Exception("ERROR VALIDANDO ARCHIVO DE ACTUALIZACION, LLAVE PUBLICA NO EXISTE")
            End If

            Dim fullpathsgn As String = file.DirectoryName & IO.Path.DirectorySeparatorChar & nombresgn & ".sgn"
            If Not IO.File.Exists(fullpathsgn) Then
                Return False
            End If

            Dim firma As String = IO.File.ReadAllText(fullpathsgn)

            Dim miFirma As New Common.Cryptography.CifradoRSA
            Dim valido As Boolean = miFirma.VerifyFile(file.FullName, firma, llavepublica, True)

            Return valido

        End Function

#End Region

#Region " Funciones para Ingresar Datos "


        ''' <summary>
        ''' All data-entry wrappers below follow one pattern: ping, delegate, and return the
        ''' device's Boolean, with the entered value in the ByRef argument. A failing ping stops the
        ''' prompt from being shown.
        ''' </summary>
        Public Function IngresarDatosAlfanumerico(ByVal Titulo As String, _
                                                  ByVal Descripcion As String, _
                                                  ByVal SegEspera As Integer, _
                                                  ByVal LargoMin As Integer, _
                                                  ByVal LargoMax As Integer, _
                                                  ByRef TextoIng As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.IngresarDatosAlfanumerico(Titulo, Descripcion, SegEspera, LargoMin, LargoMax, TextoIng)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function IngresarDatosNumerico(ByVal Titulo As String, _
                                              ByVal Descripcion As String, _
                                              ByVal SegEspera As Integer, _
                                              ByVal LargoMin As Integer, _
                                              ByVal LargoMax As Integer, _
                                              ByRef NumeroIng As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.IngresarDatosNumerico(Titulo, Descripcion, SegEspera, LargoMin, LargoMax, NumeroIng)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function IngresarDatosFecha(ByVal Titulo As String, _
                                   ByVal Descripcion As String, _
                                   ByVal SegEspera As Integer, _
                                   ByVal FechaMin As Date, _
                                   ByVal FechaMax As Date, _
                                   ByRef FechaIng As Date) As Boolean

            Try
                EnviarPingAlPOS()
                Return _objPOS.IngresarDatosFecha(Titulo, Descripcion, SegEspera, FechaMin, FechaMax, FechaIng)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Delegates to the device's IngresarDatosConfirmacion; respuesta is filled by the device.
        ''' </summary>
        Public Function IngresarConfirmacion(ByVal titulo As String, _
                                              ByVal descripcion As String, _
                                              ByVal segEspera As Integer, _
                                              ByRef respuesta As Integer) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.IngresarDatosConfirmacion(titulo, descripcion, segEspera, respuesta)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Pings first like the other prompts; CantidadBeep, TimeoutSeg and NomImagen pass through
        ''' unchanged.
        ''' </summary>
        Public Function IngresarEncuesta(ByVal Titulo As String, _
                                         ByVal Descripcion As String, _
                                         ByVal CantidadBeep As Integer, _
                                         ByVal TimeoutSeg As Integer, _
                                         ByVal NomImagen As String, _
                                         ByRef Resultado As Integer) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.IngresarEncuesta(Titulo, Descripcion, CantidadBeep, TimeoutSeg, NomImagen, Resultado)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Fetches one part per call, with CantPartes returned as a string. Because each call pings
        ''' first, reading N parts sends N pings.
        ''' </summary>
        Public Function CedulaLeerFotoParte(ByVal NroParte As Integer, _
                                ByRef CantPartes As String, _
                                ByRef DatoParte As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.CedulaLeerFotoParte(NroParte, CantPartes, DatoParte)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The image text is passed to the device as received; this wrapper does not check it.
        ''' </summary>
        Public Function DescargarImagen(ByVal NomImagen As String, _
                                        ByVal ImagenBase64 As String, _
                                        ByRef Resultado As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.DescargarImagen(NomImagen, ImagenBase64, Resultado)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Does not ping before delegating, unlike the data-entry and card-reading wrappers.
        ''' </summary>
        Public Function ActivarBridge() As Boolean
            Try
                Return _objPOS.ActivarBridge()
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Also skips the ping; Version is filled by the device object.
        ''' </summary>
        Public Function VersionBridge(ByRef Version As String) As Boolean
            Try
                Return _objPOS.VersionBridge(Version)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The card-reading wrappers from here on all ping first and return the device's text in
        ''' Resultado.
        ''' </summary>
        Public Function CedulaLeerDatosBiograficos(ByRef Resultado As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.CedulaLeerDatosBiograficos(Resultado)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function CedulaLiberar(ByRef Resultado As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.CedulaLiberar(Resultado)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function CedulaLeerMRZ(ByRef Resultado As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.CedulaLeerMRZ(Resultado)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function CedulaLeerNroDoc(ByRef Resultado As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.CedulaLeerNroDoc(Resultado)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Part-by-part like CedulaLeerFotoParte, with one ping per part read.
        ''' </summary>
        Public Function CedulaLeerCertificadoParte(ByVal NroParte As Integer, _
                               ByRef CantPartes As String, _
                               ByRef DatoParte As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return Me._objPOS.CedulaLeerCertificadoParte(NroParte, CantPartes, DatoParte)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        Public Function CedulaMatchOnCard(ByVal CI As String, _
                              ByVal MinuciaHex As String, _
                              ByRef Resultado As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.CedulaMatchOnCard(CI, MinuciaHex, Resultado)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' All six values pass through unchanged; this wrapper adds only the ping and the exception
        ''' conversion.
        ''' </summary>
        Public Function CedulaFirmarHash(ByVal Mensaje As String, _
                                         ByVal ClaveId As String, _
                                         ByVal AlgoId As String, _
                                         ByVal Hash As String, _
                                         ByVal RecordarPin As Boolean, _
                                         ByRef Resultado As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.CedulaFirmarHash(Mensaje, ClaveId, AlgoId, Hash, RecordarPin, Resultado)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Passes the command and sequence value through and returns the device's outputs in
        ''' oSecCod and oSecPaq.
        ''' </summary>
        Public Function ProcesarComandoSTM(ByVal Comando As String, _
                                           ByVal SecPaq As String, _
                                           ByRef oSecCod As Integer, _
                                           ByRef oSecPaq As String) As Boolean
            Try
                EnviarPingAlPOS()
                Return _objPOS.ProcesarComandoSTM(Comando, SecPaq, oSecCod, oSecPaq)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region


#Region "Funciones para Leer Datos"

        ''' <summary>
        ''' Reads the card stripe into Banda, Track1 and Track2 after a ping.
        ''' </summary>
        Public Function LeerBanda(ByVal TipoEncPP As Integer, _
                                  ByVal NomCertificado As String, _
                                  ByVal SegEspera As Integer, _
                                  ByRef Banda As String, _
                                  ByRef Track1 As String, _
                                  ByRef Track2 As String) As Boolean

            Try
                EnviarPingAlPOS()
                ' The device call takes SegEspera before NomCertificado, the reverse of this
                ' method's own parameter order.
                Return _objPOS.LeerBanda(TipoEncPP, SegEspera, NomCertificado, Banda, Track1, Track2)
            Catch ex As IPOS.PosException
                Throw New TransactApiException(ex.Message, ex.Codigo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

    End Class
End Namespace
