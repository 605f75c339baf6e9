' Frames the INCRQC prompt request with a title, a description and a wait in seconds supplied to
' the constructor, after the API version.
Namespace FPOS
    Friend Class MensajeOpIngresarConfirmacionFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _Titulo As String
        Private _Descripcion As String
        Private _SegEspera As Integer

        Public Sub New(APIVER As String, Titulo As String, Descripcion As String, SegEspera As Integer)
            MyBase.New()

            _APIVER = APIVER
            _Titulo = Titulo
            _Descripcion = Descripcion
            _SegEspera = SegEspera

        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            'INSERTO EL COMANDO COMO PRIMER COMANDO 
            strMensaje = strMensaje & COMANDO_OP_INGRESAR_CONFIRMACION

            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)
            strMensaje = AgregarCampo(strMensaje, "TITULO", _Titulo)
            strMensaje = AgregarCampo(strMensaje, "DESCRIPCION", _Descripcion)
            ' SegEspera is sent under SEGTIMEOUT, the same field name the hash-signing message
            ' uses for its timeout. It is converted to text implicitly, so 60 is sent as "60".
            strMensaje = AgregarCampo(strMensaje, "SEGTIMEOUT", _SegEspera)

            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function

    End Class
End Namespace
