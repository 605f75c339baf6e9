Public Class OperacionesTerminalTests
    Implements IClassFixture(Of TerminalTCP)

    Private ReadOnly _Cnx As TerminalTCP

    Public Sub New(ByVal Cnx As TerminalTCP)
        _Cnx = Cnx
    End Sub

    <Fact>
    Public Sub GetVersionesDevuelveLasDelTerminal()
        Dim vSO As String = "", vApp As String = "", SN As String = "", Dispositivo As String = ""
        Assert.True(_Cnx.Api.GetVersiones(vSO, vApp, SN, Dispositivo), _Cnx.Api.MensajeError)
        Assert.Equal({_Cnx.Terminal.VersionSO, _Cnx.Terminal.VersionApp, _Cnx.Terminal.NroSerie, _Cnx.Terminal.Modelo}, {vSO, vApp, SN, Dispositivo})
    End Sub
End Class
