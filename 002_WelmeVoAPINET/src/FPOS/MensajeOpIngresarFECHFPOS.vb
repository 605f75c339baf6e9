' Builds the request that prompts for a date on the device within a minimum and maximum bound. It
' sends these bounds alongside the title, description and timeout fields and wraps the body
' through AgregarCabeceraYCRCMensajeFPOS.
Namespace FPOS
    Friend Class MensajeOpIngresarFECHFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _Titulo As String
        Private _Descripcion As String
        Private _SegEspera As Integer
        Private _FechaMin As Date
        Private _FechaMax As Date

        Sub New(APIVER As String, Titulo As String, Descripcion As String, SegEspera As Int32, FechaMin As Date, FechaMax As Date)
            MyBase.New()
            _APIVER = APIVER
            _Titulo = Titulo
            _Descripcion = Descripcion
            _SegEspera = SegEspera
            _FechaMin = FechaMin
            _FechaMax = FechaMax
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            ' Both bounds become eight-character text made of a two-digit day, a two-digit month
            ' and a four-digit year with no separators, so the time part of each Date is dropped
            ' before sending.
            Dim FMin = Format(_FechaMin, "ddMMyyyy")
            Dim FMax = Format(_FechaMax, "ddMMyyyy")

            Msg += COMANDO_OP_INGRESAR_FECH
            Msg = AgregarCampo(Msg, "APIVER", _APIVER)
            Msg = AgregarCampo(Msg, "TITULO", _Titulo)
            Msg = AgregarCampo(Msg, "DESCRIPCION", _Descripcion)
            Msg = AgregarCampo(Msg, "SEGTIMEOUT", _SegEspera)
            Msg = AgregarCampo(Msg, "FECHAMIN", FMin)
            Msg = AgregarCampo(Msg, "FECHAMAX", FMax)

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
