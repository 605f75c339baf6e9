' Frames the BRGRQC command, carrying only the APIVER value given to the constructor.
Namespace FPOS
    Friend Class MensajeOpActivarBridgeFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String

        Public Sub New(ByVal APIVER As String)
            MyBase.New()

            _APIVER = APIVER

        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            strMensaje = strMensaje & COMANDO_OP_ACTIVAR_BRIDGE

            ' An APIVER of "2" produces the 31-character body BRGRQC<CAMPO>APIVER<VALOR>2<FS>.
            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)

            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)
            Return strMensaje

        End Function

    End Class
End Namespace
