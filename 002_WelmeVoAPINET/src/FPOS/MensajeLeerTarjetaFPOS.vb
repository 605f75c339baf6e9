' Builds the AMSRQC request from a transaction. It appends only the version and four
' identification fields after the command code, then frames the body through the base class.
Namespace FPOS
    Friend Class MensajeLeerTarjetaFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objTrn As IPOS.ITransaccion

        Public Sub New(ByVal Trn As IPOS.ITransaccion)
            MyBase.New()
            objTrn = Trn
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""
            'INSERTO EL COMANDO COMO PRIMER COMANDO
            strMensaje = strMensaje & COMANDO_LEERTARJETA

            strMensaje = AgregarCampo(strMensaje, "APIVER", objTrn.ObtenerValorCampo("APIVER"))
            strMensaje = AgregarCampo(strMensaje, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
            strMensaje = AgregarCampo(strMensaje, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
            strMensaje = AgregarCampo(strMensaje, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
            strMensaje = AgregarCampo(strMensaje, "MULTIEMP", objTrn.ObtenerValorCampoSiExiste("MULTIEMP"))
            ' The body is just the command code plus five CAMPO/VALOR pairs, so the appended
            ' length counts only those characters.
            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje
        End Function

    End Class
End Namespace
