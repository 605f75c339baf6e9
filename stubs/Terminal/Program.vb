' STAND-IN: starts the terminal stand-in (not part of the product).
Module Program
    ''' <summary>
    ''' mono Terminal.exe [--puerto N] [--cedula FILE] [--tarjeta NUMERO:SALDO]: listens on
    ''' 127.0.0.1, by default on the bridge port 2986 that a POS port of 0 selects, until the
    ''' process is stopped; FILE is an identity card inserted in its reader (see
    ''' CedulaEjemplo.txt); --tarjeta lays a contactless card with that number and balance on the
    ''' antenna, the card that the card jobs read.
    ''' </summary>
    Sub Main(ByVal Argumentos() As String)
        Dim Puerto As Integer = 2986
        Dim Terminal As New Terminal()
        For i As Integer = 0 To Argumentos.Length - 2
            If Argumentos(i) = "--puerto" Then Puerto = CInt(Argumentos(i + 1))
            If Argumentos(i) = "--cedula" Then Terminal.InsertarCedula(Argumentos(i + 1))
            If Argumentos(i) = "--tarjeta" Then
                Terminal.TarjetaNro = Argumentos(i + 1).Split(":"c)(0)
                Terminal.TarjetaSaldo = CLng(Argumentos(i + 1).Split(":"c)(1))
            End If
        Next
        Dim Servidor As New ServidorTCP(Puerto, AddressOf Terminal.Responder)
        Servidor.Iniciar()
        Console.Error.WriteLine("TERMINAL STAND-IN ESCUCHANDO EN 127.0.0.1:" & Servidor.Puerto)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
