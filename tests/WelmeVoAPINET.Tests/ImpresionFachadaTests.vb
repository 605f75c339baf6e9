Imports System.IO
Imports System.Text
Imports WelmeVo.API.NET.Tarjetas

''' <summary>
''' Printing at the point of sale through the Tarjetas facade in emulation mode: the emulated
''' terminal asks to print its voucher, and TransAct prints it through the print bridge stand-in,
''' started here on a free port of 127.0.0.1.
''' </summary>
<Collection("Tarjetas")>
Public Class ImpresionFachadaTests
    Implements IDisposable

    Private ReadOnly _Carpeta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly _Servidor As New Bridge.ServidorImpresion(0, _Carpeta)
    Private ReadOnly _Api As New TransActAPI_Tarjetas_v400()

    Public Sub New()
        _Servidor.Iniciar()
        _Api.Configuracion.ModoEmulacion = True
        _Api.Configuracion.GUI.GUITipo = 9
        With _Api.Configuracion.Impresion
            ' The mode resets the type, so the type goes after it.
            .ImpresionModo = 1
            .ImpresionTipo = 0
            .ImpresionDireccionIP = "127.0.0.1"
            .ImpresionPuerto = _Servidor.Puerto
            .ImpresionSegsTimeout = 5
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Servidor.Detener()
        Directory.Delete(_Carpeta, True)
    End Sub

    ''' <summary>
    ''' What the stand-in printed on the emulated terminal's printer.
    ''' </summary>
    Private Function Impreso() As String
        Return File.ReadAllText(_Servidor.ArchivoDeImpresora("TICKETS"), Encoding.GetEncoding(1252))
    End Function

    <Fact>
    Public Sub VentaConfirmadaImprimeSuVoucher()
        With _Api.Transaccion
            .EmpCod = "EMP1"
            .TermCod = "T0001"
            ' The id of the emulator's sale: the facade confirms an id without processing it on
            ' this object, and each call gets a new emulator, whose confirmation starts printing.
            Assert.True(.ConfirmarTransaccion(995505647), .Respuesta.MsgRespuesta)
        End With
        Assert.Contains("VENTA VISA", Impreso())
        Assert.Contains("***ORIGINAL CLIENTE***", Impreso())
    End Sub

    <Fact>
    Public Sub ConsultaDeEstadoDelCierreImprimeSuVoucher()
        With _Api.CierreLote
            .EmpCod = "EMP1"
            .TermCod = "T0001"
            Assert.True(.ConsultarEstadoCierre("419ef6ea-ee75-4b65-a77c-2d23910e2200"), .Respuesta.Estado)
            Assert.True(.Respuesta.Finalizado)
        End With
        Assert.Contains("***LOTE 9 CERRADO***", Impreso())
    End Sub
End Class
