' Frames the CCTRQC request for one numbered part, sending the API version and the part number
' given to the constructor.
Namespace FPOS
    Friend Class MensajeOpCedulaLeerCertificadoParteFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _NroParte As Integer

        Public Sub New(APIVER As String, NroParte As Integer)
            MyBase.New()

            _APIVER = APIVER
            _NroParte = NroParte

        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            'INSERTO EL COMANDO COMO PRIMER COMANDO 
            strMensaje = strMensaje & COMANDO_OP_CEDULA_CERTPART

            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)
            ' NroParte is converted to text by AgregarCampo's String parameter; for example, 3 is
            ' sent as "3". Its range is not checked here.
            strMensaje = AgregarCampo(strMensaje, "NROPARTE", _NroParte)

            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function

    End Class
End Namespace
