Imports System.IO
Imports System.Windows.Forms
Imports WelmeVo.API.NET.Tarjetas
Imports WelmeVo.API.NET.WinFormsGUI

''' <summary>
''' The card jobs of the Tarjetas facade over TCP direct against the terminal stand-in, which
''' answers from each request and its own state: card data, sales and what follows them, the
''' close, reprint and the card reader, the PIN typed on its keypad, a cancel and a failing
''' terminal. Vouchers printed at the point of sale go to the print bridge stand-in.
''' </summary>
<Collection("Tarjetas")>
Public Class TarjetasTCPTests
    Implements IDisposable

    Private Const TARJETA As String = "4509790112684851"
    Private ReadOnly _Cnx As New TerminalTCP()
    Private ReadOnly _Carpeta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Started with port 0; the port it really listens on is read back from Puerto when a facade is
    ''' made to print.
    ''' </summary>
    Private ReadOnly _Impresora As New Bridge.ServidorImpresion(0, _Carpeta)
    Private ReadOnly _Api As TransActAPI_Tarjetas_v400

    Public Sub New()
        ' Terminal screen output is discarded; only replies matter in these tests.
        _Cnx.Terminal.Pantalla = IO.TextWriter.Null
        _Impresora.Iniciar()
        ' The shared facade that the tests drive directly; Vender and the confirm and close tests
        ' make new ones.
        _Api = Fachada()
        ' Set only on this facade; Fachada does not set it.
        _Api.Transaccion.Extendida.PlanVentaId = 1
    End Sub

    ''' <summary>
    ''' The terminal goes first, then the printer, and the folder last, once nothing writes to it
    ''' any more.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _Cnx.Dispose()
        _Impresora.Detener()
        Directory.Delete(_Carpeta, True)
    End Sub

    ''' <summary>
    ''' A facade set up for the terminal stand-in, with no GUI and no printing; each call on a
    ''' new one goes without the 2 s that a facade keeps between its calls.
    ''' </summary>
    Private Function Fachada() As TransActAPI_Tarjetas_v400
        Dim Api As New TransActAPI_Tarjetas_v400()
        With Api.Configuracion
            .ModoEmulacion = False
            .POSTipoCnx = 0
            .POSDireccionIP = "127.0.0.1"
            .POSPuerto = _Cnx.Servidor.Puerto
            .POSSegsTimeout = 10
            .GUI.GUITipo = 9
            .Impresion.ImpresionTipo = 9
        End With
        With Api.Transaccion
            .EmpCod = "EMP1"
            .TermCod = "T0001"
            .PDVId = "PDV1"
        End With
        ' Declared As Object because the three sub-facades differ in type; EmpCod and TermCod are
        ' then bound late, at run time.
        For Each Otro As Object In {Api.CierreLote, Api.Impresion, Api.LectorTarjeta}
            Otro.EmpCod = "EMP1"
            Otro.TermCod = "T0001"
        Next
        Return Api
    End Function

    ''' <summary>
    ''' Has the facade print at the point of sale, through the print bridge stand-in.
    ''' </summary>
    Private Function ImprimiendoEn(ByVal Impresora As String, ByVal Copias As Integer, ByVal Api As TransActAPI_Tarjetas_v400) As TransActAPI_Tarjetas_v400
        With Api.Configuracion.Impresion
            ' The mode resets the type, so the type goes after it.
            .ImpresionModo = 1
            .ImpresionTipo = 0
            .ImpresionDireccionIP = "127.0.0.1"
            .ImpresionPuerto = _Impresora.Puerto
            .ImpresionNombreImpresora = Impresora
            .ImpresionCopias = Copias
        End With
        Return Api
    End Function

    Private Function Impreso(ByVal Impresora As String) As String
        Return File.ReadAllText(_Impresora.ArchivoDeImpresora(Impresora), Text.Encoding.GetEncoding(1252))
    End Function

    ''' <summary>
    ''' A sale of the card presented that leaves the terminal nothing to ask, on the facade given.
    ''' </summary>
    Private Function Vender(ByVal Monto As Double, ByVal MonedaISO As String, ByVal Api As TransActAPI_Tarjetas_v400) As ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta
        ' The card must be on the terminal before the sale, or the terminal answers that there is
        ' none.
        _Cnx.Terminal.TarjetaNro = TARJETA
        With Api.Transaccion
            .Operacion = "VENTA"
            .MonedaISO = MonedaISO
            .Monto = Monto
            ' Instalments, holder and expiry are all given, so the terminal asks for nothing and
            ' no dialog is needed even with a GUI set.
            .Extendida.Cuotas = 1
            .Extendida.TarjetaTitular = "ANA LOPEZ"
            .Extendida.TarjetaVencimento = "1230"
            .ProcesarTransaccion()
            ' Each sale helper fails the test at once on a rejection, so callers get only approved
            ' responses.
            Assert.True(.Respuesta.Aprobada, .Respuesta.MsgRespuesta)
            Return .Respuesta
        End With
    End Function

    ''' <summary>
    ''' Each call sells on a new facade; on a fresh terminal the first sale gets id 1, the next 2,
    ''' and so on.
    ''' </summary>
    Private Function Vender(ByVal Monto As Double, Optional ByVal MonedaISO As String = "0858") As Double
        Return Vender(Monto, MonedaISO, Fachada()).TransaccionId
    End Function

    Private Sub Teclear(ByVal ParamArray Lineas() As String)
        ' Each line ends with LF, so Teclear("1234", "5678") gives the keypad "1234\n5678\n", one
        ' answer per line.
        _Cnx.Terminal.Teclado = New IO.StringReader(String.Join(vbLf, Lineas) & vbLf)
    End Sub

    Private Function Respuesta() As String()
        With _Api.Transaccion.Respuesta
            ' A fixed triple that compares in one assertion: approval as "True" or "False", the
            ' code, and the trimmed message.
            Return {CStr(.Aprobada), .CodRespuesta, .MsgRespuesta.Trim()}
        End With
    End Function

    <Fact>
    Public Sub AsignarPinTomaElPinTecleado()
        _Cnx.Terminal.TarjetaNro = TARJETA
        ' The PIN is queued on the keypad before the request, since the terminal reads it while
        ' AsignarPin runs.
        Teclear("1234")
        Assert.True(_Api.Transaccion.AsignarPin(), _Api.Transaccion.Respuesta.MsgRespuesta)
        Assert.Equal({"True", "00", "PIN ASIGNADO"}, Respuesta())
        ' The first transaction on this fresh terminal gets id 1.
        Assert.Equal(1, _Api.Transaccion.Respuesta.TransaccionId)
    End Sub

    <Fact>
    Public Sub CambiarPinPideElActualYRechazaUnoQueNoCoincide()
        _Cnx.Terminal.TarjetaNro = TARJETA
        Teclear("1234")
        Assert.True(_Api.Transaccion.AsignarPin())
        ' CambiarPin reads two lines, the current PIN and then the new one.
        Teclear("1234", "5678")
        Assert.True(_Api.Transaccion.CambiarPin())
        Assert.Equal({"True", "00", "PIN CAMBIADO"}, Respuesta())
        ' The old PIN no longer matches, and the terminal does not ask for a new one.
        Teclear("1234")
        Assert.True(_Api.Transaccion.CambiarPin())
        ' The call still returns True while the response says not approved with code 55; only the
        ' response shows the rejection.
        Assert.Equal({"False", "55", "PIN INCORRECTO"}, Respuesta())
    End Sub

    <Fact>
    Public Sub CancelarOperacionTerminaElPedidoDePin()
        ' A keypad that never yields a key, so AsignarPin waits on the terminal until something
        ' ends it.
        Using Teclado As New IngresoDatosTests.TecladoSinTeclas()
            _Cnx.Terminal.TarjetaNro = TARJETA
            _Cnx.Terminal.Teclado = Teclado
            ' Run on another thread, because the cancel must come while the request is still
            ' waiting.
            Dim Pedido = Threading.Tasks.Task.Run(Function() _Api.Transaccion.AsignarPin())
            ' Waits up to 5 s for the terminal to start reading, so the cancel cannot arrive
            ' before the PIN request.
            Assert.True(Teclado.Leyendo.WaitOne(5000))
            _Api.Transaccion.CancelarOperacion()
            ' Result blocks until the request returns after the cancel.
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
    Public Sub CargarDatosTarjetaDevuelveLaTarjetaPresentada()
        _Cnx.Terminal.TarjetaNro = TARJETA
        ' The short form VTA is enough to load the card's data.
        _Api.Transaccion.Operacion = "VTA"
        Assert.True(_Api.Transaccion.CargarDatosTarjeta(), _Api.Transaccion.Respuesta.MsgRespuesta)
        With _Api.Transaccion.DatosTarjeta
            Assert.Equal({"450979******4851", "450979", "4851", "CRE"}, {.TarjetaNro, .TarjetaIIN, .TarjetaUlt4, .TarjetaTipo})
            Assert.Equal(16, .TarjetaLargo)
        End With
    End Sub

    <Fact>
    Public Sub ProcesarTransaccionPideLoQueFaltaYDevuelveLaVentaPedida()
        _Cnx.Terminal.TarjetaNro = TARJETA
        ' A GUI is turned on here, so the facade shows dialogs for the fields the terminal asks
        ' for.
        _Api.Configuracion.GUI.GUITipo = 0
        Dim Trn = _Api.Transaccion
        Dim Avances As New List(Of String)
        AddHandler Trn.ReporteDeAvance, Sub(m) Avances.Add(m)
        Trn.Operacion = "VENTA"
        Trn.MonedaISO = "0840"
        Trn.Monto = 12345
        Trn.Extendida.Cuotas = 2
        ' With this flag the terminal offers the instalments in a list, and accepting as is keeps
        ' 2.
        Trn.Comportamiento.ModificarCuotas = True
        ' The instalments may change: accepted as they come. No holder nor expiry: typed.
        Dim Dialogos = GUIControllerTests.Contestar(Sub() Trn.ProcesarTransaccion(),
                                                    Sub(f) DirectCast(f, FrmCampoMultiSelect).btnSiguiente.PerformClick(),
                                                    TarjetasEmulacionTests.Tecleando("ANA LOPEZ"),
                                                    TarjetasEmulacionTests.Tecleando("1230"))
        Assert.Equal({GetType(FrmCampoMultiSelect), GetType(FrmCampoAlfaNumerico), GetType(FrmCampoFecha)}, Dialogos.Select(Function(f) f.GetType()))
        ' The card shows masked in the first progress message.
        Assert.Equal({"LEYENDO TARJETA 450979******4851", "AUTORIZANDO", "#FIN#"}, Avances)
        With Trn.Respuesta
            Assert.True(.Aprobada, .MsgRespuesta)
            ' The first sale on a fresh terminal is transaction, lot and ticket 1.
            Assert.Equal({1, 1, 1}, {.TransaccionId, .Lote, .Ticket})
            With .DatosTransaccion
                Assert.Equal({"VTA", "0840", "450979******4851", "ANA LOPEZ", "1230"}, {.Operacion, .MonedaISO, .TarjetaNro, .Extendida.TarjetaTitular, .Extendida.TarjetaVencimiento})
                Assert.Equal({12345, 2}, {.Monto, .Cuotas})
            End With
            ' The amount is in cents: 12345 prints as 123.45, after the currency code.
            Assert.Contains("TOTAL 0840 123.45", String.Concat(.Voucher))
        End With
    End Sub

    <Fact>
    Public Sub ProcesarTransaccionEnviaLoPedidoYNadaDeLaTransaccionAnterior()
        Dim Pedidos As New List(Of String)
        Dim Espia As New Terminal.ServidorTCP(0, Function(m)
                                                     Pedidos.Add(m)
                                                     Return _Cnx.Terminal.Responder(m)
                                                 End Function)
        Espia.Iniciar()
        Try
            ' Only this facade is redirected to the proxy.
            _Api.Configuracion.POSPuerto = Espia.Puerto
            _Cnx.Terminal.TarjetaNro = TARJETA
            With _Api.Transaccion
                ' ANU goes out as ANULACION but comes back as ANU.
                .Operacion = "ANU"
                .MonedaISO = "0858"
                .Monto = 1000
                .MontoTAP = 500
                .T3NroDocOriginal = "A-123"
                .Extendida.Cuotas = 1
                .Extendida.TarjetaTitular = "ANA LOPEZ"
                .Extendida.TarjetaVencimento = "1230"
                ' The 19-digit number sent here is the one checked in the request; the card
                ' presented stays TARJETA.
                .Extendida.TarjetaNro = "4509790112684851234"
                .Extendida.PlanVentaId = 123456789
                .ProcesarTransaccion()
                Assert.True(.Respuesta.Aprobada, .Respuesta.MsgRespuesta)
                Assert.Equal("ANU", .Respuesta.DatosTransaccion.Operacion)
                ' The plan id sent comes back in the response.
                Assert.Equal(123456789, .Respuesta.DatosTransaccion.Extendida.PlanVentaId)
            End With
            ' The last request with ATRRQC is this sale's.
            Dim Venta As String = Pedidos.Last(Function(p) p.Contains("ATRRQC"))
            For Each Campo As String In {"<OPERACION><VALOR>ANULACION<", "<PAN><VALOR>4509790112684851234<", "<MONTOTAP><VALOR>500<", "<T3NRODOCORIGINAL><VALOR>A-123<"}
                Assert.Contains(Campo, Venta)
            Next

            With _Api.Transaccion
                ' After NuevaTransaccion the codes and plan are set again before the next sale.
                .NuevaTransaccion()
                .EmpCod = "EMP1"
                .TermCod = "T0001"
                .Extendida.PlanVentaId = 1
            End With
            Vender(1000, "0858", _Api)
            Venta = Pedidos.Last(Function(p) p.Contains("ATRRQC"))
            ' The second sale leaves out the fields it did not set, so none is carried over from
            ' the annulment.
            Assert.DoesNotContain("<MONTOTAP>", Venta)
            Assert.DoesNotContain("<T3NRODOCORIGINAL>", Venta)
        Finally
            ' In Finally, so the proxy stops even when an assertion fails.
            Espia.Detener()
        End Try
    End Sub

    <Fact>
    Public Sub EscEnUnPedidoCancelaLaVenta()
        _Cnx.Terminal.TarjetaNro = TARJETA
        _Api.Configuracion.GUI.GUITipo = 0
        Dim Trn = _Api.Transaccion
        Trn.Operacion = "VENTA"
        Trn.MonedaISO = "0858"
        ' Esc in the first dialog cancels the sale and gives code TS.
        GUIControllerTests.Contestar(Sub() Trn.ProcesarTransaccion(), Sub(f) GUIControllerTests.Teclear(f, Chr(27)))
        Assert.Equal({"False", "TS", "OPERACION CANCELADA"}, Respuesta())
    End Sub

    <Fact>
    Public Sub ConfirmarTransaccionConfirmaSoloLasVentasEmitidas()
        ' On a fresh terminal this sale is id 1.
        Dim TrnId As Double = Vender(10000)
        Dim Trn = Fachada().Transaccion
        Assert.True(Trn.ConfirmarTransaccion(TrnId), Trn.Respuesta.MsgRespuesta)
        Trn = Fachada().Transaccion
        ' TrnId + 1 is 2, which this terminal never issued.
        Assert.False(Trn.ConfirmarTransaccion(TrnId + 1))
        Assert.Equal("TRANSACCION 2 NO EMITIDA POR ESTE TERMINAL", Trn.Respuesta.MsgRespuesta.Trim())
    End Sub

    <Fact>
    Public Sub ReversarTransaccionDejaLaVentaSinConfirmar()
        Dim TrnId As Double = Vender(10000)
        Dim Trn = Fachada().Transaccion
        Assert.True(Trn.ReversarTransaccion(TrnId), Trn.Respuesta.MsgRespuesta)
        ' Once reversed, the sale can no longer be confirmed.
        Assert.False(Trn.ConfirmarTransaccion(TrnId))
        Assert.Equal("TRANSACCION 1 REVERSADA", Trn.Respuesta.MsgRespuesta.Trim())
    End Sub

    <Fact>
    Public Sub CierreSumaPorMonedaLasVentasConfirmadasYLasReversadas()
        ' Sales 1 and 2, for 10000 and 5000 in 0858, and sale 3, for 700 in 0840, are all
        ' confirmed.
        For Each Venta In {Vender(10000), Vender(5000), Vender(700, "0840")}
            Assert.True(Fachada().Transaccion.ConfirmarTransaccion(Venta))
        Next
        ' Sale 4, for 2000, is reversed; it counts in the 0858 close as a reversal.
        Assert.True(Fachada().Transaccion.ReversarTransaccion(Vender(2000)))
        ' Neither confirmed nor reversed: not in the close.
        Vender(300)

        ' A close with the data from a status query by token, as in emulation.
        Dim Cierre = Fachada().CierreLote
        Cierre.ProcesarCierre()
        Assert.True(Cierre.ConsultarEstadoCierre(Cierre.Respuesta.TokenCierre), Cierre.Respuesta.Estado)
        Assert.True(Cierre.Respuesta.Finalizado)
        Dim Totales = Cierre.Respuesta.DatosCierre.Select(Function(d) String.Join(" ", d.Lote, d.Extendida.Productos.Single().Monedas.Single().MonedaISO, d.Extendida.CantVenta,
                                                                                  d.Extendida.MontoVenta, d.Extendida.CantReversoVenta, d.Extendida.MontoReversoVenta))
        ' One line per currency: 0858 has 2 sales for 15000 and 1 reversal of 2000, and 0840 has 1
        ' sale for 700; the 300 is left out.
        Assert.Equal({"1 0858 2 15000 1 2000", "1 0840 1 700 0 0"}, Totales)
        Assert.Contains("***LOTE 1 CERRADO***", String.Concat(Cierre.Respuesta.Voucher))

        ' The lot moved on; a token never given is an error.
        Assert.Equal(2, Vender(100, "0858", Fachada()).Lote)
        Cierre = Fachada().CierreLote
        ' A token the terminal never gave is rejected, and the message names it.
        Assert.False(Cierre.ConsultarEstadoCierre("NO-ES-UN-TOKEN"))
        Assert.Equal("TOKEN DE CIERRE NO-ES-UN-TOKEN DESCONOCIDO", Cierre.Respuesta.Estado.Trim())
    End Sub

    <Fact>
    Public Sub EstadoDeCierreConDatosVaciosSeCarga()
        ' The frame is built from the command and pairs of field and value, with DATOSCIERRE left
        ' empty.
        Dim Estado As New WelmeVo.API.NET.FPOS.MensajeRespCierreConsultarEstadoFPOS(Terminal.Trama.Armar("ACORSP", "CODRESP", 0, "MSGRESP", "CIERRE FINALIZADO", "FINALIZADO", "TRUE",
                                                                                                       "CCORSPXML", "<CCORSPXML><DATOSCIERRE></DATOSCIERRE></CCORSPXML>"))
        Dim Trn As New WelmeVo.API.NET.Core.Transaccion()
        ' An empty list of close data must load without failing and still set FINALIZADO.
        Estado.CargarRespuestaEnTransaccion(Trn)
        Assert.True(Trn.GetCampo_Boolean("FINALIZADO"))
    End Sub

    <Fact>
    Public Sub ReImprimirImprimeElUltimoVoucher()
        Dim Impresion = ImprimiendoEn("CAJA", 1, Fachada()).Impresion
        ' Nothing has been sold yet, so there is no voucher to reprint.
        Assert.False(Impresion.ReImprimir())
        Assert.Equal("NO HAY VOUCHER PARA REIMPRIMIR", Impresion.Respuesta.MsgRespuesta.Trim())
        ' Vender's own facade does not print, so CAJA gets only the reprint below.
        Vender(4200)
        Impresion = ImprimiendoEn("CAJA", 1, Fachada()).Impresion
        Assert.True(Impresion.ReImprimir(), Impresion.Respuesta.MsgRespuesta)
        ' 4200 cents prints as 42.00.
        Assert.Contains("TOTAL 0858 42.00", Impreso("CAJA"))
    End Sub

    <Fact>
    Public Sub LeerTarjetaDevuelveLasPistasDeLaTarjetaPresentadaODeslizada()
        Dim Lector = Fachada().LectorTarjeta
        ' A swipe typed on the keypad: tracks 1 and 2 come back without their start and end
        ' sentinels, and track 3 is empty.
        Teclear("%B6011000990139424^LOPEZ/ANA^2812?;6011000990139424=2812?")
        Assert.True(Lector.LeerTarjeta(), Lector.Respuesta.MsgRespuesta)
        Assert.Equal({"B6011000990139424^LOPEZ/ANA^2812", "6011000990139424=2812", ""}, {Lector.Respuesta.Track1, Lector.Respuesta.Track2, Lector.Respuesta.Track3})
        _Cnx.Terminal.TarjetaNro = TARJETA
        _Cnx.Terminal.TarjetaTitular = "ANA LOPEZ"
        Lector = Fachada().LectorTarjeta
        Assert.True(Lector.LeerTarjeta(), Lector.Respuesta.MsgRespuesta)
        ' For a presented card the tracks are built from the number and the holder, with no expiry
        ' after them.
        Assert.Equal({"B" & TARJETA & "^ANA LOPEZ^", TARJETA & "="}, {Lector.Respuesta.Track1, Lector.Respuesta.Track2})
    End Sub

    <Fact>
    Public Sub ConfirmarImprimeEnElPuntoDeVentaYNoConfirmaSiNoSeImprime()
        Dim TrnId As Double = Vender(2500, "0858", ImprimiendoEn("CAJA 2", 2, Fachada())).TransaccionId
        Dim Trn = ImprimiendoEn("OTRA", 1, Fachada()).Transaccion
        Assert.True(Trn.ConfirmarTransaccion(TrnId), Trn.Respuesta.MsgRespuesta)
        ' The printer and copies that the sale asked for, not those of the confirmation.
        Dim Voucher As String = Impreso("CAJA 2")
        ' Two copies, so the total appears twice: 2500 cents is 25.00.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(Voucher, "TOTAL 0858 25.00").Count)

        TrnId = Vender(2500, "0858", ImprimiendoEn("CAJA 2", 2, Fachada())).TransaccionId
        _Impresora.Detener()
        Trn = ImprimiendoEn("OTRA", 1, Fachada()).Transaccion
        Assert.False(Trn.ConfirmarTransaccion(TrnId))
        Assert.StartsWith("NO SE IMPRIMIO EL VOUCHER: NO SE PUDO IMPRIMIR EN 127.0.0.1", Trn.Respuesta.MsgRespuesta.Trim())
    End Sub

    <Fact>
    Public Sub DispositivoReiniciarEsperaAQueElTerminalVuelva()
        Assert.True(_Api.Transaccion.DispositivoReiniciar(), _Api.Transaccion.Respuesta.MsgRespuesta)
        ' The terminal restarted and answers again.
        Assert.True(_Api.Transaccion.DispositivoEstado())
    End Sub
End Class
