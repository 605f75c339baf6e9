Imports System.Net.Sockets
Imports System.Text
Imports WelmeVo.Common.TCP.FormateadorMensajes

Namespace CnxPOSTCPDirecto

    ''' <summary>
    ''' Talks to the terminal over TCP: each message opens its own connection to IP:Puerto, goes
    ''' framed between SEPARADOR_INICIO and SEPARADOR_FIN (FMSeparaInicYSeparaFin) in code page
    ''' 1252, and waits at most SegundosTimeout seconds for the one framed reply. Because each
    ''' call has its own connection, a cancel sent from another object travels on a second
    ''' connection while the first one waits.
    ''' </summary>
    Public Class CnxTCPDirectoAlPOS
        Implements IConexionPOS.IConexionPOS

        Public Const SEPARADOR_INICIO As String = ChrW(2)
        Public Const SEPARADOR_FIN As String = ChrW(3)

        Protected _EmpCod As String
        Protected _TermCod As String
        Private _IP As String
        Private _Puerto As Integer
        Private _SegundosTimeout As Integer
        Private _PermiteCancelar As Integer

        Public WriteOnly Property EmpCod() As String Implements IConexionPOS.IConexionPOS.EmpCod
            Set(ByVal value As String)
                _EmpCod = value
            End Set
        End Property

        Public WriteOnly Property TermCod() As String Implements IConexionPOS.IConexionPOS.TermCod
            Set(ByVal value As String)
                _TermCod = value
            End Set
        End Property

        Public WriteOnly Property IP() As String Implements IConexionPOS.IConexionPOS.IP
            Set(ByVal value As String)
                _IP = value
            End Set
        End Property

        Public WriteOnly Property Puerto() As Integer Implements IConexionPOS.IConexionPOS.Puerto
            Set(ByVal value As Integer)
                _Puerto = value
            End Set
        End Property

        Public WriteOnly Property SegundosTimeout() As Integer Implements IConexionPOS.IConexionPOS.SegundosTimeout
            Set(ByVal value As Integer)
                _SegundosTimeout = value
            End Set
        End Property

        Public WriteOnly Property PermiteCancelar() As Integer Implements IConexionPOS.IConexionPOS.PermiteCancelar
            Set(ByVal value As Integer)
                _PermiteCancelar = value
            End Set
        End Property

        ''' <summary>
        ''' Throws when the connection is refused, when no whole reply arrives within
        ''' SegundosTimeout seconds (0 or less waits without limit) or when the terminal closes
        ''' the connection first.
        ''' </summary>
        Public Function EnviarDatosAlPOS(ByVal strMensaje As String) As String Implements IConexionPOS.IConexionPOS.EnviarDatosAlPOS
            Dim Codificacion As Encoding = Encoding.GetEncoding(1252)
            Dim Formateador As New FMSeparaInicYSeparaFin(SEPARADOR_INICIO, SEPARADOR_FIN)
            Dim Limite As DateTime = If(_SegundosTimeout > 0, DateTime.Now.AddSeconds(_SegundosTimeout), DateTime.MaxValue)

            Using Cliente As New TcpClient()
                Conectar(Cliente, Limite)
                Dim Flujo As NetworkStream = Cliente.GetStream()
                Dim Datos() As Byte = Codificacion.GetBytes(Formateador.ParsingDatosAEnviar(ArmarMensaje(strMensaje)))
                Flujo.Write(Datos, 0, Datos.Length)

                ' Reads until the end separator arrives, then unframes the whole reply at once.
                ' Blocking reads with a timeout need no pool thread, which Mono may be slow to
                ' give while other work holds its threads.
                Dim Recibido As New StringBuilder()
                Dim Buffer(65535) As Byte
                Do While Recibido.ToString().IndexOf(SEPARADOR_FIN) = -1
                    Dim Espera As Integer = MilisegundosHasta(Limite)
                    If Espera = 0 Then Throw New TimeoutException("TIMEOUT ESPERANDO RESPUESTA DEL POS")
                    Flujo.ReadTimeout = Espera
                    Dim Leidos As Integer
                    Try
                        Leidos = Flujo.Read(Buffer, 0, Buffer.Length)
                    Catch ex As IO.IOException When TypeOf ex.InnerException Is SocketException AndAlso
                        {SocketError.TimedOut, SocketError.WouldBlock}.Contains(CType(ex.InnerException, SocketException).SocketErrorCode)
                        ' Mono reports an expired receive timeout as WouldBlock.
                        Throw New TimeoutException("TIMEOUT ESPERANDO RESPUESTA DEL POS")
                    End Try
                    If Leidos = 0 Then Throw New Exception("EL POS CERRO LA CONEXION SIN RESPONDER")
                    Recibido.Append(Codificacion.GetString(Buffer, 0, Leidos))
                Loop
                Return Formateador.UnParsingDatosRecibidos(Recibido.ToString())(0)
            End Using
        End Function

        ''' <summary>
        ''' Connects on a thread of its own, waiting for it until Limite; a refused connection
        ''' throws its own SocketException.
        ''' </summary>
        Private Sub Conectar(ByVal Cliente As TcpClient, ByVal Limite As DateTime)
            Dim Fallo As Exception = Nothing
            Dim Conexion As New Threading.Thread(Sub()
                                                     Try
                                                         Cliente.Connect(_IP, _Puerto)
                                                     Catch ex As Exception
                                                         Fallo = ex
                                                     End Try
                                                 End Sub) With {.IsBackground = True}
            Conexion.Start()
            If Not Conexion.Join(MilisegundosHasta(Limite)) Then
                Cliente.Close()
                Throw New TimeoutException("TIMEOUT AL CONECTAR CON EL POS " & _IP & ":" & _Puerto)
            End If
            If Fallo IsNot Nothing Then Throw Fallo
        End Sub

        ''' <summary>
        ''' What travels to the terminal; the bridge connection adds the terminal's address.
        ''' </summary>
        Protected Overridable Function ArmarMensaje(ByVal strMensaje As String) As String
            Return strMensaje
        End Function

        Private Shared Function MilisegundosHasta(ByVal Limite As DateTime) As Integer
            If Limite = DateTime.MaxValue Then Return Threading.Timeout.Infinite
            Return CInt(Math.Max(0, (Limite - DateTime.Now).TotalMilliseconds))
        End Function

        Public Overridable Function TipoConexion() As IConexionPOS.IConexionPOS.TipoCnxPOS Implements IConexionPOS.IConexionPOS.TipoConexion
            Return IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_TCPDIRECTO
        End Function

    End Class

End Namespace
