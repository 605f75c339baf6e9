' EXAMPLE: a point-of-sale program selling through the Tarjetas facade (not part of the product).
Module Program
    ''' <summary>
    ''' mono Venta.exe [--puerto N]: without arguments the API emulates the terminal; with
    ''' --puerto it talks TCP to the terminal at 127.0.0.1:N (the terminal stand-in). It reads the
    ''' card, processes a sale of 123.45 and prints what comes back. The terminal's questions open
    ''' WinForms dialogs, so it needs a display (xvfb-run -a mono Venta.exe where there is none).
    ''' </summary>
    Sub Main(ByVal Argumentos() As String)
        Dim Api As New TransActAPI_Tarjetas_v400()
        Api.Configuracion.ModoEmulacion = True
        Api.Configuracion.GUI.GUITipo = 0
        Dim i As Integer = Array.IndexOf(Argumentos, "--puerto")
        If i >= 0 Then
            Api.Configuracion.ModoEmulacion = False
            Api.Configuracion.POSTipoCnx = 0
            Api.Configuracion.POSDireccionIP = "127.0.0.1"
            Api.Configuracion.POSPuerto = CInt(Argumentos(i + 1))
        End If

        Dim Trn = Api.Transaccion
        AddHandler Trn.ReporteDeAvance, Sub(Mensaje) Console.WriteLine("  ... " & Mensaje)
        Trn.EmpCod = "EMP1"
        Trn.TermCod = "T0001"
        Trn.PDVId = "CAJA1"
        Trn.Operacion = "VENTA"
        Trn.MonedaISO = "0858"
        Trn.Monto = 12345

        Console.WriteLine("Terminal listo: " & Trn.DispositivoEstado())
        If Not Trn.CargarDatosTarjeta() Then
            Console.WriteLine("No se leyó la tarjeta: " & Trn.Respuesta.MsgRespuesta)
            Return
        End If
        With Trn.DatosTarjeta
            Console.WriteLine("Tarjeta " & .TarjetaNro & " (" & .TarjetaTipo & "), adquirente " & .TarjetaId)
        End With

        Trn.ProcesarTransaccion()
        With Trn.Respuesta
            Console.WriteLine("Aprobada: " & .Aprobada & "  Cod: " & .CodRespuesta & "  " & .MsgRespuesta)
            Console.WriteLine("Transacción " & .TransaccionId & "  Autorización " & .NroAutorizacion & "  Lote " & .Lote & "  Ticket " & .Ticket)
            With .DatosTransaccion
                Console.WriteLine("Monto " & Format(.Monto / 100, "0.00") & " " & .MonedaISO & " en " & .Cuotas & " cuotas, tarjeta " & .TarjetaNro & ", titular " & .Extendida.TarjetaTitular)
            End With
            ' The facade splits the voucher at each CR: a line after a CR LF starts with the LF.
            For Each Linea As String In .Voucher
                Console.WriteLine("| " & Linea.TrimStart(CChar(vbLf)))
            Next
        End With
    End Sub
End Module
