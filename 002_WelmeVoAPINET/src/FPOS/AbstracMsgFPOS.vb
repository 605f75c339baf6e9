' Wraps each kind of response that FPOS sends back in its own class, which is built from the raw
' response string and exposes that response's fields. Every constructor first asks the base class
' for the message type found in the string and throws if it is not the type the class represents,
' so an object only exists for a matching response. Field values are read by splitting the string
' into a name/value dictionary with ObtenerCamposMensaje and looking up each name with
' ObtenerValorCampo. Most classes parse in the constructor and keep the values in properties. The
' reversal and PIN RSA classes keep the raw text and copy fields into an IPOS.ITransaccion only
' when CargarRespuestaEnTransaccion is called.
Namespace FPOS

#Region "Respuesta recibida desde FPOS"
    ''' <summary>
    ''' Mensaje devuelto por fpos en respuesta a la meticion de ejecutar una transaccion de reversa
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class MensajeRespTrnReversarFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaReversarTrn
        ''' <summary>
        ''' Keeps the raw response text. It is parsed again on every call to
        ''' CargarRespuestaEnTransaccion, not in the constructor.
        ''' </summary>
        Dim Msg As String = ""

        ''' <summary>
        ''' The type check comes before Msg is assigned, so a string of any other type throws here
        ''' and no half-built message escapes. For example, a bridge-version response passed to this
        ''' constructor raises an exception whose text includes the enum name and the full response.
        ''' </summary>
        Public Sub New(ByVal strRespuesta As String)
            MyBase.New()
            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaReversarTrn Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaReversarTrn.ToString & " con respuesta: " & strRespuesta)
            Msg = strRespuesta
        End Sub

        ''' <summary>
        ''' Returns the same fixed member the constructor validated against, so code holding only
        ''' the base type can rely on this value to know which subclass and fields it has.
        ''' </summary>
        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaReversarTrn
            End Get
        End Property

        ''' <summary>
        ''' Re-parses the stored response and writes CODRESP and MSGRESP into the transaction under
        ''' those same names, both tagged "ALN". Only these two fields are copied; any other field
        ''' in the response is ignored here.
        ''' </summary>
        Sub CargarRespuestaEnTransaccion(ByVal objTrn As IPOS.ITransaccion)
            Dim camposMsgRESP As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
            Dim CODRESP As String = ObtenerValorCampo(camposMsgRESP, "CODRESP")
            Dim MSGRESP As String = ObtenerValorCampo(camposMsgRESP, "MSGRESP")
            objTrn.SetearValorCampo("CODRESP", CODRESP, False, "ALN")
            objTrn.SetearValorCampo("MSGRESP", MSGRESP, False, "ALN")
        End Sub

    End Class

    ''' <summary>
    ''' Bridge-version response whose only payload is the BRIDGEVERSION field, read once during
    ''' construction.
    ''' </summary>
    Friend Class MensajeRespOpVersionBridgeFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPVersionBridge

        Dim _Version As String

        ''' <summary>
        ''' Unlike the reversal message, this class parses eagerly: the version is extracted right
        ''' after the type check and the raw string is not kept.
        ''' </summary>
        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPVersionBridge Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPVersionBridge.ToString & " con respuesta: " & strRespuesta)
            CargarRespuesta(strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPVersionBridge
            End Get
        End Property

        Private Sub CargarRespuesta(ByVal Msg As String)
            Dim camposMsgRESP As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
            ' The value is stored as returned by ObtenerValorCampo, with no trimming or
            ' validation.
            _Version = ObtenerValorCampo(camposMsgRESP, "BRIDGEVERSION")
        End Sub

        ''' <summary>
        ''' Returns the value captured at construction; the string is not parsed again.
        ''' </summary>
        Function GetVersionBridge() As String
            Return _Version
        End Function

    End Class

    ''' <summary>
    ''' Response to an STM command, holding the echoed command, a numeric response code and a data
    ''' field, all filled in by the constructor.
    ''' </summary>
    Friend Class MensajeRespOpComandoSTMFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPComandoSTM

        Public Property COMANDO As String
        ''' <summary>
        ''' Declared Integer, so the text of RESPCOD goes through Visual Basic's implicit conversion
        ''' when assigned; a value such as "00" becomes 0, and text that is not numeric makes the
        ''' conversion, and so the constructor, throw.
        ''' </summary>
        Public Property RESPCOD As Integer
        Public Property DATO As String

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPComandoSTM Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPComandoSTM.ToString & " con respuesta: " & strRespuesta)
            CargarRespuesta(strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPComandoSTM
            End Get
        End Property

        ''' <summary>
        ''' Each of the three lookups reads one named field from the same dictionary; the order of
        ''' the assignments does not matter because none depends on another.
        ''' </summary>
        Private Sub CargarRespuesta(ByVal Msg As String)
            Dim camposMsgRESP As Dictionary(Of String, String) = Me.ObtenerCamposMensaje(Msg)
            Me.COMANDO = Me.ObtenerValorCampo(camposMsgRESP, "COMANDO")
            Me.RESPCOD = Me.ObtenerValorCampo(camposMsgRESP, "RESPCOD")
            Me.DATO = Me.ObtenerValorCampo(camposMsgRESP, "DATO")
        End Sub
    End Class

    ''' <summary>
    ''' PIN RSA management response that, like the reversal message, keeps the raw text and copies
    ''' fields into a transaction on request, including a nested XML transaction response.
    ''' </summary>
    Friend Class MensajeRespGestionPinRSAFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaGestionPINRSA

        ''' <summary>
        ''' Public and writable, so text assigned after construction is parsed by
        ''' CargarRespuestaEnTransaccion without the type check the constructor performs.
        ''' </summary>
        Public Property MSG As String

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaGestionPINRSA Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaGestionPINRSA.ToString & " con respuesta: " & strRespuesta)
            MSG = strRespuesta

        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaGestionPINRSA
            End Get
        End Property

        ''' <summary>
        ''' Writes four scalar fields into the transaction and then hands the TRNRSPXML field to
        ''' CargarTransaccionByXML. Each call parses MSG again, so calling it twice repeats the same
        ''' writes.
        ''' </summary>
        Sub CargarRespuestaEnTransaccion(ByVal objTrn As IPOS.ITransaccion)
            Dim camposMsgRESP As Dictionary(Of String, String) = Me.ObtenerCamposMensaje(MSG)
            Dim CODRESP As String = Me.ObtenerValorCampo(camposMsgRESP, "CODRESP")
            Dim MSGRESP As String = Me.ObtenerValorCampo(camposMsgRESP, "MSGRESP")
            Dim CODRESPADQ As String = Me.ObtenerValorCampo(camposMsgRESP, "CODRESPADQ")
            ' The field text goes through Visual Basic's implicit conversion to Boolean: "True" or
            ' "False" convert by name, a numeric string becomes True unless it is zero, and other
            ' text throws before any field is written to the transaction.
            Dim APROBADA As Boolean = Me.ObtenerValorCampo(camposMsgRESP, "APROBADA")

            objTrn.SetearValorCampo("CODRESP", CODRESP, False, "ALN")
            objTrn.SetearValorCampo("MSGRESP", MSGRESP, False, "ALN")
            objTrn.SetearValorCampo("CODRESPADQ", CODRESPADQ, False, "ALN")
            ' This is the only field passed as a Boolean, and it is tagged "BLN" instead of "ALN"
            ' to match.
            objTrn.SetearValorCampo("APROBADA", APROBADA, False, "BLN")

            'DESERIALIZANDO RESPUESTA DE TRANSACION
            Dim strTRNRSPXML As String = Me.ObtenerValorCampo(camposMsgRESP, "TRNRSPXML")
            ' Runs after the four direct assignments, so anything CargarTransaccionByXML writes to
            ' the same fields is what remains in the transaction.
            CargarTransaccionByXML(objTrn, strTRNRSPXML, "CMBRSPXML")

        End Sub
    End Class

    ''' <summary>
    ''' Response carrying a value entered as confirmation, exposed as an Integer.
    ''' </summary>
    Friend Class MensajeRespOpIngresarConfirmacionFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarConfirmacion

        ''' <summary>
        ''' Integer-typed, so the DATO text must convert to a number; for example "1" yields 1.
        ''' </summary>
        Public Property DatoIngresado As Integer

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarConfirmacion Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarConfirmacion.ToString & " con respuesta: " & strRespuesta)
            CargarRespuesta(strRespuesta)

        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarConfirmacion
            End Get
        End Property

        Private Sub CargarRespuesta(ByVal Msg As String)
            Dim camposMsgRESP As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
            ' The field is named DATO in the message but stored as DatoIngresado; the assignment
            ' converts the text implicitly and throws if it is not numeric.
            Me.DatoIngresado = Me.ObtenerValorCampo(camposMsgRESP, "DATO")
        End Sub

    End Class

    ''' <summary>
    ''' Stripe-reading response whose constructor copies the DATOBANDA field and the three track
    ''' fields into public properties.
    ''' </summary>
    Friend Class MensajeRespOpLeerBandaFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPLeerBanda

        Dim DATCAB As String
        Dim DATDET As String

        Public Property DatoAT As String
        Public Property TRACKI As String
        Public Property TRACKII As String
        Public Property TRACKIII As String

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPLeerBanda Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPLeerBanda.ToString & " con respuesta: " & strRespuesta)
            CargarRespuesta(strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPLeerBanda
            End Get
        End Property

        ''' <summary>
        ''' Declared without an access modifier, so it is public; calling it again with another
        ''' string overwrites all four properties without repeating the type check.
        ''' </summary>
        Sub CargarRespuesta(ByVal Msg As String)
            Dim camposMsgRESP As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
            Dim strDATOBANDA As String = ObtenerValorCampo(camposMsgRESP, "DATOBANDA")
            Dim strTRACK1 As String = ObtenerValorCampo(camposMsgRESP, "TRACK1")
            Dim strTRACK2 As String = ObtenerValorCampo(camposMsgRESP, "TRACK2")
            Dim strTRACK3 As String = ObtenerValorCampo(camposMsgRESP, "TRACK3")

            ' The message names DATOBANDA and TRACK1 to TRACK3 map to DatoAT and TRACKI to
            ' TRACKIII; keep this mapping in mind when searching for a field by its message name.
            Me.DatoAT = strDATOBANDA
            Me.TRACKI = strTRACK1
            Me.TRACKII = strTRACK2
            Me.TRACKIII = strTRACK3
        End Sub
    End Class

    ''' <summary>
    ''' Update-download response. The constructor validates the type and then passes the string to
    ''' CargarRespuesta, which reads no fields, so the object carries only its type.
    ''' </summary>
    Friend Class MensajeRespOpDescargarActualizacionFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarActualizacion

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarActualizacion Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarActualizacion.ToString & " con respuesta: " & strRespuesta)
            CargarRespuesta(strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarActualizacion
            End Get
        End Property

        Sub CargarRespuesta(ByVal Msg As String)

        End Sub
    End Class

    ''' <summary>
    ''' Bridge-activation response with no payload; a successful constructor call means only that
    ''' the string was of this type.
    ''' </summary>
    Friend Class MensajeRespOpActivarBridgeFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPActivarBridge

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPActivarBridge Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPActivarBridge.ToString & " con respuesta: " & strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPActivarBridge
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Restart response with no payload; constructing it serves purely as a type check on the
    ''' string.
    ''' </summary>
    Friend Class MensajeRespOpReiniciarFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPReiniciar

        Public Sub New(ByVal strRespuesta As String)
            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPReiniciar Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPReiniciar.ToString & " con respuesta: " & strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPReiniciar
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Cancel response with no payload; as with the other payload-free classes, the raw string is
    ''' not stored.
    ''' </summary>
    Friend Class MensajeRespOpCancelarFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar.ToString & " con respuesta: " & strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPCancelar
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Response to a document-card hash-signing operation; the DATO field is kept as text in Dato.
    ''' </summary>
    Friend Class MensajeRespOpCedulaFirmarHashFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaFirmarHash

        Public Property Dato As String

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaFirmarHash Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaFirmarHash.ToString & " con respuesta: " & strRespuesta)
            CargarRespuesta(strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaFirmarHash
            End Get
        End Property

        ''' <summary>
        ''' The local variable Dato shadows the property of the same name, so the Me qualifier in
        ''' the assignment is what makes the value reach the property; without it, the local would
        ''' only be assigned to itself.
        ''' </summary>
        Sub CargarRespuesta(ByVal Msg As String)
            Dim camposMsgRESP As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
            Dim Dato As String = ObtenerValorCampo(camposMsgRESP, "DATO")
            Me.Dato = Dato
        End Sub
    End Class

    ''' <summary>
    ''' Photo-read response that carries one part of the data together with two counters, CANTPARTES
    ''' and NROPARTE, converted to Integer.
    ''' </summary>
    Friend Class MensajeRespOpCedulaLeerFotoParteFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerFotoParte

        Public Property Dato As String
        Public Property CantPartes As Integer
        Public Property NroParte As Integer

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerFotoParte Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerFotoParte.ToString & " con respuesta: " & strRespuesta)
            CargarRespuesta(strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerFotoParte
            End Get
        End Property

        Sub CargarRespuesta(ByVal Msg As String)
            Dim camposMsgRESP As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)

            Dim Dato As String = ObtenerValorCampo(camposMsgRESP, "DATO")
            ' Both counters convert implicitly; a response with CANTPARTES "3" and NROPARTE "1"
            ' gives CantPartes = 3 and NroParte = 1, and non-numeric text throws during
            ' construction.
            Dim CantPartes As Integer = ObtenerValorCampo(camposMsgRESP, "CANTPARTES")
            Dim NroParte As Integer = ObtenerValorCampo(camposMsgRESP, "NROPARTE")

            ' Locals shadow the properties here too, so Me is required for these three assignments
            ' to reach the properties.
            Me.Dato = Dato
            Me.CantPartes = CantPartes
            Me.NroParte = NroParte

        End Sub
    End Class

    ''' <summary>
    ''' Match-on-card response; the DATO field is stored as text with no conversion.
    ''' </summary>
    Friend Class MensajeRespOpCedulaMatchOnCardFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaMatchOnCard

        Public Property Dato As String

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaMatchOnCard Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaMatchOnCard.ToString & " con respuesta: " & strRespuesta)
            CargarRespuesta(strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaMatchOnCard
            End Get
        End Property

        Sub CargarRespuesta(ByVal Msg As String)
            Dim camposMsgRESP As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
            ' Same shadowing as the other DATO readers: the local holds the lookup result and
            ' Me.Dato receives it.
            Dim Dato As String = ObtenerValorCampo(camposMsgRESP, "DATO")
            Me.Dato = Dato
        End Sub
    End Class

    ''' <summary>
    ''' Certificate-read response with the same shape and parsing as the photo-part response, but
    ''' validated against RespuestaOPCedulaLeerCertParte, so responses of the two types cannot be
    ''' mixed up.
    ''' </summary>
    Friend Class MensajeRespOpCedulaLeerCertificadoParteFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerCertParte

        Public Property Dato As String
        Public Property CantPartes As Integer
        Public Property NroParte As Integer

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerCertParte Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerCertParte.ToString & " con respuesta: " & strRespuesta)
            CargarRespuesta(strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerCertParte
            End Get
        End Property

        Sub CargarRespuesta(ByVal Msg As String)
            Dim camposMsgRESP As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)

            Dim Dato As String = ObtenerValorCampo(camposMsgRESP, "DATO")
            ' As in the photo-part class, CANTPARTES and NROPARTE go through implicit Integer
            ' conversion, so both must be numeric text for construction to succeed.
            Dim CantPartes As Integer = ObtenerValorCampo(camposMsgRESP, "CANTPARTES")
            Dim NroParte As Integer = ObtenerValorCampo(camposMsgRESP, "NROPARTE")

            Me.Dato = Dato
            Me.CantPartes = CantPartes
            Me.NroParte = NroParte

        End Sub
    End Class

    ''' <summary>
    ''' Document-number read response; the value comes back in DATO and is kept as text, so leading
    ''' zeros in it are preserved.
    ''' </summary>
    Friend Class MensajeRespOpCedulaLeerNroDocFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerNroDoc

        Public Property Dato As String

        Public Sub New(ByVal strRespuesta As String)

            Dim newTipoMensaje As TipoMensajeRecibidoDesdePOS = GetTipoMensajeFromStr(strRespuesta)
            If newTipoMensaje <> TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerNroDoc Then _
                        Throw New Exception("Error al crear mensaje del tipo " & TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerNroDoc.ToString & " con respuesta: " & strRespuesta)

            CargarRespuesta(strRespuesta)
        End Sub

        Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLeerNroDoc
            End Get
        End Property

        ''' <summary>
        ''' Parses the string and keeps only DATO; any other fields in the response are ignored.
        ''' </summary>
        Sub CargarRespuesta(ByVal Msg As String)
            Dim camposMsgRESP As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)

            Dim Dato As String = ObtenerValorCampo(camposMsgRESP, "DATO")
            Me.Dato = Dato
        End Sub
    End Class


#End Region

End Namespace
