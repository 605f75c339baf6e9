' Builds the reply to a progress report from the device; its only field is CODRESP, taken
' unchanged from the constructor, before AgregarCabeceraYCRCMensajeFPOS wraps the body.
Namespace FPOS
    Friend Class MensajeResultReportarAvanceFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _CodResp As Integer

        Public Sub New(CodResp As Integer)
            MyBase.New()
            _CodResp = CodResp
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_RESULTADO_REPORTARAVANCEENAPI
            Msg = AgregarCampo(Msg, "CODRESP", _CodResp)
            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
