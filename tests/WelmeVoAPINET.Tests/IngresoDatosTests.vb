Imports WelmeVo.API.NET.Operaciones

''' <summary>
''' The data entry and stripe jobs of the Operaciones facade, with the customer's lines fed to the
''' terminal stand-in's keypad.
''' </summary>
Public Class IngresoDatosTests
    Implements IClassFixture(Of TerminalTCP)

    Private ReadOnly _Cnx As TerminalTCP

    Public Sub New(ByVal Cnx As TerminalTCP)
        _Cnx = Cnx
        ' The terminal's screen output is thrown away.
        _Cnx.Terminal.Pantalla = IO.TextWriter.Null
    End Sub

    Private Sub Teclear(ByVal Linea As String)
        ' Each call replaces the keypad with one line ending in a line feed. That line is the
        ' customer's answer to the next request.
        _Cnx.Terminal.Teclado = New IO.StringReader(Linea & vbLf)
    End Sub

    <Fact>
    Public Sub PedirAlfanumericoDevuelveLoTecleado()
        Dim Texto As String = ""
        Teclear("ABC 123")
        Assert.True(_Cnx.Api.PedirAlfanumerico("NOMBRE", "INGRESE SU NOMBRE", 10, 1, 20, Texto), _Cnx.Api.MensajeError)
        Assert.Equal("ABC 123", Texto)
    End Sub

    <Fact>
    Public Sub PedirNumeroDevuelveLosDigitosTecleados()
        Dim Numero As String = ""
        Teclear("00420")
        Assert.True(_Cnx.Api.PedirNumero("DOCUMENTO", "INGRESE SU NUMERO", 10, 1, 8, Numero), _Cnx.Api.MensajeError)
        Assert.Equal("00420", Numero)
    End Sub

    <Fact>
    Public Sub PedirFechaDevuelveLaFechaTecleada()
        Dim Fecha As Date
        Teclear("25122023")
        ' "25122023" typed for DDMMAAAA is 25 December 2023, which lies inside the 1900 to 2030
        ' bounds. The literal #12/25/2023# is month-first.
        Assert.True(_Cnx.Api.PedirFecha("NACIMIENTO", "DDMMAAAA", 10, #1/1/1900#, #12/31/2030#, Fecha), _Cnx.Api.MensajeError)
        Assert.Equal(#12/25/2023#, Fecha)
    End Sub

    <Fact>
    Public Sub PedirConfirmacionDevuelveLaRespuesta()
        Dim Respuesta As Integer = -1
        Teclear("1")
        Assert.True(_Cnx.Api.PedirConfirmacion("CONFIRMA", "MONTO 100", 10, Respuesta), _Cnx.Api.MensajeError)
        Assert.Equal(1, Respuesta)
    End Sub

    <Fact>
    Public Sub ConsultarSatisfaccionDevuelveLaOpinion()
        Dim Resultado As ITransActAPI_Operaciones_v400.PinPadResultadoEncuesta
        Teclear("2")
        ' The key "2" comes back as ppRespRegular.
        Assert.True(_Cnx.Api.ConsultarSatisfaccion(1, 10, Resultado), _Cnx.Api.MensajeError)
        Assert.Equal(ITransActAPI_Operaciones_v400.PinPadResultadoEncuesta.ppRespRegular, Resultado)
    End Sub

    <Fact>
    Public Sub LeerBandaLlenaElDatoBandaDelLlamador()
        Dim Dato As ITransActAPI_Operaciones_v400.IDatoBanda = New TransActAPI_Operaciones_v400.DatoBanda()
        ' Track 1 is what lies between "%" and "?", and track 2 what lies between ";" and "?".
        ' Banda is asserted to be the first six digits of the card number, 450979.
        Teclear("%B4509790112684851^PEREZ/JUAN^2812101000?;4509790112684851=28121010000000000?")
        Assert.True(_Cnx.Api.LeerBanda(Dato), _Cnx.Api.MensajeError)
        Assert.Equal({"450979", "B4509790112684851^PEREZ/JUAN^2812101000", "4509790112684851=28121010000000000"}, {Dato.Banda, Dato.Track1, Dato.Track2})
    End Sub

    <Fact>
    Public Sub LineaVaciaCancelaElPedido()
        Dim Texto As String = "ANTES"
        ' An empty line cancels the request. Code 3 and "OPERACION CANCELADA" are reported, and
        ' the caller's variable keeps "ANTES".
        Teclear("")
        Assert.False(_Cnx.Api.PedirAlfanumerico("NOMBRE", "", 10, 1, 20, Texto))
        Assert.Equal({"3", "OPERACION CANCELADA"}, {CStr(_Cnx.Api.CodigoError()), _Cnx.Api.MensajeError()})
        Assert.Equal("ANTES", Texto)
    End Sub

    <Fact>
    Public Sub CancelarOperacionTerminaElPedidoEnEspera()
        ' A terminal of its own, because its keypad blocks. Using disposes in reverse order, so
        ' the keypad is released before the terminal is closed.
        Using Cnx As New TerminalTCP(), Teclado As New TecladoSinTeclas()
            Cnx.Terminal.Pantalla = IO.TextWriter.Null
            Cnx.Terminal.Teclado = Teclado
            Dim Numero As String = ""
            ' Run on the thread pool because PedirNumero does not return until the keypad answers
            ' or the request is cancelled.
            Dim Pedido = Threading.Tasks.Task.Run(Function() Cnx.Api.PedirNumero("DOCUMENTO", "", 10, 1, 8, Numero))
            Assert.True(Teclado.Leyendo.WaitOne(5000))

            ' The cancel comes from another object, on a connection of its own.
            Dim Otra As New TransActAPI_Operaciones_v400()
            With Otra.Configuracion
                .TipoCnxPOS = 0
                .DireccionPOS = "127.0.0.1"
                .PuertoPOS = Cnx.Servidor.Puerto
                .EmpCod = "EMP1"
            End With
            Otra.CancelarOperacion()

            ' Result blocks until PedirNumero has returned.
            Assert.False(Pedido.Result)
            Assert.Equal("OPERACION CANCELADA", Cnx.Api.MensajeError())
        End Using
    End Sub

    ''' <summary>
    ''' A keypad nobody types on: ReadLine tells that it started and waits until the test ends.
    ''' </summary>
    Friend Class TecladoSinTeclas
        Inherits IO.TextReader

        ''' <summary>
        ''' Set by the first ReadLine and never reset.
        ''' </summary>
        Public ReadOnly Leyendo As New Threading.ManualResetEvent(False)
        Private ReadOnly _Fin As New Threading.ManualResetEvent(False)

        Public Overrides Function ReadLine() As String
            Leyendo.Set()
            ' _Fin is set only in Dispose. Until then the read waits, and after it, it returns
            ' Nothing as the end of input.
            _Fin.WaitOne()
            Return Nothing
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Releases any ReadLine still waiting before the base reader is disposed.
            _Fin.Set()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Class
