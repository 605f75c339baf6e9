' Frames the CMRRQC command with only the APIVER field given to the constructor.
Namespace FPOS
    Friend Class MensajeOpCedulaLeerMRZFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String

        Public Sub New(APIVER As String)
            MyBase.New()

            _APIVER = APIVER

        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            'INSERTO EL COMANDO COMO PRIMER COMANDO 
            strMensaje = strMensaje & COMANDO_OP_CEDULA_MRZ

            ' APIVER is inserted as given; a Nothing value leaves the field empty between <VALOR>
            ' and <FS>.
            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)

            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function

    End Class
End Namespace
