' Turns the outcome of a print job into the reply sent back to the device, carrying a numeric
' result code and a message after the command constant.
Namespace FPOS
    Friend Class MensajeResultImprimirFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _CodResp As Integer
        Private _MsgResp As String

        Public Sub New(objImpresion As DocumentoImpresionFPOS)
            Const NO_HAY_ERRROR = 0
            Const HAY_ERROR = 1

            ' A successful print yields code 0 with an empty message; a failure yields code 1 with
            ' MsgResultado trimmed and upper-cased.
            If objImpresion.Resultado Then
                _CodResp = NO_HAY_ERRROR
                _MsgResp = ""
            Else
                _CodResp = HAY_ERROR
                _MsgResp = Trim(objImpresion.MsgResultado).ToUpper
            End If

        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_RESULTADO_IMPRIMIR

            Msg = AgregarCampo(Msg, "CODRESP", _CodResp)
            Msg = AgregarCampo(Msg, "MSGRESP", _MsgResp)

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function
    End Class
End Namespace
