' Frames the BVERQC command, carrying only the APIVER value given to the constructor.
Namespace FPOS
    Friend Class MensajeOpVersionBridgeFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String

        Public Sub New(ByVal APIVER As String)
            MyBase.New()

            _APIVER = APIVER


        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            strMensaje = strMensaje & COMANDO_OP_VERSION_BRIDGE

            ' With APIVER "2" the body is BVERQC<CAMPO>APIVER<VALOR>2<FS>, 31 characters long.
            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)


            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function

    End Class
End Namespace
