''' <summary>
''' The electronic-money (DS*) jobs through the Operaciones facade against the terminal stand-in,
''' which holds a fresh module and a card with a balance of 1000 for every test. The tests play
''' the host: its packets carry TRNID and MONTO, SALDO or DOC.
''' </summary>
Public Class MonederoTests
    Implements IDisposable

    Private ReadOnly _Cnx As New TerminalTCP()
    Private ReadOnly _Api As WelmeVo.API.NET.Operaciones.TransActAPI_Operaciones_v400 = _Cnx.Api
    ''' <summary>
    ''' OSecPaq and OSecCod are reused as the packet and code of every call, each call overwriting
    ''' what the previous one left.
    ''' </summary>
    Private OSecPaq As String = ""
    Private OSecCod As Integer

    Public Sub New()
        ' The card's number and its balance of 1000, which the tests' arithmetic starts from.
        _Cnx.Terminal.TarjetaNro = "6001000012345678"
        _Cnx.Terminal.TarjetaSaldo = 1000
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Cnx.Dispose()
    End Sub

    ''' <summary>
    ''' Starts the module and opens a session, the host answering with the packet it was sent.
    ''' </summary>
    Private Function AbrirSesion() As Integer
        Dim SesId As Integer
        Assert.True(_Api.DSIniciar(), _Api.MensajeError)
        Assert.True(_Api.DSAbrirSesion(OSecPaq), _Api.MensajeError)
        ' The packet that DSAbrirSesion produced is passed back unchanged as the host's answer.
        Assert.True(_Api.DSConfirmarAperturaSesion(OSecPaq, SesId), _Api.MensajeError)
        Return SesId
    End Function

    <Fact>
    Public Sub SesionSeAbreConfirmaYCierra()
        Dim Abierta As Boolean
        Assert.True(_Api.DSIniciar(), _Api.MensajeError)
        ' Confirming before any session is opened still returns True. The fault shows only as
        ' STM_FUERA_DE_ORDEN in the code.
        Assert.True(_Api.DSConfirmarAperturaSesion("SEC=1", OSecCod))
        Assert.Equal(Terminal.Terminal.STM_FUERA_DE_ORDEN, OSecCod)

        ' The first session of a fresh module gets the id 1.
        Assert.Equal(1, AbrirSesion())
        Assert.True(_Api.DSHaySessionAbierta(Abierta), _Api.MensajeError)
        Assert.True(Abierta)
        Assert.True(_Api.DSCerrarSesion(OSecPaq, OSecCod), _Api.MensajeError)
        Assert.Equal(0, OSecCod)
        ' The closing packet names the session it closes.
        Assert.Contains("SESION=1", OSecPaq)
        Assert.True(_Api.DSHaySessionAbierta(Abierta))
        Assert.False(Abierta)
        Assert.True(_Api.DSFinalizar(), _Api.MensajeError)
    End Sub

    <Fact>
    Public Sub RecargaSeConfirmaYSeAnula()
        Dim ConfId As Integer
        AbrirSesion()
        Assert.True(_Api.DSRecargaTarjeta("TRNID=55;MONTO=500", OSecPaq, OSecCod))
        ' A recharge before its options and query is refused as out of order. The order it needs
        ' is options, then query, then recharge.
        Assert.Equal(Terminal.Terminal.STM_FUERA_DE_ORDEN, OSecCod)

        Assert.True(_Api.DSOpcionesRecargaTarjeta(OSecPaq, OSecCod), _Api.MensajeError)
        Assert.True(_Api.DSConsultaRecargaTarjeta(OSecPaq, OSecCod), _Api.MensajeError)
        Assert.Contains("SALDO=1000", OSecPaq)
        Assert.True(_Api.DSRecargaTarjeta("TRNID=55;MONTO=500", OSecPaq, OSecCod), _Api.MensajeError)
        Assert.Equal(55, OSecCod)
        ' 1000 + 500 = 1500. The code returned is the TRNID sent, 55.
        Assert.Contains("SALDO=1500", OSecPaq)
        Assert.True(_Api.DSConfirmaTransaccion("TRNID=55", ConfId), _Api.MensajeError)
        Assert.Equal(1, ConfId)

        Assert.True(_Api.DSConsultaAnularRecargaTarjeta(OSecPaq, OSecCod), _Api.MensajeError)
        Assert.Equal(55, OSecCod)
        ' The annulment has TRNID 56 but answers with 55, the recharge it undoes, and the balance
        ' returns from 1500 to 1000.
        Assert.True(_Api.DSAnularRecargaTarjeta("TRNID=56", OSecPaq, OSecCod), _Api.MensajeError)
        Assert.Equal(55, OSecCod)
        Assert.Equal(1000, _Cnx.Terminal.TarjetaSaldo)
    End Sub

    <Fact>
    Public Sub TransferenciaDescuentaElSaldo()
        AbrirSesion()
        Assert.True(_Api.DSConsultaTransferirSaldoTarjeta(OSecPaq, OSecCod), _Api.MensajeError)
        Assert.True(_Api.DSTransferirSaldoTarjeta("TRNID=7;MONTO=300", OSecPaq), _Api.MensajeError)
        Assert.Contains("SALDO=700", OSecPaq)
        Assert.Equal(700, _Cnx.Terminal.TarjetaSaldo)
    End Sub

    <Fact>
    Public Sub ReparacionFijaElSaldoDelHost()
        AbrirSesion()
        Assert.True(_Api.DSConsultaRepararTarjeta(OSecPaq, OSecCod), _Api.MensajeError)
        Assert.Contains("TARJETA=6001000012345678", OSecPaq)
        ' The repair sets the balance to the host's 2500 outright rather than adding to the 1000.
        Assert.True(_Api.DSRepararTarjeta("TRNID=9;SALDO=2500", OSecCod), _Api.MensajeError)
        Assert.Equal(9, OSecCod)
        Assert.Equal(2500, _Cnx.Terminal.TarjetaSaldo)
    End Sub

    <Fact>
    Public Sub EmpadronamientoGuardaElTitular()
        AbrirSesion()
        Assert.True(_Api.DSConsultaEmpadronarTarjeta(OSecPaq, OSecCod), _Api.MensajeError)
        Assert.True(_Api.DSEmpadronarTarjeta("TRNID=11;DOC=12345678", OSecPaq, OSecCod), _Api.MensajeError)
        Assert.Equal(11, OSecCod)
        ' The DOC sent by the host comes back as the card's TITULAR.
        Assert.Contains("TITULAR=12345678", OSecPaq)
    End Sub

    <Fact>
    Public Sub PostPagoNoPasaDelSaldo()
        AbrirSesion()
        Assert.True(_Api.DSConsultaActualizarPostPago(OSecPaq, OSecCod), _Api.MensajeError)
        ' 1400 is more than the balance of 1000. The call still returns True and reports
        ' STM_SALDO_INSUFICIENTE in the code.
        Assert.True(_Api.DSActualizarPostPago("TRNID=13;MONTO=1400", OSecPaq, OSecCod))
        Assert.Equal(Terminal.Terminal.STM_SALDO_INSUFICIENTE, OSecCod)
        Assert.True(_Api.DSActualizarPostPago("TRNID=13;MONTO=400", OSecPaq, OSecCod), _Api.MensajeError)
        Assert.Equal(13, OSecCod)
        ' 1000 − 400 = 600.
        Assert.Equal(600, _Cnx.Terminal.TarjetaSaldo)
    End Sub

    <Fact>
    Public Sub ConsultasDelModulo()
        Dim Dato As String = ""
        Assert.True(_Api.DSHayTarjeta(Dato, OSecCod))
        ' Before DSIniciar, asking for a card gives STM_NO_INICIADO, while the call itself returns
        ' True.
        Assert.Equal(Terminal.Terminal.STM_NO_INICIADO, OSecCod)
        Assert.True(_Api.DSIniciar(), _Api.MensajeError)
        Assert.True(_Api.DSHayTarjeta(Dato, OSecCod), _Api.MensajeError)
        Assert.Equal({"6001000012345678", "0"}, {Dato, OSecCod.ToString()})

        _Cnx.Terminal.TarjetaNro = ""
        Assert.True(_Api.DSHayTarjeta(Dato, OSecCod))
        Assert.Equal(Terminal.Terminal.STM_SIN_TARJETA, OSecCod)
        Assert.True(_Api.DSGetLastCTLSError(OSecCod), _Api.MensajeError)
        Assert.Equal(Terminal.Terminal.STM_SIN_TARJETA, OSecCod)
        Assert.True(_Api.DSMiFareOff(OSecCod), _Api.MensajeError)

        Assert.True(_Api.DSObtenerNumeroSAM(Dato, OSecCod), _Api.MensajeError)
        Assert.Equal(_Cnx.Terminal.NroSAM, Dato)
        Assert.True(_Api.DSObtenerVersionFirmware(Dato, OSecCod), _Api.MensajeError)
        Assert.Equal(_Cnx.Terminal.VersionFirmwareSTM, Dato)
        Assert.True(_Api.DSObtenerIDSTM(Dato, OSecCod), _Api.MensajeError)
        Assert.Equal(_Cnx.Terminal.IdSTM, Dato)
    End Sub
End Class
