' STAND-IN: the USB part of the bridge host program (not part of the product). The bridge serves
' the terminals plugged in by USB; this one hosts a single terminal stand-in and reaches it in
' process.
Imports WelmeVo.API.NET.CnxPOSBridgeUSB

''' <summary>
''' Accepts the API's connections on 127.0.0.1 as the terminal stand-in does (one framed request a
''' connection). Each request is "EmpCod|TermCod|" + the terminal's frame, as CnxConBridgeUSB sends
''' it: a frame for the hosted terminal goes to it and its reply comes back; any other address gets
''' ERRRSP.
''' </summary>
Public Class ServidorBridgeUSB
    Private ReadOnly _Servidor As Terminal.ServidorTCP
    Private ReadOnly _EmpCod As String
    Private ReadOnly _TermCod As String
    Private ReadOnly _Terminal As Terminal.Terminal

    Public Sub New(ByVal Puerto As Integer, ByVal EmpCod As String, ByVal TermCod As String, ByVal TerminalConectado As Terminal.Terminal)
        _EmpCod = EmpCod
        _TermCod = TermCod
        _Terminal = TerminalConectado
        _Servidor = New Terminal.ServidorTCP(Puerto, AddressOf Responder)
    End Sub

    Public ReadOnly Property Puerto As Integer
        Get
            Return _Servidor.Puerto
        End Get
    End Property

    Public Sub Iniciar()
        _Servidor.Iniciar()
    End Sub

    Public Sub Detener()
        _Servidor.Detener()
    End Sub

    Private Function Responder(ByVal Mensaje As String) As String
        Dim Partes() As String = Mensaje.Split({CnxConBridgeUSB.SEPARADOR_DIRECCION}, 3, StringSplitOptions.None)
        If Partes.Length < 3 OrElse Partes(0) <> _EmpCod OrElse Partes(1) <> _TermCod Then
            Return Terminal.Trama.ArmarError(0, "TERMINAL " & Partes(0) & "/" & If(Partes.Length > 1, Partes(1), "") & " NO CONECTADO AL BRIDGE")
        End If
        Return _Terminal.Responder(Partes(2))
    End Function
End Class
