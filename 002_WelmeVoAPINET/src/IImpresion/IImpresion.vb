' Printing contract taking one IDocumentoImpresion per Imprimir call, with print-type codes 0 and
' 9.
Namespace IImpresion
Public Interface IImpresion
    Enum TipoImpresion
        TIPO_IMPRESION_BRIDGE = 0
        TIPO_IMPRESION_NOIMPRIMIR = 9
    End Enum
    Sub Imprimir(ByVal objDocImpr As IDocumentoImpresion)

End Interface
End Namespace
