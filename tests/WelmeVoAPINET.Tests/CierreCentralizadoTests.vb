Imports System.Net
Imports System.Net.Sockets
Imports System.ServiceModel
Imports WelmeVo.API.NET.Tarjetas

''' <summary>
''' Centralized batch close through the Tarjetas facade: against the close concentrator stand-in,
''' and in emulation mode with no server.
''' </summary>
<Collection("Tarjetas")>
Public Class CierreCentralizadoTests
    Implements IClassFixture(Of ConcentradorLocal)

    Private ReadOnly _Api As New TransActAPI_Tarjetas_v400()

    Public Sub New(ByVal Servidor As ConcentradorLocal)
        _Api.Configuracion.ModoEmulacion = False
        _Api.Configuracion.URLConcentrador = Servidor.Url
        _Api.Configuracion.GUI.GUITipo = 9
        With _Api.CierreLote
            .EmpCod = "EMP1"
            .TermCod = "T0001"
            .PDVId = "PDV1"
            .ProcesadorId = 4
            .CierreCentralizado = True
        End With
    End Sub

    ''' <summary>
    ''' Closes, then queries the token the close returned: the query comes back finished.
    ''' </summary>
    Private Sub CerrarYConsultar()
        With _Api.CierreLote
            .ProcesarCierre()
            Dim Token As String = .Respuesta.TokenCierre
            Assert.False(String.IsNullOrEmpty(Token), .Respuesta.Estado)
            Assert.True(.ConsultarEstadoCierre(Token), .Respuesta.Estado)
            Assert.True(.Respuesta.Finalizado)
        End With
    End Sub

    <Fact>
    Public Sub CierreDevuelveTokenYSuConsultaTerminadaConLosDatosDelCierre()
        CerrarYConsultar()
        With _Api.CierreLote
            Assert.Equal("FINALIZADO", .Respuesta.Estado)
            Assert.Equal(4, .Respuesta.DatosCierre.Single().ProcesadorId)
            Assert.Contains(.Respuesta.Voucher, Function(Linea) Linea.Contains("CERRADO***"))
        End With
    End Sub

    <Fact>
    Public Sub TokenDesconocidoSeInforma()
        With _Api.CierreLote
            Assert.False(.ConsultarEstadoCierre("NOEXISTE"))
            Assert.Contains("DESCONOCIDO", .Respuesta.Estado)
        End With
    End Sub

    <Fact>
    Public Sub EnModoEmulacionCierraSinServidor()
        _Api.Configuracion.ModoEmulacion = True
        ' No address: the close could reach no server.
        _Api.Configuracion.URLConcentrador = ""
        CerrarYConsultar()
    End Sub
End Class

''' <summary>
''' The concentrator stand-in on a free port of 127.0.0.1, one for the class.
''' </summary>
Public Class ConcentradorLocal
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly _Host As ServiceHost

    Public Sub New()
        Dim Escucha As New TcpListener(IPAddress.Loopback, 0)
        Escucha.Start()
        Dim Puerto As Integer = CType(Escucha.LocalEndpoint, IPEndPoint).Port
        Escucha.Stop()
        Url = Concentrador.ServicioCierre.Url(Puerto)
        _Host = Concentrador.ServicioCierre.Iniciar(Puerto)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Host.Close()
    End Sub
End Class

''' <summary>
''' The card facade tests share the process-wide TransAct. They run one at a time, after the
''' others: under Mono the concentrator's WCF threads and the facade's waits hold up the thread
''' pool, and the terminal connections of the tests beside them (2 s pings) would time out.
''' </summary>
<CollectionDefinition("Tarjetas", DisableParallelization:=True)>
Public Class ColeccionTarjetas
End Class
