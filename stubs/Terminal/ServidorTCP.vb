' STAND-IN: part of the terminal stand-in (not the product). Accepts the API's connections on
' 127.0.0.1 the way CnxTCPDirectoAlPOS reaches the terminal.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports WelmeVo.API.NET.CnxPOSTCPDirecto
Imports WelmeVo.Common.TCP.FormateadorMensajes

''' <summary>
''' One framed request a connection, one framed reply, then the connection closes. Each
''' connection is served on its own thread, so a cancel can arrive while a prompt waits.
''' </summary>
Public Class ServidorTCP
    Private ReadOnly _Escucha As TcpListener
    Private ReadOnly _Responder As Func(Of String, String)
    Private _Activo As Boolean

    Public Sub New(ByVal Puerto As Integer, ByVal Responder As Func(Of String, String))
        _Escucha = New TcpListener(IPAddress.Loopback, Puerto)
        _Responder = Responder
    End Sub

    Public ReadOnly Property Puerto As Integer
        Get
            Return CType(_Escucha.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Iniciar()
        _Escucha.Start()
        _Activo = True
        Dim Hilo As New Thread(AddressOf Aceptar) With {.IsBackground = True}
        Hilo.Start()
    End Sub

    Public Sub Detener()
        _Activo = False
        _Escucha.Stop()
    End Sub

    Private Sub Aceptar()
        Do While _Activo
            Try
                Dim Cliente As TcpClient = _Escucha.AcceptTcpClient()
                Dim Hilo As New Thread(Sub() Atender(Cliente)) With {.IsBackground = True}
                Hilo.Start()
            Catch ex As SocketException
                ' Detener closed the listener.
            Catch ex As ObjectDisposedException
            End Try
        Loop
    End Sub

    Private Sub Atender(ByVal Cliente As TcpClient)
        Dim Codificacion As Encoding = Encoding.GetEncoding(1252)
        Dim Formateador As New FMSeparaInicYSeparaFin(CnxTCPDirectoAlPOS.SEPARADOR_INICIO, CnxTCPDirectoAlPOS.SEPARADOR_FIN)
        Try
            Using Cliente
                Dim Flujo As NetworkStream = Cliente.GetStream()
                Dim Recibido As New StringBuilder()
                Dim Buffer(65535) As Byte
                Do While Recibido.ToString().IndexOf(CnxTCPDirectoAlPOS.SEPARADOR_FIN) = -1
                    Dim Leidos As Integer = Flujo.Read(Buffer, 0, Buffer.Length)
                    If Leidos = 0 Then Return
                    Recibido.Append(Codificacion.GetString(Buffer, 0, Leidos))
                Loop
                Dim Respuesta As String = _Responder(Formateador.UnParsingDatosRecibidos(Recibido.ToString())(0))
                If Respuesta Is Nothing Then Return
                Dim Datos() As Byte = Codificacion.GetBytes(Formateador.ParsingDatosAEnviar(Respuesta))
                Flujo.Write(Datos, 0, Datos.Length)
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("TERMINAL: " & ex.Message)
        End Try
    End Sub
End Class
