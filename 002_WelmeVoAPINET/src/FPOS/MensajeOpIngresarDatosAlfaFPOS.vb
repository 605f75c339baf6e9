' Frames the INARQC prompt request with a title, a description, a wait in seconds and minimum and
' maximum lengths, all captured by the constructor and written after the API version.
Namespace FPOS
    Friend Class MensajeOpIngresarDatosAlfaFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _Titulo As String
        Private _Descripcion As String
        Private _SegEspera As Integer
        Private _LargoMin As Integer
        Private _LargoMax As Integer

        ''' <summary>
        ''' LargoMin and LargoMax are stored as given; nothing here checks that they are
        ''' non-negative or that the minimum does not exceed the maximum.
        ''' </summary>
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

            Dim strMensaje As String = ""

            'INSERTO EL COMANDO COMO PRIMER COMANDO 
            strMensaje = strMensaje & COMANDO_OP_INGRESAR_ALFA

            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)
            strMensaje = AgregarCampo(strMensaje, "TITULO", _Titulo)
            strMensaje = AgregarCampo(strMensaje, "DESCRIPCION", _Descripcion)
            strMensaje = AgregarCampo(strMensaje, "SEGTIMEOUT", _SegEspera)
            ' The two lengths are written in min-then-max order as LARGOMIN and LARGOMAX; for
            ' example, 4 and 10 are sent as "4" and "10".
            strMensaje = AgregarCampo(strMensaje, "LARGOMIN", _LargoMin)
            strMensaje = AgregarCampo(strMensaje, "LARGOMAX", _LargoMax)

            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function

    End Class
End Namespace
