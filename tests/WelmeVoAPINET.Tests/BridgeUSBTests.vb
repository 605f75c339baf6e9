''' <summary>
''' The facade over the USB bridge (TipoCnxPOS 1): a bridge stand-in that hosts the terminal
''' stand-in as EMP1/T0001, the fixture's EmpCod and TermCod.
''' </summary>
Public Class BridgeUSBTests
    Implements IDisposable

    Private ReadOnly _Cnx As New TerminalTCP()
    Private ReadOnly _Bridge As Bridge.ServidorBridgeUSB

    Public Sub New()
        _Bridge = New Bridge.ServidorBridgeUSB(0, "EMP1", "T0001", _Cnx.Terminal)
        ' Puerto is read only after Iniciar, and TipoCnxPOS 1 makes the facade reach the terminal
        ' through this bridge.
        _Bridge.Iniciar()
        _Cnx.Api.Configuracion.TipoCnxPOS = 1
        _Cnx.Api.Configuracion.PuertoPOS = _Bridge.Puerto
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Bridge.Detener()
        _Cnx.Dispose()
    End Sub

    <Fact>
    Public Sub GetVersionesPorElBridgeDevuelveLasDelTerminal()
        OperacionesTerminalTests.GetVersionesDevuelveLasDe(_Cnx)
    End Sub

    <Fact>
    Public Sub EmpCodQueElBridgeNoTieneFallaConCodigoYMensajeError()
        ' Only EmpCod changes, so the bridge lacks EMP9/T0001, and both the terminal and bridge
        ' requests fail with that pair in the newline-prefixed message.
        _Cnx.Api.Configuracion.EmpCod = "EMP9"
        Dim vSO As String = "", vApp As String = "", SN As String = "", Dispositivo As String = ""
        Assert.False(_Cnx.Api.GetVersiones(vSO, vApp, SN, Dispositivo))
        Assert.Equal(2, _Cnx.Api.CodigoError())
        Assert.Equal(Environment.NewLine & "TERMINAL EMP9/T0001 NO CONECTADO AL BRIDGE", _Cnx.Api.MensajeError())
        Dim Version As String = ""
        Assert.False(_Cnx.Api.GetVersionBridge(Version))
        Assert.Equal(Environment.NewLine & "TERMINAL EMP9/T0001 NO CONECTADO AL BRIDGE", _Cnx.Api.MensajeError())
    End Sub
End Class
