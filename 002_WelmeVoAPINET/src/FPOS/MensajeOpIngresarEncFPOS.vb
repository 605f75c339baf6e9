' Builds the request that prompts for an entry on the device. After the command constant it
' carries a title, description, timeout in seconds, beep count and image name, and the body is
' then wrapped through AgregarCabeceraYCRCMensajeFPOS.
Namespace FPOS
    Friend Class MensajeOpIngresarEncFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _Titulo As String
        Private _Descripcion As String
        Private _SegEspera As Integer
        Private _CantBeep As Integer
        Private _NombreImagen As String

        Sub New(APIVER As String, Titulo As String, Descripcion As String, SegEspera As Int32, CantBeep As Int32, NombreImagen As String)
            MyBase.New()
            _APIVER = APIVER
            _Titulo = Titulo
            _Descripcion = Descripcion
            _SegEspera = SegEspera
            _CantBeep = CantBeep
            _NombreImagen = NombreImagen
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_OP_INGRESAR_ENC
            Msg = AgregarCampo(Msg, "APIVER", _APIVER)
            Msg = AgregarCampo(Msg, "TITULO", _Titulo)
            Msg = AgregarCampo(Msg, "DESCRIPCION", _Descripcion)
            ' The wait is sent under the field name SEGTIMEOUT even though it is held as
            ' _SegEspera, so the field name, not the member name, is what goes into the message.
            Msg = AgregarCampo(Msg, "SEGTIMEOUT", _SegEspera)
            Msg = AgregarCampo(Msg, "CANTBEEP", _CantBeep)
            Msg = AgregarCampo(Msg, "NOMBREIMG", _NombreImagen)

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
