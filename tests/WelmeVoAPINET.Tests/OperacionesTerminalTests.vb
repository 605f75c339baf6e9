Imports WelmeVo.API.NET.Operaciones

Public Class OperacionesTerminalTests
    Implements IClassFixture(Of TerminalTCP)

    Private ReadOnly _Cnx As TerminalTCP

    Public Sub New(ByVal Cnx As TerminalTCP)
        _Cnx = Cnx
    End Sub

    <Fact>
    Public Sub GetVersionesDevuelveLasDelTerminal()
        GetVersionesDevuelveLasDe(_Cnx)
    End Sub

    ''' <summary>
    ''' GetVersiones through the facade, whatever its connection, against the terminal's versions.
    ''' </summary>
    Friend Shared Sub GetVersionesDevuelveLasDe(ByVal Cnx As TerminalTCP)
        Dim vSO As String = "", vApp As String = "", SN As String = "", Dispositivo As String = ""
        Assert.True(Cnx.Api.GetVersiones(vSO, vApp, SN, Dispositivo), Cnx.Api.MensajeError)
        Assert.Equal({Cnx.Terminal.VersionSO, Cnx.Terminal.VersionApp, Cnx.Terminal.NroSerie, Cnx.Terminal.Modelo}, {vSO, vApp, SN, Dispositivo})
    End Sub

    <Fact>
    Public Sub CancelarOperacionLlegaAlTerminal()
        Dim Pantalla As New IO.StringWriter()
        _Cnx.Terminal.Pantalla = Pantalla
        Assert.True(_Cnx.Api.CancelarOperacion())
        Assert.Contains("OPERACION CANCELADA", Pantalla.ToString())
        ' The core that the card facade builds for its cancel takes the terminal's CANRSP as done.
        Assert.True(New WelmeVo.API.NET.Core.TransActOperaciones("4.0.0", 0, 0, "EMP1", "T0001", "PDV1", "127.0.0.1", _Cnx.Servidor.Puerto, 5, False, 0).CancelarOperacion())
    End Sub

    <Fact>
    Public Sub DescargarImagenLaEnviaEnVariasPartes()
        ' 12000 base64 characters: parts of 5120, 5120 and 1760.
        Dim Imagen(8999) As Byte
        Call New Random(7).NextBytes(Imagen)
        Assert.True(_Cnx.Api.DescargarImagen("LOGO.BMP", Convert.ToBase64String(Imagen)), _Cnx.Api.MensajeError)
        Assert.Equal(Imagen, _Cnx.Terminal.Imagenes("LOGO.BMP"))
    End Sub

    <Fact>
    Public Sub ErrorDelTerminalQuedaEnCodigoYMensajeError()
        ' The terminal answers ERRRSP with CODRESP 2, which the facade reports as 0.
        Assert.False(_Cnx.Api.DescargarImagen("MALA.BMP", "NO ES BASE64!"))
        Assert.Equal(0, _Cnx.Api.CodigoError())
        Assert.Equal(Environment.NewLine & "IMAGEN MALA.BMP NO ES BASE64 VALIDO", _Cnx.Api.MensajeError())
    End Sub

    <Fact>
    Public Sub ActivarBridgeLoActivaEnElTerminal()
        Assert.True(_Cnx.Api.ActivarBridge(), _Cnx.Api.MensajeError)
        Assert.True(_Cnx.Terminal.BridgeActivo)
    End Sub

    <Fact>
    Public Sub GetVersionBridgeDevuelveLaDelTerminal()
        Dim Version As String = ""
        Assert.True(_Cnx.Api.GetVersionBridge(Version), _Cnx.Api.MensajeError)
        Assert.Equal(_Cnx.Terminal.VersionBridge, Version)
    End Sub

    <Fact>
    Public Sub GetVersionAPIDevuelveLaVersionDelArchivo()
        Dim Version As String = ""
        Dim Archivo = Diagnostics.FileVersionInfo.GetVersionInfo(GetType(TransActAPI_Operaciones_v400).Assembly.Location)
        Assert.True(_Cnx.Api.GetVersionAPI(Version), _Cnx.Api.MensajeError)
        Assert.Equal(String.Format("{0:00}.{1:00}.{2:00}", Archivo.FileMinorPart, Archivo.FileBuildPart, Archivo.FilePrivatePart), Version)
    End Sub
End Class

''' <summary>
''' The restart blocks for 40 s by design, so it has a terminal of its own and runs beside the rest.
''' </summary>
Public Class ReinicioTests
    <Fact>
    Public Sub DispositivoReiniciarEsperaQueElTerminalVuelva()
        Using Cnx As New TerminalTCP()
            ' Longer than the API's 40 s, so the first ping after them still finds it restarting.
            Cnx.Terminal.SegundosReinicio = 42
            Assert.True(Cnx.Api.DispositivoReiniciar(), Cnx.Api.MensajeError)
            Assert.False(Cnx.Terminal.Reiniciando)
        End Using
    End Sub
End Class
