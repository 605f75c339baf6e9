' Builds the CFHRQC request from values captured at construction: version, a message, key
' reference, algorithm id, hash, a timeout and a flag. ObtenerMensajeFPOS appends them as fields
' in a fixed order and then frames the body through the base class.
Namespace FPOS
    Friend Class MensajeOpCedulaFirmarHashFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _MSG As String
        Private _KeyRef As String
        Private _AlgoID As String
        Private _Hash As String
        ''' <summary>
        ''' These two values are not strings; AgregarCampo's String parameter converts them
        ''' implicitly when the message is built.
        ''' </summary>
        Private _Timeout As Integer
        Private _RecordarPinVerificado As Boolean

        Public Sub New(APIVER As String, MSG As String, KeyRef As String, AlgoID As String, Hash As String, Timeout As Integer, RecordarPinVerificado As Boolean)
            MyBase.New()

            _APIVER = APIVER
            _MSG = MSG
            _KeyRef = KeyRef
            _AlgoID = AlgoID
            _Hash = Hash
            _Timeout = Timeout
            _RecordarPinVerificado = RecordarPinVerificado

        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            'INSERTO EL COMANDO COMO PRIMER COMANDO 
            strMensaje = strMensaje & COMANDO_OP_CEDULA_FIRMAR_HASH

            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)
            strMensaje = AgregarCampo(strMensaje, "MSG", _MSG)
            strMensaje = AgregarCampo(strMensaje, "KEYREF", _KeyRef)
            strMensaje = AgregarCampo(strMensaje, "ALGOID", _AlgoID)
            ' The hash travels in the field named DATO, not HASH.
            strMensaje = AgregarCampo(strMensaje, "DATO", _Hash)
            ' A timeout of 30 is sent as "30", and a RecordarPinVerificado of True is sent as
            ' "True", by VB's implicit conversion to String.
            strMensaje = AgregarCampo(strMensaje, "SEGTIMEOUT", _Timeout)
            strMensaje = AgregarCampo(strMensaje, "RECPIN", _RecordarPinVerificado)


            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function

    End Class
End Namespace
