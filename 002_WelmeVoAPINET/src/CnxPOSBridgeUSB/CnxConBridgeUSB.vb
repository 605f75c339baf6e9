Namespace CnxPOSBridgeUSB

    ''' <summary>
    ''' Reaches a terminal plugged in by USB through the bridge program, which serves several of
    ''' them: each message goes to the bridge as CnxTCPDirectoAlPOS sends it, prefixed with the
    ''' terminal's address "EmpCod|TermCod|", and the bridge returns that terminal's reply.
    ''' </summary>
    Public Class CnxConBridgeUSB
        Inherits CnxPOSTCPDirecto.CnxTCPDirectoAlPOS

        Public Const SEPARADOR_DIRECCION As String = "|"

        Protected Overrides Function ArmarMensaje(ByVal strMensaje As String) As String
            Return _EmpCod & SEPARADOR_DIRECCION & _TermCod & SEPARADOR_DIRECCION & strMensaje
        End Function

        Public Overrides Function TipoConexion() As IConexionPOS.IConexionPOS.TipoCnxPOS
            Return IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_USBBRIGE
        End Function

    End Class

End Namespace
