' Builds the RSARQC request from a transaction: identification fields first, then the sale plan
' and operation values, then the base class framing. No ACRRQCXML or version field is included.
Namespace FPOS
    Friend Class MensajeGestionarPinRSAFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objTrn As IPOS.ITransaccion

        Public Sub New(ByVal Trn As IPOS.ITransaccion)
            MyBase.New()
            objTrn = Trn
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""
            'INSERTO EL COMANDO COMO PRIMER COMANDO
            strMensaje = strMensaje & COMANDO_GESTIONAR_PIN_RSA

            ' Unlike the other transaction-based messages, this one sends no APIVER field, so its
            ' body starts with EMPCOD right after the command code.
            strMensaje = AgregarCampo(strMensaje, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
            strMensaje = AgregarCampo(strMensaje, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
            strMensaje = AgregarCampo(strMensaje, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
            strMensaje = AgregarCampo(strMensaje, "MULTIEMP", objTrn.ObtenerValorCampoSiExiste("MULTIEMP"))

            ' PLANVTAID and OPERACION are read with ObtenerValorCampo, not the SiExiste variant
            ' used for the three identifiers above.
            strMensaje = AgregarCampo(strMensaje, "PLANVTAID", objTrn.ObtenerValorCampo("PLANVTAID"))
            strMensaje = AgregarCampo(strMensaje, "OPERACION", objTrn.ObtenerValorCampo("OPERACION"))
            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)


            Return strMensaje
        End Function


    End Class
End Namespace
