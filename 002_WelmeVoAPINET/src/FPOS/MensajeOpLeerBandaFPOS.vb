' Frames the BANRQC request with the API version, ENCPP, a wait in seconds and a certificate name
' taken from the constructor. The NADKEY and IDLEC fields are also written into the body, and the
' base class frames the result.
Namespace FPOS
    Friend Class MensajeOpLeerBandaFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _ENCPP As Integer
        Private _NADKEY As String
        Private _segEspera As Integer
        Private _NOMCERT As String
        Private _IDLEC As String
        Private _ClaveMaster As String

        Public Sub New(APIVER As String, ENCPP As Integer, segEspera As Integer, NOMCERT As String)
            MyBase.New()

            _APIVER = APIVER
            _ENCPP = ENCPP
            _segEspera = segEspera
            _NOMCERT = NOMCERT

        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            strMensaje = strMensaje & COMANDO_OP_LEER_BANDA

            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)
            ' ENCPP is an Integer and is converted to text implicitly when it is appended.
            strMensaje = AgregarCampo(strMensaje, "ENCPP", _ENCPP)
            strMensaje = AgregarCampo(strMensaje, "NADKEY", _NADKEY)
            ' The wait is sent under SECS here, not the SEGTIMEOUT name used by the prompt and
            ' signing messages.
            strMensaje = AgregarCampo(strMensaje, "SECS", _segEspera)
            strMensaje = AgregarCampo(strMensaje, "NOMCERT", _NOMCERT)
            strMensaje = AgregarCampo(strMensaje, "IDLEC", _IDLEC)

            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function


    End Class
End Namespace
