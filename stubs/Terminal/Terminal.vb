' STAND-IN: the payment terminal (PIN pad) that this machine lacks; not part of the product.
' It answers the API's requests as ../../shared/terminal-protocol.md describes them, from the
' request and from its own state. Each group of commands lives in a file of its own (Partial).
Imports System.Threading
Imports WelmeVo.API.NET.FPOS

Partial Public Class Terminal
    Public Property VersionSO As String = "SO-STANDIN-1.0"
    Public Property VersionApp As String = "1.00"
    Public Property NroSerie As String = "STANDIN0001"
    Public Property Modelo As String = "STANDIN"

    ''' <summary>
    ''' Set by CANRQC; a request that waits for the customer ends with CANRSP when it is set.
    ''' </summary>
    Protected ReadOnly _Cancelacion As New ManualResetEvent(False)

    ''' <summary>
    ''' What the terminal shows and where the customer types: by default the console.
    ''' </summary>
    Public Property Pantalla As IO.TextWriter = Console.Out
    Public Property Teclado As IO.TextReader = Console.In

    ''' <summary>
    ''' Answers one request (uncompressed, or "X" + zlib as the API compresses it).
    ''' </summary>
    Public Function Responder(ByVal Mensaje As String) As String
        If Mensaje.StartsWith("X") Then Mensaje = New StringCompressor().DescomprimirTextoZLib(Mensaje.Substring(1))
        Dim Solicitud As New Trama(Mensaje)
        If Reiniciando Then Return Trama.ArmarError(2, "TERMINAL REINICIANDO")
        Try
            Select Case Solicitud.Comando
                Case "APIRQC"
                    Return Trama.Armar("APIRSP", "CODRESP", 0, "MSGRESP", "LISTO")
                Case "VERRQC"
                    Return Trama.Armar("VERRSP", "VSO", VersionSO, "VAPP", VersionApp, "SN", NroSerie, "DISMOD", Modelo)
                Case "CANRQC"
                    _Cancelacion.Set()
                    Pantalla.WriteLine("OPERACION CANCELADA")
                    Return Trama.Armar("CANRSP")
                Case "CDBRQC"
                    Return Trama.Armar("CDBRSP", "DATO", DatoCedula("DATOSBIOGRAFICOS"))
                Case "CMRRQC"
                    Return Trama.Armar("CMRRSP", "DATO", DatoCedula("MRZ"))
                Case "CNDRQC"
                    Return Trama.Armar("CNDRSP", "DATO", DatoCedula("NRODOC"))
                Case "CLIRQC"
                    Return LiberarCedula()
                Case "CCTRQC"
                    Return ParteCedula("CCTRSP", "CERTIFICADO", Solicitud)
                Case "CLFRQC"
                    Return ParteCedula("CLFRSP", "FOTO", Solicitud)
                Case "CFHRQC"
                    Return FirmarHashCedula(Solicitud)
                Case "CMCRQC"
                    Return CompararMinuciasCedula(Solicitud)
                Case "STMRQC"
                    Return ResponderSTM(Solicitud)
                Case "INARQC"
                    Return PedirAlfanumerico(Solicitud)
                Case "INNRQC"
                    Return PedirNumero(Solicitud)
                Case "INFRQC"
                    Return PedirFecha(Solicitud)
                Case "INCRQC"
                    Return PedirConfirmacion(Solicitud)
                Case "INERQC"
                    Return PedirEncuesta(Solicitud)
                Case "BANRQC"
                    Return LeerBanda(Solicitud)
                Case "REBRQC"
                    Return Reiniciar()
                Case "UPFRQC"
                    Return InstalarPaquete(Solicitud)
                Case "DWIRQC"
                    Return RecibirParteImagen(Solicitud)
                Case "BRGRQC"
                    Return ActivarBridge()
                Case "BVERQC"
                    Return InformarVersionBridge()
                Case "RSARQC"
                    Return GestionarPin(Solicitud)
                Case "ATJRQC"
                    Return DatosTarjeta()
                Case "ATRRQC"
                    Return ProcesarVenta(Solicitud)
                Case "ACARSP", "ARARSP", "PRNRSP"
                    Return Continuar(Solicitud)
                Case "ATCRQC"
                    Return ConfirmarVenta(Solicitud)
                Case "ATORQC"
                    Return ConsultarConfirmacion(Solicitud)
                Case "ARVRQC"
                    Return ReversarVenta(Solicitud)
                Case "ACRRQC"
                    Return ProcesarCierre()
                Case "ACORQC"
                    Return ConsultarCierre(Solicitud)
                Case "PRRRQC"
                    Return Reimprimir(Solicitud)
                Case "AMSRQC"
                    Return LeerTarjeta(Solicitud)
                Case Else
                    Return Trama.ArmarError(2, "COMANDO " & Solicitud.Comando & " NO SOPORTADO")
            End Select
        Catch ex As Exception
            Return Trama.ArmarError(2, ex.Message)
        End Try
    End Function
End Class
