' Base for requests sent to the FPOS channel. Each subclass stores its inputs in its constructor;
' ObtenerMensajeFPOS then starts the body with a six-character command code, appends name/value
' pairs with AgregarCampo and finishes with AgregarCabeceraYCRCMensajeFPOS. The body is flat
' tag-delimited text, not XML: a name follows <CAMPO>, its value follows <VALOR>, and <FS> ends
' each pair. The wrapper puts <INICMD> and <FINCMD> around the body, followed by the body length
' after <LRC>.
Namespace FPOS
    Friend MustInherit Class absMensajeEnvioAlFPOS
        ''' <summary>
        ''' Every command code declared below is exactly six characters long, matching this value.
        ''' </summary>
        Protected Const LARGO_NOMBRE_COMANDO As Integer = 6

        Protected Const INICIO_ELEMENTO As String = "<"
        Protected Const FIN_ELEMENTO As String = ">"

        Protected Const PREFIJO_MENSAJE As String = "INICMD"
        Protected Const SUFIJO_MENSAJE As String = "FINCMD"
        Protected Const CAMPO_LRC As String = "LRC"
        ''' <summary>
        ''' The length appended after &lt;LRC&gt; is padded to this many digits.
        ''' </summary>
        Protected Const LARGO_LRC As Integer = 5

        Protected Const NOMBRE_CAMPO As String = "CAMPO"
        Protected Const VALOR_CAMPO As String = "VALOR"

        ''' <summary>
        ''' This marker closes each CAMPO/VALOR pair, so a body ends with &lt;FS&gt; whenever at
        ''' least one field was added.
        ''' </summary>
        Protected Const SEPARADOR_CAMPO As String = "FS"

        Protected Const COMANDO_RESULTADO_PEDIR_CAMPO As String = "ACARSP"
        Protected Const COMANDO_RESULTADO_REPORTARAVANCEENAPI As String = "ARARSP"

        Protected Const COMANDO_PING As String = "APIRQC"
        Protected Const COMANDO_RETORNARTARJETATRN As String = "ATJRQC"
        Protected Const COMANDO_PROCESARTRN As String = "ATRRQC"
        Protected Const COMANDO_CONFIRMARTRN As String = "ATCRQC"
        Protected Const COMANDO_CONSULTARCONFIRMACIONTRN As String = "ATORQC"
        Protected Const COMANDO_REVERSARTRN As String = "ARVRQC"
        Protected Const COMANDO_RESULTADO_IMPRIMIR As String = "PRNRSP"
        Protected Const COMANDO_PROCESARCIE As String = "ACRRQC"
        Protected Const COMANDO_CONSULTARESTADOCIE As String = "ACORQC"
        Protected Const COMANDO_REIMPRIMIR As String = "PRRRQC"
        Protected Const COMANDO_LEERTARJETA As String = "AMSRQC"
        Protected Const COMANDO_GESTIONAR_PIN_RSA As String = "RSARQC"

        Protected Const COMANDO_OP_CANCELAR As String = "CANRQC"
        Protected Const COMANDO_OP_OBTENER_VERSIONES As String = "VERRQC"
        Protected Const COMANDO_OP_REINICIAR As String = "REBRQC"
        Protected Const COMANDO_OP_INGRESAR_ALFA As String = "INARQC"
        Protected Const COMANDO_OP_INGRESAR_NUM As String = "INNRQC"
        Protected Const COMANDO_OP_INGRESAR_CONFIRMACION As String = "INCRQC"
        Protected Const COMANDO_OP_INGRESAR_FECH As String = "INFRQC"
        Protected Const COMANDO_OP_INGRESAR_ENC As String = "INERQC"
        Protected Const COMANDO_OP_DESCARGAR_IMAGEN As String = "DWIRQC"
        Protected Const COMANDO_OP_ACTIVAR_BRIDGE As String = "BRGRQC"
        Protected Const COMANDO_OP_VERSION_BRIDGE As String = "BVERQC"

        Protected Const COMANDO_OP_DESCARGAR_ACTUALIZACION As String = "UPFRQC"
        Protected Const COMANDO_OP_CEDULA_DATOS_BIOGRAFICOS As String = "CDBRQC"
        Protected Const COMANDO_OP_CEDULA_LIBERAR As String = "CLIRQC"
        Protected Const COMANDO_OP_CEDULA_MRZ As String = "CMRRQC"
        Protected Const COMANDO_OP_CEDULA_NRODOC As String = "CNDRQC"
        Protected Const COMANDO_OP_CEDULA_CERTPART As String = "CCTRQC"
        Protected Const COMANDO_OP_CEDULA_MATCH_ON_CARD As String = "CMCRQC"
        Protected Const COMANDO_OP_CEDULA_FIRMAR_HASH As String = "CFHRQC"
        Protected Const COMANDO_OP_CEDULA_FOTOPART As String = "CLFRQC"


        Protected Const COMANDO_OP_LEER_BANDA As String = "BANRQC"
        Protected Const COMANDO_OP_STM As String = "STMRQC"


        ''' <summary>
        ''' Each subclass returns its complete framed request, with the command code as the first
        ''' text of the body, ahead of any field.
        ''' </summary>
        Public MustOverride Function ObtenerMensajeFPOS() As String

        ''' <summary>
        ''' Produces &lt;INICMD&gt;body&lt;FINCMD&gt;&lt;LRC&gt;nnnnn, where nnnnn is the body's
        ''' character count left-padded with zeros to LARGO_LRC digits; the delimiters themselves
        ''' are not counted. A 31-character body gives 00031, and an empty or Nothing body gives
        ''' 00000 because Len returns 0 for both. A body longer than 99999 characters yields more
        ''' than five digits, since PadLeft never truncates.
        ''' </summary>
        Protected Function AgregarCabeceraYCRCMensajeFPOS(Msg As String)
            Dim strAux As String = ""

            'AGREGO EL PREFIJO
            strAux = strAux & "<" & PREFIJO_MENSAJE & ">"
            'AGREGO EL MENSAJE
            strAux = strAux & Msg
            'AGREGO EL SUFIJO
            strAux = strAux & "<" & SUFIJO_MENSAJE & ">"

            ''AGREGO EL VERIFICADOR
            strAux = strAux & "<" & CAMPO_LRC & ">"
            'CALCULO EL VERIFICADOR
            strAux = strAux & Len(Msg).ToString.Trim.PadLeft(LARGO_LRC, "0"c)
            Return strAux
        End Function



        ''' <summary>
        ''' Appends one pair as &lt;CAMPO&gt;name&lt;VALOR&gt;value&lt;FS&gt;; for example, APIVER
        ''' with value 2 adds 25 characters. Values are inserted as given, with no escaping. A
        ''' Nothing value concatenates as empty text, and Integer or Boolean arguments reach this
        ''' String parameter through implicit conversion.
        ''' </summary>
        Protected Function AgregarCampo(ByVal strMensaje As String, NombreCampo As String, ValorCampo As String) As String
            strMensaje = strMensaje & "<" & NOMBRE_CAMPO & ">" & NombreCampo
            strMensaje = strMensaje & "<" & VALOR_CAMPO & ">" & ValorCampo
            strMensaje = strMensaje & "<" & SEPARADOR_CAMPO & ">"
            Return strMensaje

        End Function

        ''' <summary>
        ''' Protected so that only subclasses construct it. Each subclass calls MyBase.New() first
        ''' and then stores its own inputs.
        ''' </summary>
        Protected Sub New()
        End Sub
    End Class

End Namespace
