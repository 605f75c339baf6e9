Imports System.Windows.Forms
Imports WelmeVo.API.NET.Tarjetas
Imports WelmeVo.API.NET.WinFormsGUI

''' <summary>
''' The card jobs of the Tarjetas facade as a point-of-sale program calls them, in emulation
''' mode with WinForms prompts. TransAct is one per process, so the card tests share a collection
''' and never run at the same time. The other tests that show forms join it too: Mono's WinForms
''' and libgdiplus crash or lose input when two threads draw forms at once.
''' </summary>
<Collection("Tarjetas")>
Public Class TarjetasEmulacionTests

    ''' <summary>
    ''' The transaction id that the emulator's approved sale carries; the confirm and reverse tests
    ''' below pass it back as the id of an issued sale.
    ''' </summary>
    Private Const TRNID_EMULADOR As Double = 995505647

    ''' <summary>
    ''' A new facade for each test, set up as the program sets it: the 2 s between calls counts
    ''' per facade.
    ''' </summary>
    Private Shared Function Tarjetas() As TransActAPI_Tarjetas_v400
        ' A fresh facade each time, so no test inherits another's fields or its last call time.
        Dim Api As New TransActAPI_Tarjetas_v400()
        ' Emulation mode: the facade answers from CnxPOSEmulacion with canned data, with no
        ' terminal or socket involved.
        Api.Configuracion.ModoEmulacion = True
        Api.Configuracion.GUI.GUITipo = 0
        ' Sale fields as the program fills them; Monto 80050 is the value asserted again in the
        ' response of ProcesarTransaccion.
        With Api.Transaccion
            .EmpCod = "EMP1"
            .TermCod = "T0001"
            .PDVId = "PDV1"
            .Operacion = "VENTA"
            .MonedaISO = "0858"
            .Monto = 80050
        End With
        ' Each sub-facade takes the company and terminal codes separately, so each one is set
        ' here.
        Api.CierreLote.EmpCod = "EMP1"
        Api.CierreLote.TermCod = "T0001"
        Api.Impresion.EmpCod = "EMP1"
        Api.Impresion.TermCod = "T0001"
        Api.LectorTarjeta.EmpCod = "EMP1"
        Api.LectorTarjeta.TermCod = "T0001"
        Return Api
    End Function

    ''' <summary>
    ''' Types Texto into the dialog and presses its accept button.
    ''' </summary>
    Friend Shared Function Tecleando(Texto As String) As Action(Of Form)
        ' Teclear goes first so the text is in the dialog's field before btnSiguiente is clicked.
        Return Sub(f)
                   GUIControllerTests.Teclear(f, Texto)
                   ' Find searches child controls recursively, and Single fails the test unless
                   ' exactly one btnSiguiente exists.
                   DirectCast(f.Controls.Find("btnSiguiente", True).Single(), Button).PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub DispositivoEstadoRespondeElEmulador()
        ' Needs no sale fields; only the emulator's reply is checked.
        Assert.True(Tarjetas().Transaccion.DispositivoEstado())
    End Sub

    <Fact>
    Public Sub CargarDatosTarjetaLlenaDatosTarjeta()
        Dim Trn = Tarjetas().Transaccion
        ' On failure the emulator's message is shown as the assertion text.
        Assert.True(Trn.CargarDatosTarjeta(), Trn.Respuesta.MsgRespuesta)
        With Trn.DatosTarjeta
            ' The emulator's card is masked to its IIN and last four digits, e.g.
            ' 421300******6413.
            Assert.Equal({"421300******6413", "421300", "6413", "DEB"}, {.TarjetaNro, .TarjetaIIN, .TarjetaUlt4, .TarjetaTipo})
            Assert.Equal({16, 2, 1}, {.TarjetaLargo, .TarjetaId, .EmisorId})
        End With
    End Sub

    <Fact>
    Public Sub ProcesarTransaccionPideLosCamposYCargaLaAprobacion()
        Dim Trn = Tarjetas().Transaccion
        Dim Avances As New List(Of String)
        ' The handler collects each progress message in the order it is raised, for the check
        ' further down.
        AddHandler Trn.ReporteDeAvance, Sub(m) Avances.Add(m)
        Dim Titulos As New List(Of String)
        ' One responder per dialog, in the order the emulator asks: amount, final-consumer flag,
        ' instalments, holder, expiry and phone.
        Dim Respuestas As Action(Of Form)() = {
            Tecleando("12345"),
            Tecleando("S"),
            Sub(f)
                ' The instalment list sits inside the form's single ctlSpinner; choosing a row
                ' means setting CurrentCell on its lower grid before accepting.
                Dim Lista = DirectCast(f, FrmCampoMultiSelect).panCampo.Controls.OfType(Of ctlSpinner)().Single().dgvMultiSelectAbajo
                Lista.CurrentCell = Lista.Rows(5).Cells(1)
                DirectCast(f, FrmCampoMultiSelect).btnSiguiente.PerformClick()
            End Sub,
            Tecleando("ANA LOPEZ"),
            Tecleando("1230"),
            Tecleando("91234567")}
        ' Contestar runs the sale and gives each dialog that opens to the next responder in turn.
        ' It returns the dialogs it saw, and their types are checked below.
        Dim Dialogos = GUIControllerTests.Contestar(Sub() Trn.ProcesarTransaccion(),
                                                    Respuestas.Select(Function(Responder) New Action(Of Form)(
                                                        Sub(f)
                                                            ' The title is read before the responder runs, since
                                                            ' the responder closes the dialog.
                                                            Titulos.Add(f.Controls.Find("lblTitulo", True).Single().Text)
                                                            Responder(f)
                                                        End Sub)).ToArray())
        ' The dialog types, and so the kinds of fields, match the order of the responders above.
        Assert.Equal({GetType(FrmCampoMonto), GetType(FrmCampoBoolean), GetType(FrmCampoMultiSelect), GetType(FrmCampoAlfaNumerico), GetType(FrmCampoFecha), GetType(FrmCampoNumerico)},
                     Dialogos.Select(Function(f) f.GetType()))
        Assert.Equal({"MONTO", "CONS. FINAL", "CANT. CUOTAS", "TITULAR", "VENCIMIENTO", "N° CELULAR"}, Titulos)
        ' Progress ends with #FIN#; the CVC and PIN requests are reported as progress and not as
        ' dialogs.
        Assert.Equal({"SOLICITANDO CVC EN EL POS", "SOLICITANDO PIN EN EL POS", "#FIN#"}, Avances)
        With Trn.Respuesta
            Assert.True(.Aprobada, .MsgRespuesta)
            ' The literal becomes a Double array because of the constant, and the integer fields
            ' widen to fit it.
            Assert.Equal({TRNID_EMULADOR, 401, 9641}, {.TransaccionId, .Lote, .Ticket})
            Assert.Equal({"40150", "00", "TRN OK!", "CRE"}, {.NroAutorizacion, .CodRespuesta, .MsgRespuesta, .TarjetaTipo})
            Assert.Equal({2, 2}, {.TarjetaId, .ProcesadorId})
            Assert.Equal("VTA", .DatosTransaccion.Operacion)
            ' The response keeps the 80050 that was sent, while tip, cashback and instalments are
            ' the emulator's own values.
            Assert.Equal({80050, 8050, 7050, 6}, {.DatosTransaccion.Monto, .DatosTransaccion.MontoPropina, .DatosTransaccion.MontoCashBack, .DatosTransaccion.Cuotas})
            ' The holder differs from the typed ANA LOPEZ: these come from the emulator's answer,
            ' not from the dialogs.
            Assert.Equal({"MARIA RODRIGUEZ", "1120", "VISANET", "VISA"}, {.DatosTransaccion.Extendida.TarjetaTitular, .DatosTransaccion.Extendida.TarjetaVencimiento,
                                                                      .DatosTransaccion.Extendida.ProcesadorNombre, .DatosTransaccion.Extendida.TarjetaNombre})
        End With
    End Sub

    <Fact>
    Public Sub ConfirmarTransaccionConfirma()
        Dim Trn = Tarjetas().Transaccion
        ' The facade is new, so the confirmation is not held back by an earlier call.
        Assert.True(Trn.ConfirmarTransaccion(TRNID_EMULADOR), Trn.Respuesta.MsgRespuesta)
    End Sub

    <Fact>
    Public Sub ConfirmacionFallidaSeDaPorConfirmadaSiLaConsultaLoDice()
        Dim Trn = Tarjetas().Transaccion
        ' The program's progress handler fails at the end of the confirmation only; the query
        ' that follows reports no end.
        AddHandler Trn.ReporteDeAvance, Sub(m)
                                            ' Every other progress message passes; only the final
                                            ' #FIN# of the confirmation throws.
                                            If m = "#FIN#" Then Throw New Exception("CAIDA AL CONFIRMAR")
                                        End Sub
        ' Still true: the facade survives the handler's exception and takes the result from the
        ' query that follows.
        Assert.True(Trn.ConfirmarTransaccion(TRNID_EMULADOR), Trn.Respuesta.MsgRespuesta)
    End Sub

    <Fact>
    Public Sub SinImprimirEnElPDVLaConfirmacionYElEstadoDelCierreNoMuevenLaVenta()
        ' Each command gets a new emulator, so the state one leaves cannot affect the other.
        For Each Comando As String In {"ATCRQC", "ACORQC"}
            ' Driven directly, without a facade, so nothing is printed at the point of sale.
            Dim Emulador As New CnxPOSEmulacion.CnxModoEmulacion(9, 0)
            ' The reply is ignored; only the state it leaves matters.
            Emulador.EnviarDatosAlPOS("<INICMD>" & Comando & "<FINCMD><LRC>00006")
            ' The next sale starts with the amount prompt.
            Assert.Contains("<CAMPO>KEY<VALOR>MONTO<FS>", Emulador.EnviarDatosAlPOS("<INICMD>ATRRQC<FINCMD><LRC>00006"))
        Next
    End Sub

    <Fact>
    Public Sub ReversarTransaccionReversa()
        Dim Trn = Tarjetas().Transaccion
        ' A reversal with the same emulator id that the confirmation test uses.
        Assert.True(Trn.ReversarTransaccion(TRNID_EMULADOR), Trn.Respuesta.MsgRespuesta)
    End Sub

    <Fact>
    Public Sub CierreLocalDaTokenYSuEstadoTraeLosDatos()
        Dim Cierre = Tarjetas().CierreLote
        ' The close returns only a token, and its data is fetched by a second call with that
        ' token.
        Cierre.ProcesarCierre()
        Dim Token As String = Cierre.Respuesta.TokenCierre
        ' A fixed token from the emulator.
        Assert.Equal("419ef6ea-ee75-4b65-a77c-2d23910e2200", Token)
        ' On failure the assertion shows the state text.
        Assert.True(Cierre.ConsultarEstadoCierre(Token), Cierre.Respuesta.Estado)
        Assert.True(Cierre.Respuesta.Finalizado)
        ' Single, applied here and to the products, currencies and plans below, fails the test
        ' unless there is exactly one entry.
        With Cierre.Respuesta.DatosCierre.Single()
            Assert.Equal({4, 52, 10}, {.ProcesadorId, .Lote, .Extendida.CantVenta})
            Assert.True(.Aprobado)
            With .Extendida.Productos.Single()
                Assert.Equal("AMEX", .TarjetaNombre)
                Assert.Equal("0858", .Monedas.Single().MonedaISO)
                Assert.Equal("SIN PLAN", .Monedas.Single().Planes.Single().PlanNombre)
            End With
        End With
    End Sub

    <Fact>
    Public Sub ReImprimirPideLaReimpresion()
        Dim Impresion = Tarjetas().Impresion
        ' A new facade, so reprinting has no sale of this test to go by; the emulator still
        ' answers success.
        Assert.True(Impresion.ReImprimir(), Impresion.Respuesta.MsgRespuesta)
    End Sub

    <Fact>
    Public Sub LeerTarjetaDecodificaLasPistas()
        Dim Lector = Tarjetas().LectorTarjeta
        Assert.True(Lector.LeerTarjeta(), Lector.Respuesta.MsgRespuesta)
        ' Only track 1 has data; CodRespuesta is "0" here, whereas sales use "00".
        Assert.Equal({"0", "TNM1200001974", "", ""}, {Lector.Respuesta.CodRespuesta, Lector.Respuesta.Track1, Lector.Respuesta.Track2, Lector.Respuesta.Track3})
    End Sub
End Class
