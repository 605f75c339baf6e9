' STAND-IN: part of the terminal stand-in (not the product). Plays the PIN management of the card
' presented to the terminal (RSARQC) and hands the other card commands (card data, sale and its
' prompts, confirmation, reversal, batch close, reprint, stripe read) to the product's own
' emulator, returning its answers.
Imports WelmeVo.API.NET.CnxPOSEmulacion

Partial Public Class Terminal
    ''' <summary>
    ''' Keeps the sale's steps between requests. It prints no voucher at the point of sale (type 9),
    ''' so confirmation and close status answer at once.
    ''' </summary>
    Private ReadOnly _Emulador As New CnxModoEmulacion(9, 0)

    ''' <summary>
    ''' The PIN of each card that has one, by card number.
    ''' </summary>
    Private ReadOnly _Pines As New Dictionary(Of String, String)
    Private _UltimoTrnIdPin As Integer

    ''' <summary>
    ''' The card is the one presented (TarjetaNro). ASIGNACION asks for the new PIN of a card that
    ''' has none; CAMBIO asks for the current PIN and, when it matches, for the new one. A decline
    ''' carries CODRESPADQ 55 (wrong PIN) or 57 (the card has a PIN, or has none to change).
    ''' </summary>
    Private Function GestionarPin(ByVal Solicitud As Trama) As String
        Dim Tarjeta As String = TarjetaNro
        Dim Cambio As Boolean = Solicitud.Campo("OPERACION") = "CAMBIO"
        If Tarjeta = "" Then Return Trama.ArmarError(2, "NO HAY TARJETA")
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
