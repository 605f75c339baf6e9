' A plain set of auto-properties implementing IImpresion.IDocumentoImpresion with no logic of its
' own: integers start at 0, strings at Nothing and Resultado at False, and callers read and write
' the values as they choose.
Namespace FPOS
    Public Class DocumentoImpresionFPOS
        Implements IImpresion.IDocumentoImpresion

        Public Property AppVer As Integer Implements IImpresion.IDocumentoImpresion.AppVer

        Public Property Copias As Integer Implements IImpresion.IDocumentoImpresion.Copias

        Public Property DisVoucher As String Implements IImpresion.IDocumentoImpresion.DisVoucher

        Public Property NomImpresora As String Implements IImpresion.IDocumentoImpresion.NomImpresora

        Public Property NroSerie As String Implements IImpresion.IDocumentoImpresion.NroSerie

        Public Property TipoImpresora As Integer Implements IImpresion.IDocumentoImpresion.TipoImpresora

        ''' <summary>
        ''' Nothing in this class sets Resultado or MsgResultado, so a document nobody has updated
        ''' reads as failed (False) with no message.
        ''' </summary>
        Public Property Resultado As Boolean Implements IImpresion.IDocumentoImpresion.Resultado

        Public Property MsgResultado As String Implements IImpresion.IDocumentoImpresion.MsgResultado
    End Class
End Namespace
