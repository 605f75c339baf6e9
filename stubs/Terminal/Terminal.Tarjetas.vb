' STAND-IN: part of the terminal stand-in (not the product). Plays the card jobs with the card
' presented to the terminal (TarjetaNro): card data, the sale with its prompts and progress
' notices, confirmation and its query, reversal, the batch close, reprint, the stripe read and the
' PIN management (RSARQC). Each reply is computed from the request, the point of sale's answers
' and the state kept here: the sales issued, the current lot, the closes asked for and the last
' voucher.
Imports System.Globalization
Imports WelmeVo.API.NET.FPOS

Partial Public Class Terminal
    ''' <summary>
    ''' The type of the card presented: CRE (credit) or DEB (debit).
    ''' </summary>
    Public Property TarjetaTipo As String = "CRE"

    ''' <summary>
    ''' A sale the terminal issued: the fields of its request, of the answers to its prompts and of
    ''' its approval, and what happened to it since.
    ''' </summary>
    Private Class Venta
        Public Campos As Dictionary(Of String, String)
        Public Confirmada As Boolean
        Public Reversada As Boolean
    End Class

    ''' <summary>
    ''' The fields that a sale asks the point of sale for, each with the request's flag that lets
    ''' the point of sale change the value the request brings.
    ''' </summary>
    Private Shared ReadOnly PedidosVenta As String(,) = {
        {"MONTO", "MODIFICARMONTOS"}, {"CUOTAS", "MODIFICARCUOTAS"}, {"TITULAR", "MODIFICARTARJETA"}, {"VENCIMIENTO", "MODIFICARTARJETA"}}

    Private ReadOnly _Ventas As New Dictionary(Of Long, Venta)
    Private _Lote As Integer = 1
    ''' <summary>
    ''' The closes asked for, by token: Nothing until the first query closes the lot, then the
    ''' close's voucher and reply.
    ''' </summary>
    Private ReadOnly _Cierres As New Dictionary(Of String, String())
    Private _UltimoVoucher As String
    ''' <summary>
    ''' What the job under way does with the point of sale's next answer (ACARSP, ARARSP, PRNRSP).
    ''' </summary>
    Private _Continuacion As Func(Of Trama, String)

    ''' <summary>
    ''' The PIN of each card that has one, by card number.
    ''' </summary>
    Private ReadOnly _Pines As New Dictionary(Of String, String)
    Private _UltimoTrnIdPin As Integer

    Private Function TarjetaPresentada() As String
        If TarjetaNro = "" Then Throw New Exception("NO HAY TARJETA")
        Return TarjetaNro
    End Function

    Private Function Continuar(ByVal Respuesta As Trama) As String
        Dim Siguiente As Func(Of Trama, String) = _Continuacion
        _Continuacion = Nothing
        If Siguiente Is Nothing Then Throw New Exception("NINGUNA OPERACION ESPERA " & Respuesta.Comando)
        Return Siguiente(Respuesta)
    End Function

    ''' <summary>
    ''' ATJRQC: the card presented.
    ''' </summary>
    Private Function DatosTarjeta() As String
        Dim Numero As String = TarjetaPresentada()
        Return Trama.Armar("ATJRSP", "CODRESP", 0, "MSGRESP", "", "TRJRSPXML", "<TRJRSPXML>" & CampoXML("PANIIN", Left(Numero, 6)) & CampoXML("PAN4", Right(Numero, 4)) &
                           CampoXML("PANLARGO", Numero.Length) & CampoXML("PANENMASCARADO", Enmascarar(Numero)) & CampoXML("TARJETATIPO", TarjetaTipo) & "</TRJRSPXML>")
    End Function

    ''' <summary>
    ''' ATRRQC: between two progress notices, asks the point of sale (ACARQC) for each field of
    ''' PedidosVenta that the request leaves empty or lets it change, the request's value as
    ''' default; then approves the sale with the card presented. A prompt answered cancelled, or a
    ''' CANRQC that arrives meanwhile, ends it with CANRSP.
    ''' </summary>
    Private Function ProcesarVenta(ByVal Solicitud As Trama) As String
        Dim Campos As Dictionary(Of String, String) = CamposXML(Solicitud.Campo("ATRRQCXML"))
        Dim Numero As String = TarjetaPresentada()
        _Cancelacion.Reset()
        Dim Cancelable As String = (Val(Valor(Campos, "PERMITECANCELAR")) > 0).ToString().ToUpper()
        Dim Pasos As New Queue(Of String)
        Pasos.Enqueue(Trama.Armar("ARARQC", "DESCRIPCION", "LEYENDO TARJETA " & Enmascarar(Numero), "PERMITECANCELAR", Cancelable))
        For i As Integer = 0 To PedidosVenta.GetUpperBound(0)
            If Valor(Campos, PedidosVenta(i, 0)) = "" OrElse Valor(Campos, PedidosVenta(i, 1)) = "TRUE" Then Pasos.Enqueue(PedidoVenta(PedidosVenta(i, 0), Valor(Campos, PedidosVenta(i, 0))))
        Next
        Pasos.Enqueue(Trama.Armar("ARARQC", "DESCRIPCION", "AUTORIZANDO", "PERMITECANCELAR", Cancelable))
        Return SiguientePasoVenta(Campos, Pasos)
    End Function

    Private Function SiguientePasoVenta(ByVal Campos As Dictionary(Of String, String), ByVal Pasos As Queue(Of String)) As String
        If Pasos.Count = 0 Then Return AprobarVenta(Campos)
        _Continuacion = Function(Respuesta)
                            If _Cancelacion.WaitOne(0) OrElse Respuesta.Campo("CANCELADO") = "TRUE" Then Return Trama.Armar("CANRSP")
                            If Respuesta.Comando = "ACARSP" Then Campos(Respuesta.Campo("KEY")) = ValorPedido(Respuesta)
                            Return SiguientePasoVenta(Campos, Pasos)
                        End Function
        Return Pasos.Dequeue()
    End Function

    ''' <summary>
    ''' The prompt for one field of PedidosVenta, shaped as the point of sale's dialogs read it.
    ''' </summary>
    Private Function PedidoVenta(ByVal Clave As String, ByVal Defecto As String) As String
        Select Case Clave
            Case "MONTO"
                Return Pedido(Clave, "MNT", "MONTO", "INGRESE EL MONTO", If(Defecto = "", "0", Defecto), "VALORDESDE", 0, "VALORHASTA", 0, "MASCARA", "999999.99")
            Case "CUOTAS"
                Return Pedido(Clave, "MUL", "CANT. CUOTAS", "INGRESE LA CANTIDAD DE CUOTAS", If(Defecto = "", "1", Defecto), "MULTISELECTOPCION", "1@1|2@2|3@3|6@6|12@12")
            Case "TITULAR"
                Return Pedido(Clave, "ALN", "TITULAR", "INGRESE EL NOMBRE DEL TITULAR", If(Defecto = "", TarjetaTitular, Defecto), "LARGOMIN", 1, "LARGOMAX", 40)
            Case Else
                Return Pedido(Clave, "FCH", "VENCIMIENTO", "INGRESE EL VENCIMIENTO (MM/AA)", Defecto, "LARGOMIN", 4, "LARGOMAX", 4, "MASCARA", "mm/yy")
        End Select
    End Function

    Private Shared Function Pedido(ByVal Clave As String, ByVal Tipo As String, ByVal Descripcion As String, ByVal Mensaje As String, ByVal Defecto As String,
                                   ByVal ParamArray Otros() As Object) As String
        Return Trama.Armar("ACARQC", New Object() {"KEY", Clave, "TIPODATOS", Tipo, "DESCRIPCION", Descripcion, "MENSAJE", Mensaje,
                                                   "VALORPORDEFECTO", Defecto, "REQUERIDO", "TRUE"}.Concat(Otros).ToArray())
    End Function

    ''' <summary>
    ''' The value answered; a date comes in the point of sale's own format and is kept as MMyy.
    ''' </summary>
    Private Shared Function ValorPedido(ByVal Respuesta As Trama) As String
        Dim Fecha As Date
        If Respuesta.Campo("KEY") = "VENCIMIENTO" AndAlso Date.TryParse(Respuesta.Campo("VALOR"), Fecha) Then Return Fecha.ToString("MMyy")
        Return Respuesta.Campo("VALOR")
    End Function

    ''' <summary>
    ''' ATRRSP: the sale's fields with a new transaction id and authorization, the ticket within
    ''' the current lot, the card presented and a voucher holding them.
    ''' </summary>
    Private Function AprobarVenta(ByVal Campos As Dictionary(Of String, String)) As String
        Dim TrnId As Long = _Ventas.Count + 1
        Campos("TRNID") = TrnId
        Campos("NROAUTORIZACION") = TrnId.ToString("000000")
        Campos("LOTE") = _Lote
        Campos("TICKET") = _Ventas.Values.Where(Function(v) v.Campos("LOTE") = _Lote).Count() + 1
        Campos("PAN") = Enmascarar(TarjetaNro)
        Campos("PANIIN") = Left(TarjetaNro, 6)
        Campos("TARJETATIPO") = TarjetaTipo
        Campos("FCHHORA") = DateTime.Now.ToString("yyyy-MM-dd'T'HH:mm:ss")
        Campos("DISVOUCHER") = String.Join(vbCrLf, Valor(Campos, "OPERACION") & " " & TarjetaTipo,
                                           "EMPRESA " & Valor(Campos, "EMPCOD") & "  TERM. " & Valor(Campos, "TERMCOD") & "  PDV " & Valor(Campos, "PDVID"),
                                           DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"),
                                           "TARJETA " & Campos("PAN") & "  VTO. " & Valor(Campos, "VENCIMIENTO"),
                                           "TITULAR " & Valor(Campos, "TITULAR"),
                                           "LOTE " & _Lote & "  TICKET " & Campos("TICKET") & "  AUTORIZACION " & Campos("NROAUTORIZACION"),
                                           "TRANSACCION " & TrnId & "  CUOTAS " & Valor(Campos, "CUOTAS"),
                                           "PROPINA " & Importe(Valor(Campos, "PROPINA")) & "  CASHBACK " & Importe(Valor(Campos, "CASHBACK")),
                                           "TOTAL " & Valor(Campos, "MONEDA") & " " & Importe(Valor(Campos, "MONTO")))
        _UltimoVoucher = Campos("DISVOUCHER")
        _Ventas(TrnId) = New Venta With {.Campos = Campos}
        Dim Detalle As String = String.Concat({"TRNID", "NROAUTORIZACION", "LOTE", "TICKET", "OPERACION", "MONEDA", "MONTO", "PROPINA", "CASHBACK", "CUOTAS", "PAN", "PANIIN",
                                           "TARJETATIPO", "TITULAR", "VENCIMIENTO", "FCHHORA", "DISVOUCHER"}.Select(Function(c) CampoXML(c, Valor(Campos, c))))
        Return Trama.Armar("ATRRSP", "CODRESP", 0, "MSGRESP", "APROBADA", "CODRESPADQ", "00", "APROBADA", "TRUE", "TRNRSPXML", "<TRNRSPXML>" & Detalle & "</TRNRSPXML>")
    End Function

    Private Function VentaEmitida(ByVal Solicitud As Trama) As Venta
        Dim Emitida As Venta = Nothing
        If Not _Ventas.TryGetValue(CLng(Val(Solicitud.Campo("TRNID"))), Emitida) Then Throw New Exception("TRANSACCION " & Solicitud.Campo("TRNID") & " NO EMITIDA POR ESTE TERMINAL")
        Return Emitida
    End Function

    ''' <summary>
    ''' ATCRQC: confirms a sale not reversed, once its voucher is printed when the sale asked to
    ''' print at the point of sale.
    ''' </summary>
    Private Function ConfirmarVenta(ByVal Solicitud As Trama) As String
        Dim Confirmar As Venta = VentaEmitida(Solicitud)
        If Confirmar.Reversada Then Throw New Exception("TRANSACCION " & Solicitud.Campo("TRNID") & " REVERSADA")
        Return Imprimir(Confirmar.Campos, Confirmar.Campos("DISVOUCHER"), Function()
                                                                                  Confirmar.Confirmada = True
                                                                                  Return Trama.Armar("ATCRSP", "CODRESP", 0, "MSGRESP", "TRANSACCION CONFIRMADA")
                                                                              End Function)
    End Function

    Private Function ConsultarConfirmacion(ByVal Solicitud As Trama) As String
        Return Trama.Armar("ATORSP", "CODRESP", 0, "MSGRESP", "", "CONFIRMADA", VentaEmitida(Solicitud).Confirmada.ToString().ToUpper())
    End Function

    Private Function ReversarVenta(ByVal Solicitud As Trama) As String
        VentaEmitida(Solicitud).Reversada = True
        Return Trama.Armar("ARVRSP", "CODRESP", 0, "MSGRESP", "TRANSACCION REVERSADA")
    End Function

    ''' <summary>
    ''' ACRRQC: a new token for the close of the current lot, which its first status query does.
    ''' </summary>
    Private Function ProcesarCierre() As String
        Dim Token As String = Guid.NewGuid().ToString()
        _Cierres(Token) = Nothing
        Return Trama.Armar("ACRRSP", "CODRESP", 0, "MSGRESP", "CIERRE EN PROCESO", "TOKEN", Token)
    End Function

    ''' <summary>
    ''' ACORQC: the first query of a token closes the current lot and the lot number moves on; each
    ''' query answers the close, its voucher printed first when the query asks to print at the
    ''' point of sale.
    ''' </summary>
    Private Function ConsultarCierre(ByVal Solicitud As Trama) As String
        Dim Token As String = Solicitud.Campo("TOKEN")
        If Not _Cierres.ContainsKey(Token) Then Throw New Exception("TOKEN DE CIERRE " & Token & " DESCONOCIDO")
        If _Cierres(Token) Is Nothing Then _Cierres(Token) = CerrarLote(Solicitud.Campo("TERMCOD"))
        Dim Cierre() As String = _Cierres(Token)
        Return Imprimir(CamposXML(Solicitud.Campo("ACRRQCXML")), Cierre(0), Function() Cierre(1))
    End Function

    ''' <summary>
    ''' The close of the current lot: one DATOSCIERRE entry per currency, counting and adding up
    ''' the lot's confirmed sales and refunds and the reversed ones (compressed as the product
    ''' reads it), and a voucher with the same totals.
    ''' </summary>
    Private Function CerrarLote(ByVal TermCod As String) As String()
        Dim Ventas As IEnumerable(Of Venta) = _Ventas.Values.Where(Function(v) v.Campos("LOTE") = _Lote AndAlso (v.Confirmada OrElse v.Reversada))
        Dim Voucher As New List(Of String) From {"CIERRE DE LOTE " & _Lote, "TERM. " & TermCod, DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")}
        Dim Datos As New Text.StringBuilder()
        For Each Moneda In Ventas.GroupBy(Function(v) Valor(v.Campos, "MONEDA"))
            Dim Totales = Moneda.GroupBy(Function(v) If(v.Reversada, "REVERSO", "") & If(v.Campos("OPERACION") = "DEVOLUCION", "DEVOLUCION", "VENTA")).
                                 Select(Function(g) {g.Key, g.Count().ToString(), g.Sum(AddressOf MontoDe).ToString()}).ToList()
            Dim Vigentes = Moneda.Where(Function(v) Not v.Reversada)
            Datos.Append("<COLECCION>").Append(CampoXML("LOTE", _Lote)).Append(CampoXML("APROBADO", "TRUE")).Append(CampoXML("CODRESPADQ", "00")).
                  Append(CampoXML("MSGRESP", "LOTE CERRADO")).Append(CampoXML("FCHHORA", DateTime.Now.ToString("yyyy-MM-dd'T'HH:mm:ss"))).Append(CampoXML("TID", TermCod)).
                  Append(String.Concat(Totales.Select(Function(t) CampoXML("CANT" & t(0), t(1)) & CampoXML("MONTO" & t(0), t(2))))).
                  Append("<PRODUCTOSCIERRE><COLECCION><MONEDASCIERRE><COLECCION>").Append(CampoXML("MONEDA", Moneda.Key)).
                  Append(CampoXML("SUBTOTALCANTMONEDA", Vigentes.Count())).Append(CampoXML("SUBTOTALMONTOMONEDA", Vigentes.Sum(AddressOf MontoDe))).
                  Append("</COLECCION></MONEDASCIERRE></COLECCION></PRODUCTOSCIERRE></COLECCION>")
            Voucher.Add("MONEDA " & Moneda.Key)
            Voucher.AddRange(Totales.Select(Function(t) t(0) & ": " & t(1) & "  " & Importe(t(2))))
        Next
        Voucher.Add("***LOTE " & _Lote & " CERRADO***")
        _Lote += 1
        _UltimoVoucher = String.Join(vbCrLf, Voucher)
        Return {_UltimoVoucher, Trama.Armar("ACORSP", "CODRESP", 0, "MSGRESP", "CIERRE FINALIZADO", "FINALIZADO", "TRUE", "CCORSPXML",
                                            "<CCORSPXML>" & CampoXML("DISVOUCHER", _UltimoVoucher) & "<DATOSCIERRE>" & New StringCompressor().Compress(Datos.ToString()) & "</DATOSCIERRE></CCORSPXML>")}
    End Function

    Private Shared Function MontoDe(ByVal Emitida As Venta) As Long
        Return CLng(Val(Valor(Emitida.Campos, "MONTO")))
    End Function

    ''' <summary>
    ''' PRRRQC: the last voucher again.
    ''' </summary>
    Private Function Reimprimir(ByVal Solicitud As Trama) As String
        If _UltimoVoucher Is Nothing Then Throw New Exception("NO HAY VOUCHER PARA REIMPRIMIR")
        Return Imprimir(CamposXML(Solicitud.Campo("PRRRQCXML")), _UltimoVoucher, Function() Trama.Armar("PRRRSP", "CODRESP", 0, "MSGRESP", "VOUCHER REIMPRESO"))
    End Function

    ''' <summary>
    ''' When the request asks to print at the point of sale (IMPRESIONMODO 1 and IMPRESIONTIPO
    ''' not 9), sends the voucher in PRNRQC to its printer and copies, and answers with Despues
    ''' once the point of sale printed it; a failed print is answered as an error. Otherwise
    ''' answers with Despues at once.
    ''' </summary>
    Private Function Imprimir(ByVal Pedido As Dictionary(Of String, String), ByVal Voucher As String, ByVal Despues As Func(Of String)) As String
        If Val(Valor(Pedido, "IMPRESIONMODO")) <> 1 OrElse Val(Valor(Pedido, "IMPRESIONTIPO")) = 9 Then Return Despues()
        _Continuacion = Function(Resultado) If(Resultado.Campo("CODRESP") <> "0", Trama.ArmarError(2, "NO SE IMPRIMIO EL VOUCHER: " & Resultado.Campo("MSGRESP")), Despues())
        Return Trama.Armar("PRNRQC", "NROSERIE", NroSerie, "APPVER", VersionApp, "TIPOIMPRESORA", Valor(Pedido, "IMPRESIONTIPOIMPRESORA"),
                           "NOMIMPRESORA", Valor(Pedido, "IMPRESIONNOMBREIMPRESORA"), "COPIAS", Valor(Pedido, "IMPRESIONCOPIAS"), "DISVOUCHER", Voucher)
    End Function

    ''' <summary>
    ''' AMSRQC: the tracks of the card presented, or else of a card swiped on the keypad, in hex.
    ''' </summary>
    Private Function LeerTarjeta(ByVal Solicitud As Trama) As String
        If TarjetaNro <> "" Then Return RespuestaPistas({"B" & TarjetaNro & "^" & TarjetaTitular & "^", TarjetaNro & "=", ""})
        Return Atender(Solicitud, "DESLICE LA TARJETA %PISTA1?;PISTA2?;PISTA3?", "SECS", Function(Linea) RespuestaPistas(Pistas(Linea)))
    End Function

    ''' <summary>
    ''' AMSRSP with the tracks read, or Nothing when none were.
    ''' </summary>
    Private Shared Function RespuestaPistas(ByVal Leidas() As String) As String
        If Leidas Is Nothing Then Return Nothing
        Dim Hex As Func(Of String, String) = Function(Pista) BitConverter.ToString(Text.Encoding.GetEncoding(1252).GetBytes(Pista)).Replace("-", "")
        Return Trama.Armar("AMSRSP", "CODRESP", 0, "MSGRESP", "", "MSRRSPXML", "<MSRRSPXML>" & CampoXML("TRACK1", Hex(Leidas(0))) & CampoXML("TRACK2", Hex(Leidas(1))) &
                           CampoXML("TRACK3", Hex(Leidas(2))) & "</MSRRSPXML>")
    End Function

    ''' <summary>
    ''' The card number with all but its first six and last four digits hidden.
    ''' </summary>
    Private Shared Function Enmascarar(ByVal Numero As String) As String
        Return Left(Numero, 6) & New String("*"c, Math.Max(0, Numero.Length - 10)) & Right(Numero, 4)
    End Function

    ''' <summary>
    ''' An amount in cents as units with two decimals.
    ''' </summary>
    Private Shared Function Importe(ByVal Centesimos As String) As String
        Return (Val(Centesimos) / 100).ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Valor(ByVal Campos As Dictionary(Of String, String), ByVal Nombre As String) As String
        Dim Encontrado As String = Nothing
        Return If(Campos.TryGetValue(Nombre, Encontrado), Encontrado, "")
    End Function

    ''' <summary>
    ''' The fields of a request's XML block: "&lt;NAME&gt;&lt;VALOR&gt;value&lt;/VALOR&gt;&lt;/NAME&gt;" each.
    ''' </summary>
    Private Shared Function CamposXML(ByVal Bloque As String) As Dictionary(Of String, String)
        Return System.Xml.Linq.XElement.Parse(Bloque).Elements().ToDictionary(Function(e) e.Name.LocalName, Function(e) CStr(e.Element("VALOR")))
    End Function

    ''' <summary>
    ''' One field of a reply's XML block; a carriage return goes as a character reference, so that
    ''' the voucher keeps its line breaks through the XML reader.
    ''' </summary>
    Private Shared Function CampoXML(ByVal Nombre As String, ByVal Dato As Object) As String
        Return "<" & Nombre & "><VALOR>" & Security.SecurityElement.Escape(CStr(Dato)).Replace(vbCr, "&#xD;") & "</VALOR></" & Nombre & ">"
    End Function

    ''' <summary>
    ''' The card is the one presented (TarjetaNro). ASIGNACION asks for the new PIN of a card that
    ''' has none; CAMBIO asks for the current PIN and, when it matches, for the new one. A decline
    ''' carries CODRESPADQ 55 (wrong PIN) or 57 (the card has a PIN, or has none to change).
    ''' </summary>
    Private Function GestionarPin(ByVal Solicitud As Trama) As String
        Dim Tarjeta As String = TarjetaPresentada()
        Dim Cambio As Boolean = Solicitud.Campo("OPERACION") = "CAMBIO"
        If Not Cambio AndAlso Solicitud.Campo("OPERACION") <> "ASIGNACION" Then Return Trama.ArmarError(2, "OPERACION " & Solicitud.Campo("OPERACION") & " NO SOPORTADA")
        If _Pines.ContainsKey(Tarjeta) <> Cambio Then Return RespuestaPin(False, "57", If(Cambio, "LA TARJETA NO TIENE PIN", "LA TARJETA YA TIENE PIN"))
        If Cambio Then
            Dim Anterior As String = PedirPin(Solicitud, "PIN ACTUAL")
            If Not EsPin(Anterior) Then Return Anterior
            If Anterior <> _Pines(Tarjeta) Then Return RespuestaPin(False, "55", "PIN INCORRECTO")
        End If
        Dim Nuevo As String = PedirPin(Solicitud, "PIN NUEVO")
        If Not EsPin(Nuevo) Then Return Nuevo
        _Pines(Tarjeta) = Nuevo
        Return RespuestaPin(True, "00", If(Cambio, "PIN CAMBIADO", "PIN ASIGNADO"))
    End Function

    ''' <summary>
    ''' The PIN typed, or the reply that ended the prompt (CANRSP, ERRRSP).
    ''' </summary>
    Private Function PedirPin(ByVal Solicitud As Trama, ByVal Indicacion As String) As String
        Return Atender(Solicitud, Indicacion & " DE 4 A 12 DIGITOS", "SEGTIMEOUT", Function(Linea) If(EsPin(Linea), Linea, Nothing))
    End Function

    Private Shared Function EsPin(ByVal Texto As String) As Boolean
        Return Texto.Length >= 4 AndAlso Texto.Length <= 12 AndAlso Texto.All(AddressOf Char.IsDigit)
    End Function

    ''' <summary>
    ''' RSARSP as FPOS reads it: the transaction's own fields go in TRNRSPXML, under CMBRSPXML.
    ''' </summary>
    Private Function RespuestaPin(ByVal Aprobada As Boolean, ByVal CodigoAdquirente As String, ByVal Mensaje As String) As String
        _UltimoTrnIdPin += 1
        Return Trama.Armar("RSARSP", "CODRESP", 0, "MSGRESP", Mensaje, "CODRESPADQ", CodigoAdquirente, "APROBADA", Aprobada.ToString().ToUpper(),
                           "TRNRSPXML", "<CMBRSPXML><TRNID><VALOR>" & _UltimoTrnIdPin & "</VALOR></TRNID></CMBRSPXML>")
    End Function
End Class
