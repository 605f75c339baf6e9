' STAND-IN: the close concentrator stand-in (not the product). Serves the contract that
' CnxConcentrador.Concentrador calls, on 127.0.0.1.
Imports System.ServiceModel
Imports System.Xml.Linq
Imports WelmeVo.API.NET.CnxConcentrador.TarjCierre

''' <summary>
''' Each posted close gets a new token and a new lot number, and is done at once: querying its
''' token reports it finished, with the close data and voucher built from what was posted. A
''' token it never gave is answered with CodResp 1. Closes live only in this process.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class ServicioCierre
    Implements ITarjetasCierre_400

    Private ReadOnly _Cierres As New Dictionary(Of String, ITarjetasCierre_400RespuestaConsultarCierre)
    Private _UltimoLote As Integer

    Public Shared Function Url(ByVal Puerto As Integer) As String
        Return "http://127.0.0.1:" & Puerto & "/TarjetasCierre_400"
    End Function

    ''' <summary>
    ''' Opens a new service at Url(Puerto); closing the host stops it.
    ''' </summary>
    Public Shared Function Iniciar(ByVal Puerto As Integer) As ServiceHost
        Dim Host As New ServiceHost(New ServicioCierre(), New Uri(Url(Puerto)))
        Host.AddServiceEndpoint(GetType(ITarjetasCierre_400), New BasicHttpBinding(), "")
        Host.Open()
        Return Host
    End Function

    Public Function PostearCierre(ByVal Cierre As ITarjetasCierre_400Cierre) As ITarjetasCierre_400RespuestaPostearCierre Implements ITarjetasCierre_400.PostearCierre
        Dim Token As String = Guid.NewGuid().ToString()
        Dim Lote As Integer = Threading.Interlocked.Increment(_UltimoLote)
        Dim FechaHora As DateTime = DateTime.UtcNow
        Dim Estado As New ITarjetasCierre_400RespuestaConsultarCierre With {
            .CodResp = 0, .MsgResp = "CIERRE FINALIZADO", .Finalizado = True, .Estado = "FINALIZADO",
            .DisVoucher = String.Join(vbCrLf, "CIERRE DE LOTE", "Empresa: " & Cierre.EmpCod & "  Term.: " & Cierre.TermCod,
                                      "PDV: " & Cierre.PdvId & "  Procesador: " & Cierre.ProcId, FechaHora.ToString("dd/MM/yyyy HH:mm:ss") & " UTC",
                                      "***LOTE " & Lote & " CERRADO***"),
            .DatosCierre = New XElement("COLECCION", New XElement("CIERRE",
                Campo("PROCESADORID", Cierre.ProcId), Campo("LOTE", Lote), Campo("APROBADO", "TRUE"),
                Campo("CODRESPADQ", "00"), Campo("MSGRESP", "APROBADO"),
                Campo("FCHHORA", FechaHora.ToString("yyyy-MM-dd'T'HH:mm:ss'Z'")), Campo("TID", Cierre.TermCod))).ToString(SaveOptions.DisableFormatting)}
        SyncLock _Cierres
            _Cierres(Token) = Estado
        End SyncLock
        Console.Error.WriteLine("CONCENTRADOR: CIERRE " & Token & " DE " & Cierre.EmpCod & "/" & Cierre.TermCod & ", LOTE " & Lote)
        Return New ITarjetasCierre_400RespuestaPostearCierre With {.CodResp = 0, .MsgResp = "CIERRE RECIBIDO", .TokenNro = Token}
    End Function

    Public Function ConsultarCierre(ByVal TokenNro As String) As ITarjetasCierre_400RespuestaConsultarCierre Implements ITarjetasCierre_400.ConsultarCierre
        SyncLock _Cierres
            If TokenNro IsNot Nothing AndAlso _Cierres.ContainsKey(TokenNro) Then Return _Cierres(TokenNro)
        End SyncLock
        Return New ITarjetasCierre_400RespuestaConsultarCierre With {.CodResp = 1, .MsgResp = "TOKEN DE CIERRE " & TokenNro & " DESCONOCIDO"}
    End Function

    Public Function CancelarCierre(ByVal TokenNro As String) As ITarjetasCierre_400RespuestaCancelarCierre Implements ITarjetasCierre_400.CancelarCierre
        Throw New NotSupportedException("LA API NO CANCELA CIERRES")
    End Function

    Public Function PostearConsultaUltimoCierre(ByVal ConsultaUltimoCierre As ITarjetasCierre_400Cierre) As ITarjetasCierre_400RespuestaPostearCierre Implements ITarjetasCierre_400.PostearConsultaUltimoCierre
        Throw New NotSupportedException("LA API NO CONSULTA EL ULTIMO CIERRE")
    End Function

    ''' <summary>
    ''' A field of the close tree: "&lt;NAME&gt;&lt;VALOR&gt;value&lt;/VALOR&gt;&lt;/NAME&gt;".
    ''' </summary>
    Private Shared Function Campo(ByVal Nombre As String, ByVal Valor As Object) As XElement
        Return New XElement(Nombre, New XElement("VALOR", Valor))
    End Function
End Class
