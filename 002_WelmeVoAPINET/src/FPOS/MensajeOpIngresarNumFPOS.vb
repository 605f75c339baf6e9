' Builds the request that prompts for a numeric entry on the device. It sends the title,
' description and timeout together with a minimum and maximum length, then wraps the body through
' AgregarCabeceraYCRCMensajeFPOS.
Namespace FPOS
    Friend Class MensajeOpIngresarNumFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _Titulo As String
        Private _Descripcion As String
        Private _SegEspera As Integer
        Private _LargoMin As Integer
        Private _LargoMax As Integer

        Public Sub New(APIVER As String, Titulo As String, Descripcion As String, SegEspera As Integer, LargoMin As Integer, LargoMax As Integer)
            MyBase.New()
            _APIVER = APIVER
            _Titulo = Titulo
            _Descripcion = Descripcion
            _SegEspera = SegEspera
            _LargoMin = LargoMin
            _LargoMax = LargoMax
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_OP_INGRESAR_NUM
            Msg = AgregarCampo(Msg, "APIVER", _APIVER)
            Msg = AgregarCampo(Msg, "TITULO", _Titulo)
            Msg = AgregarCampo(Msg, "DESCRIPCION", _Descripcion)
            Msg = AgregarCampo(Msg, "SEGTIMEOUT", _SegEspera)
            ' The length bounds are forwarded as passed; the constructor does not check that
            ' LargoMin is at most LargoMax or that either is non-negative, so callers must supply
            ' a consistent pair.
            Msg = AgregarCampo(Msg, "LARGOMIN", _LargoMin)
            Msg = AgregarCampo(Msg, "LARGOMAX", _LargoMax)

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
