' Frames the CMCRQC request. It sends the API version, the CI value and the Minucias text captured
' by the constructor, and frames the body through the base class.
Namespace FPOS
    Friend Class MensajeOpCedulaMatchOnCardFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _Minucias As String
        Private _CI As String

        ''' <summary>
        ''' The constructor takes CI before Minucias. The message writes them in the same order,
        ''' after APIVER.
        ''' </summary>
        Public Sub New(APIVER As String, CI As String, Minucias As String)
            MyBase.New()

            _APIVER = APIVER
            _CI = CI
            _Minucias = Minucias

        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            'INSERTO EL COMANDO COMO PRIMER COMANDO 
            strMensaje = strMensaje & COMANDO_OP_CEDULA_MATCH_ON_CARD

            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)
            strMensaje = AgregarCampo(strMensaje, "CI", _CI)
            strMensaje = AgregarCampo(strMensaje, "MINUCIAS", _Minucias)

            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function

    End Class
End Namespace
