' Builds the request that submits a transaction for processing. Header-like fields come straight
' from the ITransaccion, and two optional flags are added only when present. The remaining
' transaction fields are packed into an ATRRQCXML string built by ObtenerATRRQCXMLByTransaccion.
' CampoSeEnvia keeps MULTITRANS and APAGARCTLS out of that string, so they travel only as
' top-level fields.
Imports System.Threading

Namespace FPOS
    Friend Class MensajeTrnProcesarFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objTrn As Global.WelmeVo.API.NET.IPOS.ITransaccion

        Public Sub New(Trn As IPOS.ITransaccion)
            objTrn = Trn
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_PROCESARTRN

            Msg = AgregarCampo(Msg, "APIVER", objTrn.ObtenerValorCampo("APIVER"))
            Msg = AgregarCampo(Msg, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
            Msg = AgregarCampo(Msg, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
            Msg = AgregarCampo(Msg, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
            Msg = AgregarCampo(Msg, "MULTIEMP", objTrn.ObtenerValorCampoSiExiste("MULTIEMP"))
            Msg = AgregarCampo(Msg, "OPERACION", objTrn.ObtenerValorCampo("OPERACION").ToString.ToUpper)
            Dim MultiTrans As String = objTrn.ObtenerValorCampoSiExiste("MULTITRANS")
            ' A missing or empty MULTITRANS means the field is not sent at all; when it is
            ' present, its text is converted to Boolean to decide whether to pause.
            If Not String.IsNullOrEmpty(MultiTrans) Then
                Msg = AgregarCampo(Msg, "MULTITRANS", MultiTrans)
                'Esperamos 50ms aprox. para que lee el tag antes de comprar el siguiente tag
                If MultiTrans Then Thread.Sleep(50)
            End If
            Dim ApagarCtls As String = objTrn.ObtenerValorCampoSiExiste("APAGARCTLS")
            If Not String.IsNullOrEmpty(ApagarCtls) Then
                Msg = AgregarCampo(Msg, "APAGARCTLS", ApagarCtls)
            End If
            Msg = AgregarCampo(Msg, "ATRRQCXML", ObtenerATRRQCXMLByTransaccion(objTrn))

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

        ''' <summary>
        ''' After a leading MSGVERSION element holding APIVER, each field that passes CampoSeEnvia
        ''' gets its own element wrapping a VALOR element, with names and values upper-cased.
        ''' Example: a field MONTO with value 10.5 becomes
        ''' &lt;MONTO&gt;&lt;VALOR&gt;10.5&lt;/VALOR&gt;&lt;/MONTO&gt;.
        ''' </summary>
        Private Function ObtenerATRRQCXMLByTransaccion(objTrn As IPOS.ITransaccion) As String
            Dim XML = ""

            XML = "<ATRRQCXML>"

            XML += "<MSGVERSION>"
            XML += "<VALOR>" & objTrn.ObtenerValorCampo("APIVER") & "</VALOR>"
            XML += "</MSGVERSION>"

            For Each c In objTrn.ObtenerListaCampos()

                If CampoSeEnvia(c.NombreCampo) Then
                    XML += "<" & c.NombreCampo.ToUpper & ">"
                    XML += "<VALOR>" & c.ValorCampo.ToString.ToUpper & "</VALOR>"
                    XML += "</" & c.NombreCampo.ToUpper & ">"
                End If
            Next

            XML += "</ATRRQCXML>"

            Return XML
        End Function

        ''' <summary>
        ''' The comparison is exact, so only fields named in upper case as MULTITRANS or APAGARCTLS
        ''' are excluded from the XML.
        ''' </summary>
        Private Function CampoSeEnvia(NombreCampo As String) As Boolean
            Dim lstCamposElim As New List(Of String)({"MULTITRANS", "APAGARCTLS"})

            If lstCamposElim.Contains(NombreCampo) Then
                Return False
            End If

            Return True
        End Function

    End Class
End Namespace
