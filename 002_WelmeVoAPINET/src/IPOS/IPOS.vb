' Declares what a POS implementation exposes to the API: card transaction steps, on-device data
' entry prompts, Cedula reads and hash signing, stripe reads, bridge control and updates. The
' newer members take a single ITransaccion that carries both inputs and outputs as named fields.
' The older members take plain arguments and return data through ByRef parameters, with a Boolean
' as the status. Progress reports, field requests and print jobs come back to the caller as
' events, not return values, so a consumer that needs them should subscribe before it starts an
' operation.
Imports WelmeVo.API.NET.IGUIController

Namespace IPOS
Public Interface IPOS
    Enum TipoPOS
        TIPO_POS_FPOS = 0
    End Enum


#Region "Métodos Nuevos"
    ''' <summary>
    ''' This is the ITransaccion overload; a three-string EnviarPing overload sits among the older
    ''' members, and an implementer must supply both.
    ''' </summary>
    Sub EnviarPing(ByVal objTrn As ITransaccion)
    ''' <summary>
    ''' Raised while an operation runs, so the caller can show progress or supply a requested field;
    ''' the argument types come from IGUIController.
    ''' </summary>
    Event ReportarAvanceEnAPI(ByVal objSolicitud As WelmeVo.API.NET.IGUIController.IReporteAvanceEnAPI)
    Event PedirCampoEnAPI(ByVal objSolicitud As IGUIController.ISolicitudCampoEnAPI)
    ''' <summary>
    ''' Printing is handed to the subscriber through this event; the IDocumentoImpresion it carries
    ''' has writable Resultado and MsgResultado properties.
    ''' </summary>
    Event Imprimir(ByVal objDocImpr As IImpresion.IDocumentoImpresion)

#Region "Funciones Tarjetas"
    ''' <summary>
    ''' Each card operation is a Sub that reads from and writes into the same ITransaccion, so any
    ''' result must be looked up in its fields afterwards.
    ''' </summary>
    Sub TarjetasCargarDatosTarjeta(ByVal objTrn As ITransaccion)
    Sub TarjetasProcesarTransaccion(ByVal objTrn As ITransaccion)
    Sub TarjetasConfirmarTransaccion(ByVal objTrn As ITransaccion)
    Sub TarjetasReversarTransaccion(ByVal objTrn As ITransaccion)
    Sub TarjetasConsultarConfirmacionTransaccion(ByVal objTrn As ITransaccion)
    Sub TarjetasProcesarCierre(ByVal objTrn As ITransaccion)
    Sub TarjetasConsultarEstadoCierre(ByVal objTrn As ITransaccion)
    Sub TarjetasReimprimir(ByVal objTrn As ITransaccion)
    Sub TarjetasLeerTarjeta(ByVal objTrn As ITransaccion)
    Sub GestionarPinRSA(ByVal objTrn As ITransaccion)
#End Region

#End Region


    Sub EnviarPing(ByVal EMPCOD As String, ByVal TERMCOD As String, ByVal PDVID As String)
    Sub SetAPIVER(ByVal APIVER As String)
    ''' <summary>
    ''' The Boolean is the status; the four version and device strings come back only through the
    ''' ByRef arguments.
    ''' </summary>
    Function GetVersiones(ByRef vSO As String, ByRef vApp As String, _
                          ByRef SN As String, ByRef Dispositivo As String) As Boolean
    Function DispositivoReiniciar(ByVal EMPCOD As String, ByVal TERMCOD As String, ByVal PDVID As String) As Boolean
    Function CancelarOperacion() As Boolean
    ''' <summary>
    ''' The alphanumeric, numeric and date prompts share one shape: title, description, SegEspera,
    ''' lower and upper bounds, and the entered value returned by reference.
    ''' </summary>
    Function IngresarDatosAlfanumerico(ByVal Titulo As String, ByVal Descripcion As String, _
                                       ByVal SegEspera As Integer, ByVal LargoMin As Integer, _
                                       ByVal LargoMax As Integer, ByRef TextoIng As String) As Boolean
    Function IngresarDatosNumerico(ByVal Titulo As String, ByVal Descripcion As String, _
                                   ByVal SegEspera As Integer, ByVal LargoMin As Integer, _
                                   ByVal LargoMax As Integer, ByRef NumeroIng As String) As Boolean
    ''' <summary>
    ''' Unlike the text prompts, the bounds here are DateTime values and the entered date comes back
    ''' as a DateTime.
    ''' </summary>
    Function IngresarDatosFecha(ByVal Titulo As String, ByVal Descripcion As String, _
                                ByVal SegEspera As Integer, ByVal FechaMin As DateTime, _
                                ByVal FechaMax As DateTime, ByRef FechaIng As DateTime) As Boolean
    ''' <summary>
    ''' The answer comes back as an Integer in respuesta, not as text.
    ''' </summary>
    Function IngresarDatosConfirmacion(ByVal titulo As String, ByVal descripcion As String,
                                   ByVal segEspera As Integer, ByRef respuesta As Integer) As Boolean
    Function IngresarEncuesta(ByVal Titulo As String, ByVal Descripcion As String, _
                              ByVal CantidadBeep As Integer, ByVal SegEspera As Integer, _
                              ByVal NomImagen As String, ByRef Resultado As Integer) As Boolean
    Function DescargarImagen(ByVal NomImagen As String, ByVal ImagenBase64 As String, ByRef Resultado As String) As Boolean
    Function ActivarBridge() As Boolean
    Function VersionBridge(ByRef Version As String) As Boolean
    Function DescargarActualizacion(ByVal Ruta As String) As Boolean
    Function CedulaLeerDatosBiograficos(ByRef Resultado As String) As Boolean
    Function CedulaLiberar(ByRef Resultado As String) As Boolean
    Function CedulaLeerMRZ(ByRef Resultado As String) As Boolean
    Function CedulaLeerNroDoc(ByRef Resultado As String) As Boolean
    ''' <summary>
    ''' Reads one part per call, chosen by NroParte; CantPartes and DatoParte both come back as
    ''' strings, and the photo read below has the same shape.
    ''' </summary>
    Function CedulaLeerCertificadoParte(ByVal NroParte As Integer, _
                                        ByRef CantPartes As String, _
                                        ByRef DatoParte As String) As Boolean
    Function CedulaMatchOnCard(ByVal CI As String, ByVal MinuciaHex As String, _
                                        ByRef Resultado As String) As Boolean
    ''' <summary>
    ''' Takes the message, key and algorithm identifiers, hash and RecordarPin flag, and returns its
    ''' output as a single string in Resultado.
    ''' </summary>
    Function CedulaFirmarHash(ByVal Mensaje As String, _
                            ByVal ClaveId As String, ByVal AlgoId As String, _
                            ByVal Hash As String, ByVal RecordarPin As Boolean, _
                            ByRef Resultado As String) As Boolean
    Function CedulaLeerFotoParte(ByVal NroParte As Integer, _
                                        ByRef CantPartes As String, _
                                        ByRef DatoParte As String) As Boolean
    ''' <summary>
    ''' Returns the whole stripe in Banda and the two tracks separately, all as strings.
    ''' </summary>
    Function LeerBanda(ByVal TipoEncPP As Integer, _
                       ByVal SegEspera As Integer, _
                       ByVal NomCertificado As String, _
                       ByRef Banda As String, ByRef Track1 As String, _
                       ByRef Track2 As String) As Boolean
    ''' <summary>
    ''' Alongside the Boolean, yields an Integer in oSecCod and a string in oSecPaq.
    ''' </summary>
    Function ProcesarComandoSTM(ByVal Comando As String, _
                            ByVal secPaq As String, _
                            ByRef oSecCod As Integer, _
                            ByRef oSecPaq As String) As Boolean
End Interface
End Namespace
