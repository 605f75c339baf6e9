' Builds one request in a chunked image transfer to the device. Each instance carries a single
' part: its number, byte count, part hash and data, together with the image name, total part count
' and a hash for the whole image. Fields follow the command constant in a fixed order, and the
' body is then passed to AgregarCabeceraYCRCMensajeFPOS.
Namespace FPOS
    Friend Class MensajeOpDescargarImagenFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _Nombre As String
        Private _CantPart As Integer
        Private _HashTotal As String
        Private _HashParte As String
        Private _CantBytes As Integer
        Private _NroParte As Integer
        Private _Dato As String

        ''' <summary>
        ''' Values are stored as given; nothing here checks that NroParte lies within CantPart or
        ''' that CantBytes matches the length of Dato.
        ''' </summary>
        Public Sub New(APIVER As String, Nombre As String, CantPart As Integer, HashTotal As String, HashParte As String, CantBytes As Integer, NroParte As Integer, Dato As String)
            MyBase.New()
            _APIVER = APIVER
            _Nombre = Nombre
            _CantPart = CantPart
            _HashTotal = HashTotal
            _HashParte = HashParte
            _CantBytes = CantBytes
            _NroParte = NroParte
            _Dato = Dato
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_OP_DESCARGAR_IMAGEN
            Msg = AgregarCampo(Msg, "APIVER", _APIVER)
            Msg = AgregarCampo(Msg, "NOMBRE", _Nombre)
            Msg = AgregarCampo(Msg, "CANTPART", _CantPart)
            Msg = AgregarCampo(Msg, "HASHTOTAL", _HashTotal)
            Msg = AgregarCampo(Msg, "HASHPARTE", _HashParte)
            Msg = AgregarCampo(Msg, "CANTBYTES", _CantBytes)
            Msg = AgregarCampo(Msg, "NROPARTE", _NroParte)
            Msg = AgregarCampo(Msg, "DATO", _Dato)

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
