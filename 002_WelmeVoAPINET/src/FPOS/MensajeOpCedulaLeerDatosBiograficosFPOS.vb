' Builds the outgoing request that asks the device to read biographical data from an identity
' card. The body is the command constant followed by the APIVER and SEGTIMEOUT fields, and the
' finished body is handed to AgregarCabeceraYCRCMensajeFPOS before it is returned.
Namespace FPOS
    Friend Class MensajeOpCedulaLeerDatosBiograficosFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _SegEspera As Integer

        Public Sub New(APIVER As String, SegEspera As Integer)
            MyBase.New()
            _APIVER = APIVER
            _SegEspera = SegEspera
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_OP_CEDULA_DATOS_BIOGRAFICOS
            Msg = AgregarCampo(Msg, "APIVER", _APIVER)
            Msg = AgregarCampo(Msg, "SEGTIMEOUT", _SegEspera)

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
