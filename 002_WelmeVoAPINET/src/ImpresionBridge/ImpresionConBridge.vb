Namespace ImpresionBridge

    ''' <summary>
    ''' Prints at the point of sale through the print bridge at Direccion:Puerto. Each voucher
    ''' goes on its own connection the way CnxTCPDirectoAlPOS reaches the terminal (framed between
    ''' its SEPARADOR_INICIO and SEPARADOR_FIN with FMSeparaInicYSeparaFin, code page 1252, at most
    ''' SegsTimeout seconds). The message is four parts joined by SEPARADOR_PARTES (a line feed):
    ''' TipoImpresora, NomImpresora, Copias and DisVoucher, the voucher last, so its own line
    ''' breaks stay in it. The bridge answers two parts: a code, 0 when it printed, and a message.
    ''' No failure is thrown, an unreachable bridge included: it is left in Resultado False and
    ''' MsgResultado, which FPOS then answers to the terminal in PRNRSP.
    ''' </summary>
    Public Class ImpresionConBridge
        Implements IImpresion.IImpresion

        Public Const SEPARADOR_PARTES As String = vbLf

        Private ReadOnly _Direccion As String
        Private ReadOnly _Puerto As Integer
        Private ReadOnly _SegsTimeout As Integer

        Public Sub New(ByVal Direccion As String, ByVal Puerto As Integer, ByVal SegsTimeout As Integer)
            _Direccion = Direccion
            _Puerto = Puerto
            _SegsTimeout = SegsTimeout
        End Sub

        Public Sub Imprimir(ByVal objDocImpr As IImpresion.IDocumentoImpresion) Implements IImpresion.IImpresion.Imprimir
            Try
                Dim objCnx As New CnxPOSTCPDirecto.CnxTCPDirectoAlPOS()
                objCnx.IP = _Direccion
                objCnx.Puerto = _Puerto
                objCnx.SegundosTimeout = _SegsTimeout
                Dim Mensaje As String = String.Join(SEPARADOR_PARTES, objDocImpr.TipoImpresora, objDocImpr.NomImpresora, objDocImpr.Copias, objDocImpr.DisVoucher)
                Dim Respuesta() As String = objCnx.EnviarDatosAlPOS(Mensaje).Split({SEPARADOR_PARTES}, 2, StringSplitOptions.None)
                objDocImpr.Resultado = (Respuesta(0) = "0")
                objDocImpr.MsgResultado = If(Respuesta.Length > 1, Respuesta(1), "")
            Catch ex As Exception
                objDocImpr.Resultado = False
                objDocImpr.MsgResultado = "NO SE PUDO IMPRIMIR EN " & _Direccion & ":" & _Puerto & " - " & ex.GetBaseException.Message
            End Try
        End Sub

    End Class

End Namespace
