' Builds the reply to a field request from the device, copying the response code, message, field
' key, value and cancel flag from the SolicitudCampoEnApiFPOS instance.
Namespace FPOS
    Friend Class MensajeResultPedirCampoFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objSol As SolicitudCampoEnApiFPOS

        Public Sub New(Sol As SolicitudCampoEnApiFPOS)
            objSol = Sol
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_RESULTADO_PEDIR_CAMPO

            ' Every text value is trimmed and upper-cased before sending; Cancelado becomes TRUE
            ' or FALSE through ToString.ToUpper.
            Msg = AgregarCampo(Msg, "CODRESP", Trim(objSol.CodResp).ToUpper)
            Msg = AgregarCampo(Msg, "MSGRESP", Trim(objSol.MsgResp).ToUpper)
            Msg = AgregarCampo(Msg, "KEY", objSol.WFCampoKey.ToString.Trim.ToUpper)
            Msg = AgregarCampo(Msg, VALOR_CAMPO, Trim(objSol.Valor).ToUpper)
            Msg = AgregarCampo(Msg, "CANCELADO", objSol.Cancelado.ToString.ToUpper)

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
