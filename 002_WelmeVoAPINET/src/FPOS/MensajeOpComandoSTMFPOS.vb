' Frames the STMRQC request, passing a caller-chosen command string and its input data through as
' fields after the API version.
Namespace FPOS
    Friend Class MensajeOpComandoSTMFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _Comando As String
        Private _DatoEntrada As String

        Public Sub New(APIVER As String, Comando As String, DatoEntrada As String)
            MyBase.New()

            _APIVER = APIVER
            _Comando = Comando
            _DatoEntrada = DatoEntrada

        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            strMensaje = strMensaje & COMANDO_OP_STM

            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)
            ' The caller's command goes in a field named COMANDO, and its input goes in DATO. Both
            ' are inserted unchanged and unchecked.
            strMensaje = AgregarCampo(strMensaje, "COMANDO", _Comando)
            strMensaje = AgregarCampo(strMensaje, "DATO", _DatoEntrada)

            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function
    End Class
End Namespace
