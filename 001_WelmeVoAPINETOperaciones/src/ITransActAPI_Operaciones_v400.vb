Imports WelmeVo.API.NET.Core

''' <summary>
''' Members report success through their Boolean result and return data through ByRef parameters, so
''' callers must pass variables, not literals or properties, to receive output. The String[n] notes
''' in the member docs give each value's maximum length. CodigoError and MensajeError give the
''' detail after a failed call.
''' </summary>
Public Interface ITransActAPI_Operaciones_v400
    ''' <summary>
    ''' Read-only: callers can use the IConfiguracion instance the implementation exposes but cannot
    ''' assign a different one through this interface.
    ''' </summary>
    ReadOnly Property Configuracion() As IConfiguracion

    ''' <summary>
    ''' The terminal link used by the next call. -1 or empty takes the value of the settings file.
    ''' </summary>
    Interface IConfiguracion
        Property TipoPOS As Integer
        Property TipoCnxPOS As Integer
        Property EmpCod As String
        Property TermCod As String
        Property PDVId As String
        Property DireccionPOS As String
        Property PuertoPOS As Integer
        Property SegsTimeoutPOS As Integer
        Property ModoEmulacion As Boolean
        Property PermiteCancelar As Integer
        Property TrazaEncendida As Boolean
    End Interface

#Region "Funciones de Utilitarios generales de la Terminal"

    Function CancelarOperacion() As Boolean

    ''' <summary>
    ''' Devuelve las versiones actuales del SO, Aplicación y el número de serie, en caso de ser Ingenico, el número de serie es el del lector de chip sin contacto
    ''' </summary>
    ''' <param name="vSO">String[100]</param>
    ''' <param name="vApp">String[100]</param>
    ''' <param name="SN">String[100]</param>
    ''' <param name="Dispositivo">String[100]</param>
    ''' <return>Si terminó exitosamente</return>
    Function GetVersiones(ByRef vSO As String, ByRef vApp As String, ByRef SN As String, ByRef Dispositivo As String) As Boolean

    ''' <summary>
    ''' Reinicia el dispositivo
    ''' </summary>
    ''' <return>Si terminó exitosamente</return>
    Function DispositivoReiniciar() As Boolean

    ''' <summary>
    ''' Actualiza la aplicación y elimina el paquete a desinstalar, si es que existiera, se debe copiar en la carpeta UserData
    ''' </summary>
    ''' <param name="Ruta">String[255]</param>
    ''' <return>Si terminó exitosamente</return>
    Function ActualizarAplicacion(ByVal Ruta As String) As Boolean

    ''' <summary>
    ''' Descargar imágen que se usará como leyenda en la PIN PAD en las transacciones
    ''' </summary>
    ''' <param name="NomImagen">String[100]</param>
    ''' <param name="ImagenBase64">String</param>
    ''' <return>Si terminó exitosamente</return>
    Function DescargarImagen(ByVal NomImagen As String, ByVal ImagenBase64 As String) As Boolean

    ''' <summary>
    ''' Activa el bridge de desarrollo
    ''' </summary>
    ''' <return>Si terminó exitosamente</return>
    Function ActivarBridge() As Boolean

    ''' <summary>
    ''' Obtiene la versión del bridge instalado en la terminal
    ''' </summary>
    ''' <param name="Version">String[23]</param>
    ''' <return>Si terminó exitosamente</return>
    Function GetVersionBridge(ByRef Version As String) As Boolean

    ''' <summary>
    ''' Obtiene la versión del paquete instalado en la terminal
    ''' </summary>
    ''' <param name="Version">String[23]</param>
    ''' <return>Si terminó exitosamente</return>
    Function GetVersionAPI(ByRef Version As String) As Boolean

    ''' <summary>
    ''' Codigo de error asociado a la operación que dio error.
    ''' </summary>
    ''' <return>Numero de error</return>
    Function CodigoError() As Integer
    ''' <summary>
    ''' Mensaje de error asociado a la operación que dio error.
    ''' </summary>
    ''' <return>Cadena asociada al error generado</return>
    Function MensajeError() As String

#End Region

#Region "Funciones de Cédula de Identidad"

    ''' <summary>
    ''' The CED members return their data as a string through ODato and keep the Boolean success
    ''' result. CEDLiberarCedula is the only one with no output parameter.
    ''' </summary>
    Function CEDLeerCedula(ByRef ODato As String) As Boolean
    Function CEDObtenerMRZ(ByRef ODato As String) As Boolean
    Function CEDObtenerIDDocumento(ByRef ODato As String) As Boolean
    ''' <summary>
    ''' AlgoId is a Byte, so only 0 to 255 can be passed. HashHex is passed as text, not as a byte
    ''' array, so the caller is responsible for the hex encoding.
    ''' </summary>
    Function CEDFirmaExterna(ByVal Mensaje As String, ByVal AlgoId As Byte, ByVal HashHex As String, ByRef ODato As String) As Boolean
    Function CEDMachOnCard(ByVal CI As String, ByVal MinuciaHex As String, ByRef ODato As String) As Boolean '<-- No se sabe que es en el documento de APIs
    Function CEDObtenerCertificado(ByRef ODato As String) As Boolean
    Function CEDObtenerFoto(ByRef ODato As String) As Boolean
    Function CEDLiberarCedula() As Boolean

#End Region

#Region "Funciones de Moneda Electronica"
    ''' <summary>
    ''' Devuelve el tipo de la variante que esta utilizando una transaccion.
    ''' Se utiliza para determinar el tipo de Terminal en que se esta ejecutando la aplicacion.
    ''' Los tipos son: TERMINAL_SIMULADO, TERMINAL_TRANSACT, TERMINAL_KOOAR, ....
    ''' </summary>
    ''' <param name="Version">String[8]</param>
    ''' <return>Si terminó exitosamente</return>
    Function GetVersion(ByRef Version As String) As Boolean

    ''' <summary>
    ''' Inicializa una sesión de Débito/Crédito.
    ''' </summary>
    ''' <return>Si terminó exitosamente</return>
    Function DSIniciar() As Boolean

    ''' <summary>
    ''' Termina en forma controlada una sesión de Débito/Crédito.
    ''' </summary>
    ''' <return>Si terminó exitosamente</return>
    Function DSFinalizar() As Boolean

    ''' <summary>
    ''' Envía el evento para abrir sesión en el host.
    ''' Retorna el paquete seguridad (el host debe conformar la apertura de sesión).
    ''' </summary>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSAbrirSesion(ByRef OSecPaq As String) As Boolean

    ''' <summary>
    ''' Devuelve la confirmación de la apertura de sesión en el host (número de sesión).
    ''' </summary>
    ''' <param name="ISecPaq">String[600]</param>
    ''' <param name="OSesId">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSConfirmarAperturaSesion(ByVal ISecPaq As String, ByRef OSesId As Integer) As Boolean

    ''' <summary>
    ''' Inicia una operación para obtener las opciones para recargar una tarjeta prepaga.
    ''' </summary>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSOpcionesRecargaTarjeta(ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Inicia una operación para consultar los datos de una tarjeta prepaga antes de recargarla.
    ''' </summary>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSConsultaRecargaTarjeta(ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Envía el evento para recargar una tarjeta prepaga.
    ''' </summary>
    ''' <param name="ISecPaq">String[800]</param>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    ''' <remarks>
    ''' El ISecPaq es el paquete de respuesta del Host.
    ''' Devuelve el paquete con el último saldo de la tarjeta de débito usada como IPAN en la recarga.
    ''' Devuelve también el identificador de la transacción que genera el host por la recarga.
    ''' </remarks>
    Function DSRecargaTarjeta(ByVal ISecPaq As String, ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Inicia una operación para consultar datos antes de Anular la recarga de una tarjeta prepaga.
    ''' </summary>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    ''' <remarks>El OSecPaq es el paquete secundario a enviar al host.
    ''' Devuelve el OID de la transaccion tomada como referencia en este evento.</remarks>
    Function DSConsultaAnularRecargaTarjeta(ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Envía el evento de anular la recarga de una tarjeta prepaga.
    ''' </summary>
    ''' <param name="ISecPaq">String[800]</param>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    ''' <remarks>El ISecPaq es el paquete de respuesta del Host.
    ''' Devuelve el paquete secundario a enviar al host.
    ''' Devuelve el id de la transacción que pasa a la Linea en la cual se cancela recarga y pasa a la Linea6 con estado anulado.</remarks>
    Function DSAnularRecargaTarjeta(ByVal ISecPaq As String, ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Inicia una operación para consultar datos antes de Transferir saldo entre tarjeta prepaga y tarjeta de débito.
    ''' </summary>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    ''' <remarks>El OSecPaq es el paquete secundario a enviar al host.</remarks>
    Function DSConsultaTransferirSaldoTarjeta(ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Envía el evento de transferencia de saldo entre tarjeta prepaga y tarjeta de débito.
    ''' </summary>
    ''' <param name="ISecPaq">String[800]</param>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <return>Si terminó exitosamente</return>
    ''' <remarks>El ISecPaq es el paquete de respuesta del Host.
    ''' Devuelve el paquete secundario a enviar al host. (no hay compo)</remarks>
    Function DSTransferirSaldoTarjeta(ByVal ISecPaq As String, ByRef OSecPaq As String) As Boolean

    ''' <summary>
    ''' Inicia una operación para el reparar una tarjeta prepaga en CAT.
    ''' </summary>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSConsultaRepararTarjeta(ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Envía el evento para reparar una tarjeta prepaga en CAT.
    ''' </summary>
    ''' <param name="ISecPaq">String[800]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    ''' <remarks>El ISecPaq es el paquete de respuesta del Host.
    ''' Devuelve el id de la transaccion tomado como referencia para la reparación.</remarks>
    Function DSRepararTarjeta(ByVal ISecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Confirmar transacción de Débito o Crédito.
    ''' </summary>
    ''' <param name="ISecPaq">String[800]</param>
    ''' <param name="OConfId">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSConfirmaTransaccion(ByVal ISecPaq As String, ByRef OConfId As Integer) As Boolean

    ''' <summary>
    ''' Cierra la sesión en el Host.
    ''' </summary>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSCerrarSesion(ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Pregunta si hay Tarjeta MiFare en la antena, devuelve el PAN - OK
    ''' </summary>
    ''' <param name="ONroMiFare">String[20]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSHayTarjeta(ByRef ONroMiFare As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Devuelve el número del chip de seguridad.
    ''' </summary>
    ''' <param name="ONroSAM">String[100]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSObtenerNumeroSAM(ByRef ONroSAM As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Devuelve la versión actual de Firmware del Antisabotaje.
    ''' </summary>
    ''' <param name="OVersionFirmware">String[100]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSObtenerVersionFirmware(ByRef OVersionFirmware As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Devuelve el ID del STM.
    ''' </summary>
    ''' <param name="OIDSTM">String[100]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSObtenerIDSTM(ByRef OIDSTM As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Inicia una operación para consultar los datos de una tarjeta prepaga antes de empadronarla.
    ''' </summary>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSConsultaEmpadronarTarjeta(ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean
    ''' <summary>
    ''' This has the same signature as DSRecargaTarjeta and follows DSConsultaEmpadronarTarjeta in
    ''' the same way. The consulta call produces the OSecPaq for the host, and the host's reply
    ''' comes back in here as ISecPaq. On DSRecargaTarjeta that reply is documented as up to 800
    ''' characters and the outgoing packet as up to 600.
    ''' </summary>
    Function DSEmpadronarTarjeta(ByVal ISecPaq As String, ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean

    ''' <summary>
    ''' Envía el evento de pago de una factura con tarjeta prepaga. Actualizar Post Pago
    ''' </summary>
    ''' <param name="OSecPaq">String[600]</param>
    ''' <param name="OSecCod">Int32</param>
    ''' <return>Si terminó exitosamente</return>
    Function DSConsultaActualizarPostPago(ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean
    ''' <summary>
    ''' This is the second step after DSConsultaActualizarPostPago. ISecPaq carries the host's reply
    ''' to the packet that the consulta call returned, in the same pattern as the other
    ''' consulta/event pairs.
    ''' </summary>
    Function DSActualizarPostPago(ByVal ISecPaq As String, ByRef OSecPaq As String, ByRef OSecCod As Integer) As Boolean
    ''' <summary>
    ''' The function result and OSesion are two separate answers. A False result reports the call's
    ''' outcome under the interface's success convention and does not by itself mean that no session
    ''' is open. Whether a session is open comes back only through OSesion.
    ''' </summary>
    Function DSHaySessionAbierta(ByRef OSesion As Boolean) As Boolean

    ''' <summary>
    ''' Like most DS members, this returns a secondary Int32 code through OSecCod in addition to the
    ''' Boolean result.
    ''' </summary>
    Function DSMiFareOff(ByRef OSecCod As Integer) As Boolean
    ''' <summary>
    ''' The Boolean result is the outcome of this query itself. The value being asked for comes back
    ''' through OSecCod.
    ''' </summary>
    Function DSGetLastCTLSError(ByRef OSecCod As Integer) As Boolean
#End Region

#Region "Funciones de interacción con el PIN PAD"
    ''' <summary>
    ''' Solicita un numero de X digitos al usuario
    ''' </summary>
    ''' <param name="Titulo">String[30]</param>
    ''' <param name="Descripcion">String[100]</param>
    ''' <param name="SegEspera">Int32</param>
    ''' <param name="LargoMin">Int32</param>
    ''' <param name="LargoMax">Int32</param>
    ''' <param name="NumeroIng">String[30]</param>
    ''' <return>Si terminó exitosamente</return>
    Function PedirNumero(ByVal Titulo As String, ByVal Descripcion As String, ByVal SegEspera As Integer, _
                         ByVal LargoMin As Integer, ByVal LargoMax As Integer, ByRef NumeroIng As String) As Boolean

    ''' <summary>
    ''' Takes the same parameters as PedirNumero, with the text returned in TextoIng. PedirNumero
    ''' documents Titulo as up to 30, Descripcion up to 100 and the entered value up to 30
    ''' characters. LargoMin and LargoMax are passed separately, so callers should keep LargoMin no
    ''' greater than LargoMax.
    ''' </summary>
    Function PedirAlfanumerico(ByVal Titulo As String, ByVal Descripcion As String, ByVal SegEspera As Integer, _
                         ByVal LargoMin As Integer, ByVal LargoMax As Integer, ByRef TextoIng As String) As Boolean

    ''' <summary>
    ''' Solicita un fecha al usuario
    ''' </summary>
    ''' <param name="Titulo">String[30]</param>
    ''' <param name="Descripcion">String[100]</param>
    ''' <param name="SegEspera">Int32</param>
    ''' <param name="FechaMin">DateTime</param>
    ''' <param name="FechaMax">DateTime</param>
    ''' <param name="FechaIng">DateTime</param>
    ''' <return>Si terminó exitosamente</return>
    Function PedirFecha(ByVal Titulo As String, ByVal Descripcion As String, ByVal SegEspera As Integer, _
                         ByVal FechaMin As Date, ByVal FechaMax As Date, ByRef FechaIng As Date) As Boolean

    ''' <summary>
    ''' Solicita una confirmacion(S/N) al usuario.
    ''' </summary>
    ''' <param name="Titulo">String[30]</param>
    ''' <param name="Descripcion">String[100]</param>
    ''' <param name="SegEspera">Int32</param>
    ''' <param name="Respuesta">Int32 (0 --> No confirma, 1 --> Confirma)</param>
    ''' <return>Si terminó exitosamente</return>
    Function PedirConfirmacion(ByVal Titulo As String, ByVal Descripcion As String, ByVal SegEspera As Integer, ByRef Respuesta As Integer) As Boolean
    ''' <summary>
    ''' Resultados posibles de una encuesta a través del Pin Pad.
    ''' </summary>
    Enum PinPadResultadoEncuesta
        ''' <summary>
        ''' These numbers match the Int32 codes documented for ConsultarSatisfaccion (0 no response,
        ''' 1 bad, 2 fair, 3 good), so they must not be renumbered. Because 0 is the default for an
        ''' enum variable, a Resultado that is never assigned reads as ppRespNoResponde.
        ''' </summary>
        ppRespNoResponde = 0
        ppRespMal = 1
        ppRespRegular = 2
        ppRespBien = 3
    End Enum

    ''' <summary>
    ''' Solicita al usuario una opinion sobre la atencion recibida
    ''' </summary>
    ''' <param name="CantidadBeep">Int32</param>
    ''' <param name="SegEspera">Int32</param>
    ''' <param name="Resultado">Int32 (0 --> No responde, 1 --> Mal, 2 --> Regular, 3 --> Bien)</param>
    ''' <return>Si terminó exitosamente</return>
    Function ConsultarSatisfaccion(ByVal CantidadBeep As Integer, ByVal SegEspera As Integer, ByRef Resultado As PinPadResultadoEncuesta) As Boolean

#End Region

#Region "Funciones de interacción con otros dispositivos"

    ''' <summary>
    ''' Declared inside the interface, so outside code names it as
    ''' ITransActAPI_Operaciones_v400.IDatoBanda. All three members are read/write, so any
    ''' implementer must supply setters too.
    ''' </summary>
    Interface IDatoBanda
        Property Banda() As String
        Property Track1() As String
        Property Track2() As String
    End Interface

    ''' <summary>
    ''' DatoTarjeta is ByRef, so the implementation may assign a different IDatoBanda instance to
    ''' the caller's variable. Read the tracks from that variable after the call, not from a
    ''' reference saved before it. The caller may also pass Nothing.
    ''' </summary>
    Function LeerBanda(ByRef DatoTarjeta As IDatoBanda) As Boolean

#End Region


End Interface
