Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports WelmeVo.API.NET
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.ImpresionBridge

''' <summary>
''' ImpresionConBridge prints the document FPOS builds from the terminal's print request
''' through the print bridge stand-in, started here on a free port of 127.0.0.1.
''' </summary>
Public Class ImpresionBridgeTests

    <Fact>
    Public Sub ImprimirImprimeLasCopiasEnElArchivoDeLaImpresora()
        Dim Carpeta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim Servidor As New Bridge.ServidorImpresion(0, Carpeta)
        Servidor.Iniciar()
        Try
            Dim Doc As New DocumentoImpresionFPOS With {.TipoImpresora = 0, .NomImpresora = "TICKETS", .Copias = 2,
                                                        .DisVoucher = "/H VENTA VISA /N" & vbCrLf & "Autorización: 000010"}
            Call New ImpresionConBridge("127.0.0.1", Servidor.Puerto, 5).Imprimir(Doc)
            Assert.True(Doc.Resultado, Doc.MsgResultado)
            Assert.Equal(Doc.DisVoucher & vbCrLf & Doc.DisVoucher & vbCrLf,
                         File.ReadAllText(Servidor.ArchivoDeImpresora("TICKETS"), Encoding.GetEncoding(1252)))
        Finally
            Servidor.Detener()
            Directory.Delete(Carpeta, True)
        End Try
    End Sub

    ''' <summary>
    ''' The product's terminal emulator, noting each message the program sends it.
    ''' </summary>
    Private Class EmuladorQueAnota
        Inherits CnxPOSEmulacion.CnxModoEmulacion
        Implements IConexionPOS.IConexionPOS

        Public ReadOnly Enviados As New List(Of String)

        Public Sub New()
            MyBase.New(0, 1)
        End Sub

        Public Shadows Function EnviarDatosAlPOS(ByVal strMensaje As String) As String Implements IConexionPOS.IConexionPOS.EnviarDatosAlPOS
            Enviados.Add(strMensaje)
            Return MyBase.EnviarDatosAlPOS(strMensaje)
        End Function
    End Class

    ''' <summary>
    ''' The print result is shown only to the terminal, in its PRNRSP: the emulator goes on with the
    ''' confirmation whatever it says, so the facade reports nothing of it.
    ''' </summary>
    <Fact>
    Public Sub ConElBridgeCaidoElTerminalRecibeResultadoFalseYElMotivo()
        Dim Escucha As New TcpListener(IPAddress.Loopback, 0)
        Escucha.Start()
        Dim Puerto As Integer = CType(Escucha.LocalEndpoint, IPEndPoint).Port
        Escucha.Stop()
        Dim Emulador As New EmuladorQueAnota()
        Dim Pos As IPOS.IPOS = New FPOS.FPOS(Emulador, "EMP1", "T0001", "", 0, 5, False, 0)
        AddHandler Pos.Imprimir, AddressOf New ImpresionConBridge("127.0.0.1", Puerto, 5).Imprimir
        Dim Trn As New Core.Transaccion()
        Trn.SetearValorCampo("APIVER", 4007, False, "NUM")
        Trn.SetearValorCampo("EMPCOD", "EMP1", False, "ALN")
        Trn.SetearValorCampo("TRNID", 995505647L, False, "NUM")
        Pos.TarjetasConfirmarTransaccion(Trn)
        Dim Respuesta As String = Emulador.Enviados.Single(Function(m) m.Contains("PRNRSP"))
        Assert.Contains("<CAMPO>CODRESP<VALOR>1<FS>", Respuesta)
        Assert.Contains("NO SE PUDO IMPRIMIR EN 127.0.0.1:" & Puerto, Respuesta)
    End Sub
End Class
