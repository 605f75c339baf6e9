' Builds the request asking the device for its versions; the body holds only the command constant
' and APIVER before AgregarCabeceraYCRCMensajeFPOS wraps it.
Namespace FPOS
    Friend Class MensajeOpObtenerVersionesFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String

        Public Sub New(APIVER As String)
            MyBase.New()
            _APIVER = APIVER
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_OP_OBTENER_VERSIONES
            Msg = AgregarCampo(Msg, "APIVER", _APIVER)

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
