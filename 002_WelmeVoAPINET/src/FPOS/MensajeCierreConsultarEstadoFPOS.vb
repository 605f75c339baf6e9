' Builds the close status query request for the FPOS channel from a transaction.
' ObtenerMensajeFPOS writes the ACORQC command code first and appends identification fields read
' from the transaction. It then nests an XML rendering of every transaction field as one more
' field. Last, the base class wraps the body with delimiters and a length check.
Namespace FPOS
    Friend Class MensajeCierreConsultarEstadoFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objTrn As IPOS.ITransaccion

        Public Sub New(ByVal Trn As IPOS.ITransaccion)
            MyBase.New()
            objTrn = Trn
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String

            Dim strMensaje As String = ""
            'INSERTO EL COMANDO COMO PRIMER COMANDO
            strMensaje = strMensaje & COMANDO_CONSULTARESTADOCIE

            strMensaje = AgregarCampo(strMensaje, "APIVER", objTrn.ObtenerValorCampo("APIVER"))
            strMensaje = AgregarCampo(strMensaje, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
            strMensaje = AgregarCampo(strMensaje, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
            strMensaje = AgregarCampo(strMensaje, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
            strMensaje = AgregarCampo(strMensaje, "MULTIEMP", objTrn.ObtenerValorCampoSiExiste("MULTIEMP"))
            ' TOKEN is the one field this query sends that the close processing message leaves
            ' out; like APIVER and EMPCOD it is read with ObtenerValorCampo.
            strMensaje = AgregarCampo(strMensaje, "TOKEN", objTrn.ObtenerValorCampo("TOKEN"))
            strMensaje = AgregarCampo(strMensaje, "ACRRQCXML", ObtenerACRRQCXMLByTransaccion(objTrn))
            ' Framing must be the last step, because the length it appends counts exactly the text
            ' built up to this point.
            strMensaje = AgregarCabeceraYCRCMensajeFPOS(strMensaje)

            Return strMensaje
        End Function

        Private Function ObtenerACRRQCXMLByTransaccion(ByVal objTrn As IPOS.ITransaccion) As String

            Dim MensajeAEnviar As String = ""


            MensajeAEnviar = "<ACRRQCXML>"


            MensajeAEnviar += "<MSGVERSION>"
            MensajeAEnviar &= "<VALOR>" & objTrn.ObtenerValorCampo("APIVER") & "</VALOR>"
            MensajeAEnviar += "</MSGVERSION>"


            ' Each field becomes an element named by its upper-cased name, holding a VALOR child
            ' with the upper-cased value; for example, name pdvid with value ab becomes
            ' <PDVID><VALOR>AB</VALOR></PDVID>. An empty list leaves only the MSGVERSION element
            ' inside ACRRQCXML.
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
