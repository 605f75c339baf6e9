' Describes one print job: printer type and name, copies and voucher text, plus writable result
' flag and message.
Namespace IImpresion
Public Interface IDocumentoImpresion
    Property NroSerie        As String
    Property AppVer          As Integer
    Property TipoImpresora   As Integer
    Property NomImpresora    As String
    Property Copias          As Integer
    Property DisVoucher      As String
    Property Resultado       As Boolean
    Property MsgResultado    As String
End Interface
End Namespace
