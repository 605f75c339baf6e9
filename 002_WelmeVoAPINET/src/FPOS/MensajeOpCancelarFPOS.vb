' Frames the CANRQC command with a single APIVER field taken from the constructor.
Namespace FPOS
    Friend Class MensajeOpCancelarFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String

        Public Sub New(ByVal APIVER As String)
            MyBase.New()

            _APIVER = APIVER


        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            'INSERTO EL COMANDO COMO PRIMER COMANDO 
            strMensaje = strMensaje & COMANDO_OP_CANCELAR

            ' With APIVER "2" the body is CANRQC<CAMPO>APIVER<VALOR>2<FS>, 31 characters long, so
            ' the framed result ends in <LRC>00031.
            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)

            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)
            Return strMensaje

        End Function


    End Class
End Namespace
