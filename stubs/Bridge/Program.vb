' STAND-IN: starts the USB bridge stand-in (not part of the product).
Module Program
    ''' <summary>
    ''' mono Bridge.exe [--puerto N] [--empcod E] [--termcod T]: listens on 127.0.0.1, by default
    ''' on the bridge port 2986, for the terminal E/T (default EMP1/T0001) that it hosts, until the
    ''' process is stopped.
    ''' </summary>
    Sub Main(ByVal Argumentos() As String)
        Dim Puerto As Integer = 2986
        Dim EmpCod As String = "EMP1"
        Dim TermCod As String = "T0001"
        For i As Integer = 0 To Argumentos.Length - 2
            Select Case Argumentos(i)
                Case "--puerto" : Puerto = CInt(Argumentos(i + 1))
                Case "--empcod" : EmpCod = Argumentos(i + 1)
                Case "--termcod" : TermCod = Argumentos(i + 1)
            End Select
        Next
        Dim Bridge As New ServidorBridgeUSB(Puerto, EmpCod, TermCod, New Terminal.Terminal())
        Bridge.Iniciar()
        Console.Error.WriteLine("BRIDGE USB STAND-IN ESCUCHANDO EN 127.0.0.1:" & Bridge.Puerto & " PARA EL TERMINAL " & EmpCod & "/" & TermCod)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
