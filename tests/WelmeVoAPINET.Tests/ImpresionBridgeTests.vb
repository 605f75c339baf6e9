Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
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

    <Fact>
    Public Sub ImprimirConElBridgeCaidoDevuelveResultadoFalseYElMotivo()
        Dim Escucha As New TcpListener(IPAddress.Loopback, 0)
        Escucha.Start()
        Dim Puerto As Integer = CType(Escucha.LocalEndpoint, IPEndPoint).Port
        Escucha.Stop()
        Dim Doc As New DocumentoImpresionFPOS With {.NomImpresora = "TICKETS", .Copias = 1, .DisVoucher = "VOUCHER"}
        Call New ImpresionConBridge("127.0.0.1", Puerto, 5).Imprimir(Doc)
        Assert.False(Doc.Resultado)
        Assert.Contains("127.0.0.1:" & Puerto, Doc.MsgResultado)
    End Sub
End Class
