' Contract for a bridge service between the host and POS terminals. Iniciar and Detener start and
' stop it, and SetearConfiguracion supplies encryption type, timeouts, broadcast ports and print
' defaults. EnviarDatosAlPOS sends a string to the terminal identified by EmpCod and TermCod, with
' a timeout, and returns a string. Terminal and proxy connection changes arrive as events.
Imports WelmeVo.API.NET
Namespace Global.WelmeVo.BridgeUSB.NET.Interface.IBridgeUSB
Public Interface IBridgeUSB

    Event PosConectado(ByVal Emp As String, ByVal Trm As String, ByVal Modelo As String, ByVal NroSerie As String)
    Event POSDesconectado(ByVal Emp As String, ByVal Trm As String, ByVal Modelo As String, ByVal NroSerie As String)
    Event ProxyEstadoConexion(ByVal Estado As String, ByVal IpServer As String, ByVal Puerto As String)
    Event SolicitarProxyEstadoConexion()

    Property PuertoBridge As Integer
    ''' <summary>
    ''' The print defaults can be written one by one here or all at once through
    ''' SetearConfiguracion.
    ''' </summary>
    WriteOnly Property ImpresoraPorDefecto As String
    WriteOnly Property TipoImpresoraPorDefecto As Integer
    WriteOnly Property CantidadCopiasPorDefecto As Integer

    Sub Iniciar()
    Sub Detener()
    Sub IniciarCnxConProxy(ByVal DireccionProxy As String, ByVal PuertoProxy As Integer)
    Sub SetearConfiguracion(ByVal TipoEncriptacionSwitch As Integer, _
                            ByVal SegsTimeoutCnxSwitch As Integer, _
                            ByVal SegsTimeoutCnxPOS As Integer, _
                            ByVal ListaPuertosPOSParaBroadcast As List(Of Short),
                            ByVal ImpresoraPorDefecto As String, ByVal TipoImpresoraPorDefecto As Integer, _
                            ByVal CantidadCopiasPorDefecto As Integer)
    Function EnviarDatosAlPOS(ByVal EmpCod As String, ByVal TermCod As String, ByVal strDatosAEnviarAlPOS As String, ByVal Timeout As Integer) As String
    Function ListaDePOSConectados() As DataTable

    Sub ActualizarEstadoProxy()

End Interface
End Namespace
