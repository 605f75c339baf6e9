Namespace FPOS
    ''' <summary>
    ''' Reprint request. Besides the header fields, it embeds every transaction field as XML in
    ''' PRRRQCXML.
    ''' </summary>
    Friend Class MensajeReimprimirFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objTrn As IPOS.ITransaccion

        ''' <summary>
        ''' The transaction is only stored here; its fields are read when ObtenerMensajeFPOS runs,
        ''' so the message reflects their values at that time.
        ''' </summary>
        Public Sub New(Trn As IPOS.ITransaccion)
            objTrn = Trn
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            ' The command code leads the body, and each AgregarCampo call returns a new string
            ' that replaces Msg.
            Msg += COMANDO_REIMPRIMIR

            Msg = AgregarCampo(Msg, "APIVER", objTrn.ObtenerValorCampo("APIVER"))
            Msg = AgregarCampo(Msg, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
            Msg = AgregarCampo(Msg, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
            Msg = AgregarCampo(Msg, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
            Msg = AgregarCampo(Msg, "PRRRQCXML", ObtenerPRRRQCXMLByTransaccion(objTrn))

            ' Called once, after every field has been added, with the complete body as input.
            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

        ''' <summary>
        ''' Builds
        ''' &lt;PRRRQCXML&gt;&lt;MSGVERSION&gt;&lt;VALOR&gt;apiver&lt;/VALOR&gt;&lt;/MSGVERSION&gt;
        ''' followed by one &lt;NAME&gt;&lt;VALOR&gt;VALUE&lt;/VALOR&gt;&lt;/NAME&gt; per field,
        ''' with names and values upper-cased.
        ''' </summary>
        Private Function ObtenerPRRRQCXMLByTransaccion(objTrn As IPOS.ITransaccion) As String
            Dim XML = ""

            XML = "<PRRRQCXML>"

            XML += "<MSGVERSION>"
            ' APIVER is read here independently of the loop below, which may emit it again as its
            ' own element.
            XML += "<VALOR>" & objTrn.ObtenerValorCampo("APIVER") & "</VALOR>"
            XML += "</MSGVERSION>"

            For Each c In objTrn.ObtenerListaCampos()
                ' Example: a field named trnid with value ab12 becomes
                ' <TRNID><VALOR>AB12</VALOR></TRNID>, and fields appear in the order
                ' ObtenerListaCampos returns them.
                XML += "<" & c.NombreCampo.ToUpper & ">"
                XML += "<VALOR>" & c.ValorCampo.ToString.ToUpper & "</VALOR>"
                XML += "</" & c.NombreCampo.ToUpper & ">"
            Next

            XML += "</PRRRQCXML>"

            Return XML
        End Function

    End Class
End Namespace
