' Builds the close processing request under the ACRRQC command code. It sends identification
' fields read from the transaction, then an ACRRQCXML field holding every transaction field as
' XML, and finally hands the body to the base class for framing. The field sequence matches the
' status query except that TOKEN is not sent.
Namespace FPOS
    Friend Class MensajeCierreProcesarFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objTrn As IPOS.ITransaccion


        Public Sub New(ByVal Trn As IPOS.ITransaccion)
            MyBase.New()
            objTrn = Trn
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""
            'INSERTO EL COMANDO COMO PRIMER COMANDO
            strMensaje = strMensaje & COMANDO_PROCESARCIE

            ' Fields follow the command code in a fixed order. APIVER and EMPCOD use
            ' ObtenerValorCampo, while TERMCOD, PDVID and MULTIEMP use the
            ' ObtenerValorCampoSiExiste variant.
            strMensaje = AgregarCampo(strMensaje, "APIVER", objTrn.ObtenerValorCampo("APIVER"))
            strMensaje = AgregarCampo(strMensaje, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
            strMensaje = AgregarCampo(strMensaje, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
            strMensaje = AgregarCampo(strMensaje, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
            strMensaje = AgregarCampo(strMensaje, "MULTIEMP", objTrn.ObtenerValorCampoSiExiste("MULTIEMP"))
            strMensaje = AgregarCampo(strMensaje, "ACRRQCXML", ObtenerACRRQCXMLByTransaccion(objTrn))
            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje
        End Function

        Private Function ObtenerACRRQCXMLByTransaccion(ByVal objTrn As IPOS.ITransaccion) As String

            Dim MensajeAEnviar As String = ""


            MensajeAEnviar = "<ACRRQCXML>"

            ' The version is written as MSGVERSION before the loop emits the field list, so if
            ' that list also holds APIVER, the same value appears twice in the XML.
            MensajeAEnviar += "<MSGVERSION>"
            MensajeAEnviar &= "<VALOR>" & objTrn.ObtenerValorCampo("APIVER") & "</VALOR>"
            MensajeAEnviar += "</MSGVERSION>"

            For Each objTrnCampo As IPOS.ITransaccionCampo In objTrn.ObtenerListaCampos

                MensajeAEnviar += "<" & objTrnCampo.NombreCampo.ToUpper & ">"
                MensajeAEnviar += "<VALOR>" & objTrnCampo.ValorCampo.ToString.ToUpper & "</VALOR>"
                MensajeAEnviar += "</" & objTrnCampo.NombreCampo.ToUpper & ">"

            Next

            MensajeAEnviar += "</ACRRQCXML>"

            Return MensajeAEnviar
        End Function

    End Class

End Namespace
