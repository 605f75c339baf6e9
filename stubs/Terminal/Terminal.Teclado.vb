' STAND-IN: part of the terminal stand-in (not the product). Plays the keypad and the card slot
' for the data entry prompts (INARQC, INNRQC, INFRQC, INCRQC, INERQC) and the stripe read (BANRQC).
Imports System.Threading

Partial Public Class Terminal
    ''' <summary>
    ''' The line being read from Teclado. A prompt that ends without it (cancel, timeout) leaves it
    ''' pending, and the next prompt takes what the customer types then.
    ''' </summary>
    Private _Lectura As Tasks.Task(Of String)

    Private Function PedirAlfanumerico(ByVal Solicitud As Trama) As String
        Return Atender(Solicitud, "TEXTO DE " & Solicitud.Campo("LARGOMIN") & " A " & Solicitud.Campo("LARGOMAX") & " CARACTERES", "SEGTIMEOUT",
                       Function(Linea) If(EnLargo(Linea, Solicitud), Trama.Armar("INARSP", "DATO", Linea), Nothing))
    End Function

    Private Function PedirNumero(ByVal Solicitud As Trama) As String
        Return Atender(Solicitud, "NUMERO DE " & Solicitud.Campo("LARGOMIN") & " A " & Solicitud.Campo("LARGOMAX") & " DIGITOS", "SEGTIMEOUT",
                       Function(Linea) If(EnLargo(Linea, Solicitud) AndAlso Linea.All(AddressOf Char.IsDigit), Trama.Armar("INNRSP", "DATO", Linea), Nothing))
    End Function

    ''' <summary>
    ''' The date is typed as ddMMyyyy, the format of FECHAMIN and FECHAMAX.
    ''' </summary>
    Private Function PedirFecha(ByVal Solicitud As Trama) As String
        Dim Minima As Date = LeerFecha(Solicitud.Campo("FECHAMIN"))
        Dim Maxima As Date = LeerFecha(Solicitud.Campo("FECHAMAX"))
        Return Atender(Solicitud, "FECHA DDMMAAAA ENTRE " & Solicitud.Campo("FECHAMIN") & " Y " & Solicitud.Campo("FECHAMAX"), "SEGTIMEOUT",
                       Function(Linea)
                           Dim Fecha As Date
                           If Not Date.TryParseExact(Linea, "ddMMyyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Fecha) Then Return Nothing
                           If Fecha < Minima OrElse Fecha > Maxima Then Return Nothing
                           Return Trama.Armar("INFRSP", "DATO", Fecha.ToString("ddMMyyyy"))
                       End Function)
    End Function

    Private Function PedirConfirmacion(ByVal Solicitud As Trama) As String
        Return Atender(Solicitud, "1 CONFIRMA, 0 NO CONFIRMA", "SEGTIMEOUT",
                       Function(Linea) If(Linea = "0" OrElse Linea = "1", Trama.Armar("INCRSP", "DATO", Linea), Nothing))
    End Function

    Private Function PedirEncuesta(ByVal Solicitud As Trama) As String
        Return Atender(Solicitud, "IMAGEN " & Solicitud.Campo("NOMBREIMG") & ": 1 MAL, 2 REGULAR, 3 BIEN", "SEGTIMEOUT",
                       Function(Linea) If(Linea = "1" OrElse Linea = "2" OrElse Linea = "3", Trama.Armar("INERSP", "DATO", Linea), Nothing))
    End Function

    ''' <summary>
    ''' The card is swiped as a reader types it: "%track 1?;track 2?;track 3?", each track optional.
    ''' The tracks go back without their sentinels, and DATOBANDA carries the card's BIN (the first
    ''' six digits of the card number, from track 2 or else track 1).
    ''' </summary>
    Private Function LeerBanda(ByVal Solicitud As Trama) As String
        Return Atender(Solicitud, "DESLICE LA TARJETA %PISTA1?;PISTA2?;PISTA3?", "SECS",
                       Function(Linea)
                           Dim Leidas() As String = Pistas(Linea)
                           If Leidas Is Nothing Then Return Nothing
                           Dim Numero As String = If(Leidas(1) <> "", Leidas(1).Split("="c)(0), Leidas(0).Split("^"c)(0).TrimStart("B"c))
                           Return Trama.Armar("BANRSP", "DATOBANDA", Left(Numero, 6), "TRACK1", Leidas(0), "TRACK2", Leidas(1), "TRACK3", Leidas(2))
                       End Function)
    End Function

    ''' <summary>
    ''' The three tracks of a card swiped as a reader types it, or Nothing when the line is not one.
    ''' </summary>
    Private Shared Function Pistas(ByVal Linea As String) As String()
        Dim Leidas As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Linea, "^(?:%([^?]*)\?)?(?:;([^?]*)\?)?(?:;([^?]*)\?)?$")
        If Not Leidas.Success Then Return Nothing
        Return {Leidas.Groups(1).Value, Leidas.Groups(2).Value, Leidas.Groups(3).Value}
    End Function

    ''' <summary>
    ''' Shows the prompt on Pantalla and reads lines from Teclado until Aceptar turns one into the
    ''' reply (Nothing asks again). An empty line, the end of Teclado or a CANRQC that arrives while
    ''' it waits is the customer cancelling (CANRSP); when the seconds in the field CampoSegundos
    ''' pass first, the reply is ERRRSP with code 4 (timeout).
    ''' </summary>
    Private Function Atender(ByVal Solicitud As Trama, ByVal Indicacion As String, ByVal CampoSegundos As String,
                             ByVal Aceptar As Func(Of String, String)) As String
        _Cancelacion.Reset()
        Dim Segundos As Integer = CInt(Val(Solicitud.Campo(CampoSegundos)))
        Dim Limite As DateTime = If(Segundos > 0, DateTime.Now.AddSeconds(Segundos), DateTime.MaxValue)
        Pantalla.WriteLine(Solicitud.Campo("TITULO"))
        Pantalla.WriteLine(Solicitud.Campo("DESCRIPCION"))
        Do
            Pantalla.Write(Indicacion & " (LINEA VACIA CANCELA): ")
            Pantalla.Flush()
            If _Lectura Is Nothing Then _Lectura = Tasks.Task.Factory.StartNew(Function() Teclado.ReadLine(), Tasks.TaskCreationOptions.LongRunning)
            Dim Espera As Integer = If(Limite = DateTime.MaxValue, Timeout.Infinite, CInt(Math.Max(0, (Limite - DateTime.Now).TotalMilliseconds)))
            Select Case WaitHandle.WaitAny({CType(_Lectura, IAsyncResult).AsyncWaitHandle, _Cancelacion}, Espera)
                Case 1
                    Return Trama.Armar("CANRSP")
                Case WaitHandle.WaitTimeout
                    Return Trama.ArmarError(4, "TIEMPO DE ESPERA AGOTADO")
            End Select
            Dim Linea As String = _Lectura.Result
            _Lectura = Nothing
            If String.IsNullOrEmpty(Linea) Then Return Trama.Armar("CANRSP")
            Dim Respuesta As String = Aceptar(Linea)
            If Respuesta IsNot Nothing Then Return Respuesta
        Loop
    End Function

    Private Shared Function EnLargo(ByVal Linea As String, ByVal Solicitud As Trama) As Boolean
        Return Linea.Length >= Val(Solicitud.Campo("LARGOMIN")) AndAlso Linea.Length <= Val(Solicitud.Campo("LARGOMAX"))
    End Function

    Private Shared Function LeerFecha(ByVal Texto As String) As Date
        Return Date.ParseExact(Texto, "ddMMyyyy", Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
