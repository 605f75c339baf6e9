Imports WelmeVo.API.NET.Operaciones

''' <summary>
''' The Operaciones facade configured for TCP direct against the terminal stand-in, started here
''' on a free port of 127.0.0.1.
''' </summary>
Public Class TerminalTCP
    Implements IDisposable

    Public ReadOnly Terminal As New Terminal.Terminal()
    Public ReadOnly Servidor As Terminal.ServidorTCP
    Public ReadOnly Api As New TransActAPI_Operaciones_v400()

    Public Sub New()
        Servidor = New Terminal.ServidorTCP(0, AddressOf Terminal.Responder)
        Servidor.Iniciar()
        With Api.Configuracion
            .ModoEmulacion = False
            .TipoCnxPOS = 0
            .DireccionPOS = "127.0.0.1"
            .PuertoPOS = Servidor.Puerto
            .SegsTimeoutPOS = 5
            .EmpCod = "EMP1"
            .TermCod = "T0001"
            .PDVId = "PDV1"
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Servidor.Detener()
    End Sub
End Class
