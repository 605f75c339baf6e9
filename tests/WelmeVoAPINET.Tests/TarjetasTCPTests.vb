Imports WelmeVo.API.NET.Tarjetas

''' <summary>
''' The card jobs of the Tarjetas facade over TCP direct against the terminal stand-in: the PIN
''' typed on its keypad, a cancel, a failing terminal, and a card command that the stand-in hands
''' to the product's emulator.
''' </summary>
<Collection("Tarjetas")>
Public Class TarjetasTCPTests
    Implements IDisposable

    Private Const TARJETA As String = "4509790112684851"
    Private ReadOnly _Cnx As New TerminalTCP()
    Private ReadOnly _Api As New TransActAPI_Tarjetas_v400()

    Public Sub New()
        _Cnx.Terminal.Pantalla = IO.TextWriter.Null
        With _Api.Configuracion
            .ModoEmulacion = False
            .POSTipoCnx = 0
            .POSDireccionIP = "127.0.0.1"
            .POSPuerto = _Cnx.Servidor.Puerto
            .POSSegsTimeout = 10
            .GUI.GUITipo = 9
            .Impresion.ImpresionTipo = 9
        End With
        With _Api.Transaccion
            .EmpCod = "EMP1"
            .TermCod = "T0001"
            .PDVId = "PDV1"
            .Extendida.PlanVentaId = 1
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Cnx.Dispose()
    End Sub

    Private Sub Teclear(ByVal ParamArray Lineas() As String)
        _Cnx.Terminal.Teclado = New IO.StringReader(String.Join(vbLf, Lineas) & vbLf)
    End Sub

    Private Function Respuesta() As String()
        With _Api.Transaccion.Respuesta
            Return {CStr(.Aprobada), .CodRespuesta, .MsgRespuesta.Trim()}
        End With
    End Function

    <Fact>
    Public Sub AsignarPinTomaElPinTecleado()
        _Cnx.Terminal.TarjetaNro = TARJETA
        Teclear("1234")
        Assert.True(_Api.Transaccion.AsignarPin(), _Api.Transaccion.Respuesta.MsgRespuesta)
        Assert.Equal({"True", "00", "PIN ASIGNADO"}, Respuesta())
        Assert.Equal(1, _Api.Transaccion.Respuesta.TransaccionId)
    End Sub

    <Fact>
    Public Sub CambiarPinPideElActualYRechazaUnoQueNoCoincide()
        _Cnx.Terminal.TarjetaNro = TARJETA
        Teclear("1234")
        Assert.True(_Api.Transaccion.AsignarPin())
        Teclear("1234", "5678")
        Assert.True(_Api.Transaccion.CambiarPin())
        Assert.Equal({"True", "00", "PIN CAMBIADO"}, Respuesta())
        ' The old PIN no longer matches, and the terminal does not ask for a new one.
        Teclear("1234")
        Assert.True(_Api.Transaccion.CambiarPin())
        Assert.Equal({"False", "55", "PIN INCORRECTO"}, Respuesta())
    End Sub

    <Fact>
    Public Sub CancelarOperacionTerminaElPedidoDePin()
        Using Teclado As New IngresoDatosTests.TecladoSinTeclas()
            _Cnx.Terminal.TarjetaNro = TARJETA
            _Cnx.Terminal.Teclado = Teclado
            Dim Pedido = Threading.Tasks.Task.Run(Function() _Api.Transaccion.AsignarPin())
            Assert.True(Teclado.Leyendo.WaitOne(5000))
            _Api.Transaccion.CancelarOperacion()
            Assert.False(Pedido.Result)
            Assert.Equal({"False", "TS", "OPERACION CANCELADA"}, Respuesta())
        End Using
    End Sub

    <Fact>
    Public Sub FallaDelTerminalQuedaEnLaRespuesta()
        ' No card presented: the terminal answers ERRRSP.
        Assert.False(_Api.Transaccion.AsignarPin())
        Assert.Equal({"False", "TS", "NO HAY TARJETA"}, Respuesta())
    End Sub

    <Fact>
    Public Sub CargarDatosTarjetaPasaPorElEmuladorDelTerminal()
        _Api.Transaccion.Operacion = "VTA"
        Assert.True(_Api.Transaccion.CargarDatosTarjeta(), _Api.Transaccion.Respuesta.MsgRespuesta)
        With _Api.Transaccion.DatosTarjeta
            Assert.Equal({"421300******6413", "DEB", "6413"}, {.TarjetaNro, .TarjetaTipo, .TarjetaUlt4})
        End With
    End Sub

    <Fact>
    Public Sub DispositivoReiniciarEsperaAQueElTerminalVuelva()
        Assert.True(_Api.Transaccion.DispositivoReiniciar(), _Api.Transaccion.Respuesta.MsgRespuesta)
        ' The terminal restarted and answers again.
        Assert.True(_Api.Transaccion.DispositivoEstado())
    End Sub
End Class
