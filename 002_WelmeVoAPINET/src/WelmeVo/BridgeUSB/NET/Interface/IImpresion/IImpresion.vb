' Printer contract of the bridge: Imprimir takes type, name, copies and voucher text explicitly,
' and evtImprimiendo reports the printer name used.
Imports WelmeVo.API.NET
Namespace Global.WelmeVo.BridgeUSB.NET.Interface.IImpresion
Public Interface IImpresion
    Event evtImprimiendo(ByVal NomImpresora As String)

    Property PuertoImpresion As Integer
    Property ImpresoraPorDefecto As String
    Property CantidadCopiasPorDefecto As Integer
    Property TipoImpresoraPorDefecto As Integer

    Sub Imprimir(ByVal TipoImpresora As Integer, ByVal NomImpresora As String, _
                 ByVal Copias As Integer, ByVal DisVoucher As String)
End Interface
End Namespace
