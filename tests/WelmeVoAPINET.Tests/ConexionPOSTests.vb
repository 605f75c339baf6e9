''' <summary>
''' The TCP link's failures, as the facade reports them.
''' </summary>
Public Class ConexionPOSTests
    <Fact>
    Public Sub TerminalInalcanzableQuedaEnCodigoYMensajeError()
        Using Cnx As New TerminalTCP()
            Cnx.Servidor.Detener()
            ' ActivarBridge goes to the terminal without a ping, so the connection's own error shows.
            Assert.False(Cnx.Api.ActivarBridge())
            Assert.Equal(2, Cnx.Api.CodigoError())
            Assert.Equal(New System.Net.Sockets.SocketException(CInt(System.Net.Sockets.SocketError.ConnectionRefused)).Message, Cnx.Api.MensajeError())
            ' A data entry reports the same failure with the same code, not as a cancel.
            Dim Numero As String = ""
            Assert.False(Cnx.Api.PedirNumero("DOCUMENTO", "", 5, 1, 8, Numero))
            Assert.Equal(2, Cnx.Api.CodigoError())
        End Using
    End Sub

    <Fact>
    Public Sub LecturaQueTerminaConElInicioDelSiguienteNoRetieneElMensajeCompleto()
        Dim I As String = CnxPOSTCPDirecto.CnxTCPDirectoAlPOS.SEPARADOR_INICIO, F As String = CnxPOSTCPDirecto.CnxTCPDirectoAlPOS.SEPARADOR_FIN
        Dim Formateador As New WelmeVo.Common.TCP.FormateadorMensajes.FMSeparaInicYSeparaFin(I, F)
        Assert.Equal({"UNO"}, Formateador.UnParsingDatosRecibidos(I & "UNO" & F & I))
        Assert.Equal({"DOS"}, Formateador.UnParsingDatosRecibidos("DOS" & F))
    End Sub

    <Fact>
    Public Sub TerminalQueNoRespondeVenceElTimeout()
        Using Cnx As New TerminalTCP()
            ' Accepts the connection and never answers.
            Dim Mudo As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
            Mudo.Start()
            Cnx.Api.Configuracion.PuertoPOS = CType(Mudo.LocalEndpoint, System.Net.IPEndPoint).Port
            Dim vSO As String = "", vApp As String = "", SN As String = "", Dispositivo As String = ""
            Assert.False(Cnx.Api.GetVersiones(vSO, vApp, SN, Dispositivo))
            Mudo.Stop()
            Assert.Equal(2, Cnx.Api.CodigoError())
            Assert.Equal("POS NO ESTA LISTO - TIMEOUT ESPERANDO RESPUESTA DEL POS", Cnx.Api.MensajeError())
        End Using
    End Sub
End Class
