Namespace FPOS
    ''' <summary>
    ''' Builds the update download request (UPFRQC). FileDir is sent unchanged under FILEDIR.
    ''' </summary>
    Friend Class MensajeOpDescargarActualizacionFPOS
        Inherits absMensajeEnvioAlFPOS

        ''' <summary>
        ''' Kept exactly as given until ObtenerMensajeFPOS reads it; nothing in this class changes
        ''' either field after construction.
        ''' </summary>
        Private _APIVER As String
        Private _FileDir As String

        Public Sub New(APIVER As String, FileDir As String)
            MyBase.New()

            _APIVER = APIVER
            _FileDir = FileDir

        End Sub

        ''' <summary>
        ''' Rebuilds the string from scratch on each call, starting from the command constant and
        ''' passing each helper's result into the next helper.
        ''' </summary>
        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            strMensaje = strMensaje & COMANDO_OP_DESCARGAR_ACTUALIZACION

            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)
            strMensaje = AgregarCampo(strMensaje, "FILEDIR", _FileDir)


            ' Called last, so it receives the command followed by both fields.
            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function

    End Class
End Namespace
