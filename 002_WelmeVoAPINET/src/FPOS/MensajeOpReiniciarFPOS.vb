Namespace FPOS
    ''' <summary>
    ''' Builds the restart request (REBRQC). The identifiers come from constructor arguments, not
    ''' from a transaction.
    ''' </summary>
    Friend Class MensajeOpReiniciarFPOS
        Inherits absMensajeEnvioAlFPOS

        ''' <summary>
        ''' Each identifier is set once by the constructor and only read by ObtenerMensajeFPOS.
        ''' </summary>
        Private _APIVER As String
        Private _EMPCOD As String
        Private _TERMCOD As String
        Private _PDVID As String

        Public Sub New(ByVal APIVER As String, ByVal EMPCOD As String, ByVal TERMCOD As String, ByVal PDVID As String)
            MyBase.New()

            _APIVER = APIVER
            _EMPCOD = EMPCOD
            _TERMCOD = TERMCOD
            _PDVID = PDVID


        End Sub

        ''' <summary>
        ''' The string goes through each helper in turn, so the order here (APIVER, EMPCOD, TERMCOD,
        ''' PDVID) is the order in which the helpers receive the fields.
        ''' </summary>
        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""

            strMensaje = strMensaje & COMANDO_OP_REINICIAR

            strMensaje = AgregarCampo(strMensaje, "APIVER", _APIVER)
            strMensaje = AgregarCampo(strMensaje, "EMPCOD", _EMPCOD)
            strMensaje = AgregarCampo(strMensaje, "TERMCOD", _TERMCOD)
            strMensaje = AgregarCampo(strMensaje, "PDVID", _PDVID)

            ' Runs only after all four fields are appended, so its input is the complete body.
            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje

        End Function

    End Class
End Namespace
