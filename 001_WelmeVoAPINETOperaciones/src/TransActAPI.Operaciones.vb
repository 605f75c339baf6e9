' Wraps a card-terminal device driver for callers through a single interface, turning each public
' operation into one short-lived exchange with the device. Every device operation follows the same
' sequence: it clears the error state, builds a TransActOperaciones from the current settings in
' Configuracion, waits until at least 100 ms have passed since the last call, delegates to the
' device object, and finally stamps the time and drops the device object. Failures never escape as
' exceptions: each operation returns False and leaves a numeric code and a message for CodigoError
' and MensajeError to read. The last-call timestamp is Shared, so the pacing spans every instance
' in the process. Identity-card reads, STM command calls, pin-pad prompts and magnetic-stripe
' reads all go through this same sequence, with a few version and bridge calls skipping the
' pacing.
Imports WelmeVo.API.NET.Core

''' <summary>
''' ClassInterfaceType.None stops COM from generating a class interface, so COM clients reach this
''' class only through ITransActAPI_Operaciones_v400.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class TransActAPI_Operaciones_v400
    Implements ITransActAPI_Operaciones_v400

#Region "Constantes y Variables"
    ''' <summary>
    ''' Minimum gap in milliseconds between the end of one device call and the start of the next;
    ''' EsperarIntervaloMinimoEntreLlamadas polls until this gap has passed.
    ''' </summary>
    Private Const MILISEGUNDOS_INTERVALO_LLAMADAS As Integer = 100
    ''' <summary>
    ''' Settings object exposed through the Configuracion property; the caller fills it in, and it
    ''' is read afresh each time a device object is built, so changes take effect on the next
    ''' operation.
    ''' </summary>
    Private _objConfiguracion As CConfiguracion
    ''' <summary>
    ''' Device object for the call in progress only: ConstruirTransactOperaciones creates it, and it
    ''' is set back to Nothing in every public operation's Finally block except GetVersionAPI.
    ''' </summary>
    Private _objTransact As TransActOperaciones
    ''' <summary>
    ''' Result code of the last operation: 1 after LimpiarError, 2 for a generic exception, or the
    ''' value mapped by ObtenerCodigoError for a TransactApiException.
    ''' </summary>
    Private _CodigoError As Integer
    Private _MensajeError As String

    Private Const _SegundosTimeOutDefecto As Integer = 30

    ''' <summary>
    ''' Driver result codes, used only by ObtenerCodigoError to translate
    ''' TransactApiException.Codigo into the value reported by CodigoError.
    ''' </summary>
    Private Enum PinPadError
        ppError = 0
        ppAprobado = 1
        ppNOAprobado = 2
        ppCancel = 3
        ppTimeOut = 4
    End Enum

    ''' <summary>
    ''' Shared across all instances, so two objects of this class in one process are paced against
    ''' each other; DateTime.MinValue means no call has finished yet and disables the wait.
    ''' </summary>
    Private Shared TmstUltimaLlamada As DateTime = DateTime.MinValue
#End Region
#Region "Constructores"
    ''' <summary>
    ''' Starts with empty settings (see CConfiguracion) and a zero code, which differs from the 1
    ''' that LimpiarError sets at the start of each operation.
    ''' </summary>
    Public Sub New()
        _objConfiguracion = New CConfiguracion()
        _CodigoError = 0
        _MensajeError = String.Empty
    End Sub
#End Region
#Region "Administración Clase"
    ''' <summary>
    ''' Builds the device object only when none exists, so the part-reading helpers can reuse the
    ''' one built by their caller; each public operation releases it afterwards, so in practice
    ''' every operation gets a fresh object.
    ''' </summary>
    Private Sub ConstruirTransactOperaciones()
        If (IsNothing(_objTransact)) Then
            Dim TipoPOS As Integer = _objConfiguracion.TipoPOS
            Dim TipoCnxPOS As Integer = _objConfiguracion.TipoCnxPOS
            Dim EmpCod As String = _objConfiguracion.EmpCod
            Dim TermCod As String = _objConfiguracion.TermCod
            Dim PDVId As String = _objConfiguracion.PDVId
            Dim DireccionPOS As String = _objConfiguracion.DireccionPOS
            Dim PuertoPOS As Integer = _objConfiguracion.PuertoPOS
            Dim SegsTimeoutPOS As Integer = _objConfiguracion.SegsTimeoutPOS
            Dim ModoEmulacion As Boolean = _objConfiguracion.ModoEmulacion
            Dim TrazaEncendida As Boolean = _objConfiguracion.TrazaEncendida
            Dim PermiteCancelar As Integer = _objConfiguracion.PermiteCancelar

            ' The file version of the running assembly is passed to the device object as text; a
            ' null or empty FileVersion is passed unchanged.
            Dim strFileName As String = Reflection.Assembly.GetExecutingAssembly.Location
            Dim strVersionFromFile As String = FileVersionInfo.GetVersionInfo(strFileName).FileVersion
            If Not String.IsNullOrEmpty(strVersionFromFile) Then strVersionFromFile = strVersionFromFile.Replace(",", ".")

            ' All settings are copied at this moment, so changing Configuracion while an operation
            ' is running has no effect until the next one.
            _objTransact = New TransActOperaciones(strVersionFromFile, TipoPOS, TipoCnxPOS, EmpCod, TermCod, PDVId, _
                                           DireccionPOS, PuertoPOS, SegsTimeoutPOS, _
                                           ModoEmulacion, PermiteCancelar)
        End If
    End Sub

    ''' <summary>
    ''' Only drops the reference; no disposal call is made, so any cleanup depends on what
    ''' TransActOperaciones does when it is no longer referenced.
    ''' </summary>
    Private Sub LiberarTransactOperaciones()
        Try
            _objTransact = Nothing
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Administrador"
    ''' <summary>
    ''' Template shared by nearly every public operation: clear the error, build the device object,
    ''' wait for the pacing gap, delegate, translate exceptions into False plus an error code, then
    ''' stamp the time and release in Finally.
    ''' </summary>
    Public Function GetVersiones(ByRef vSO As String, ByRef vApp As String, ByRef SN As String, ByRef Dispositivo As String) As Boolean Implements ITransActAPI_Operaciones_v400.GetVersiones
        Try
            LimpiarError()
            ConstruirTransactOperaciones()
            ' The wait comes after construction, so building the device object does not count
            ' against the 100 ms gap; only the time since the previous call's Finally matters.
            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.GetVersiones(vSO, vApp, SN, Dispositivo)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ' The timestamp is taken here, after the device call returns or fails, so the next
            ' call's gap is measured from the end of this one, whether or not it succeeded.
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Delegates to GetVersiones and keeps only the application version; on failure Version keeps
    ''' the caller's value, and the error code and message come from GetVersiones.
    ''' </summary>
    Public Function GetVersion(ByRef Version As String) As Boolean Implements ITransActAPI_Operaciones_v400.GetVersion
        Dim vSO As String = String.Empty
        Dim vApp As String = String.Empty
        Dim SN As String = String.Empty
        Dim Dispositivo As String = String.Empty
        Dim Resultado As Boolean = GetVersiones(vSO, vApp, SN, Dispositivo)
        If (Resultado) Then Version = vApp
        Return Resultado
    End Function

    ''' <summary>
    ''' Exceptions are swallowed without being recorded, so after this call CodigoError stays at the
    ''' 1 set by LimpiarError even if cancelling failed.
    ''' </summary>
    Public Function CancelarOperacion() As Boolean Implements ITransActAPI_Operaciones_v400.CancelarOperacion
        Try
            LimpiarError()
            ConstruirTransactOperaciones()
            EsperarIntervaloMinimoEntreLlamadas()
            _objTransact.CancelarOperacion()
        Catch ex As Exception
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try

        ' Reached after every path, so the result is always True regardless of what the device
        ' did.
        Return True
    End Function

    ''' <summary>
    ''' Returns whatever the device object reports for the restart request, with the usual exception
    ''' translation and pacing.
    ''' </summary>
    Public Function DispositivoReiniciar() As Boolean Implements ITransActAPI_Operaciones_v400.DispositivoReiniciar
        Try
            LimpiarError()
            ConstruirTransactOperaciones()
            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.DispositivoReiniciar()
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Ruta is passed through unchanged; no check is made here that it is non-empty or exists.
    ''' </summary>
    Public Function ActualizarAplicacion(ByVal Ruta As String) As Boolean Implements ITransActAPI_Operaciones_v400.ActualizarAplicacion
        Try
            LimpiarError()
            ConstruirTransactOperaciones()
            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ActualizarAplicacion(Ruta)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The hash produced by the driver is written into a local that is not returned, so callers
    ''' only learn success or failure.
    ''' </summary>
    Public Function DescargarImagen(ByVal NomImagen As String, _
                                    ByVal ImagenBase64 As String) As Boolean Implements ITransActAPI_Operaciones_v400.DescargarImagen
        Try
            LimpiarError()
            ConstruirTransactOperaciones()
            Dim hashDescargado As String = ""

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.DescargarImagen(NomImagen, ImagenBase64, hashDescargado)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Unlike the device operations, this neither waits for the pacing gap nor updates the shared
    ''' timestamp, so it does not delay or get delayed by other calls.
    ''' </summary>
    Public Function ActivarBridge() As Boolean Implements ITransActAPI_Operaciones_v400.ActivarBridge
        Try
            LimpiarError()
            ConstruirTransactOperaciones()

            Return _objTransact.ActivarBridge()
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Like ActivarBridge, this skips the pacing and the timestamp update; Version is filled in by
    ''' the device object's VersionBridge.
    ''' </summary>
    Public Function GetVersionBridge(ByRef Version As String) As Boolean Implements ITransActAPI_Operaciones_v400.GetVersionBridge
        Try
            LimpiarError()
            ConstruirTransactOperaciones()
            Return _objTransact.VersionBridge(Version)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Needs no device: formats this assembly's own file version as three two-digit fields,
    ''' dropping the first component, and does not clear or build anything first.
    ''' </summary>
    Public Function GetVersionAPI(ByRef Version As String) As Boolean Implements ITransActAPI_Operaciones_v400.GetVersionAPI
        Try
            Dim strFileName As String = Reflection.Assembly.GetExecutingAssembly.Location
            Dim strVersionFromFile As String = FileVersionInfo.GetVersionInfo(strFileName).FileVersion
            If Not String.IsNullOrEmpty(strVersionFromFile) Then strVersionFromFile = strVersionFromFile.Replace(",", ".")
            ' If FileVersion is Nothing, Split throws; the general handler then records code 2 and
            ' returns False.
            Dim strComps() As String = strVersionFromFile.Split(".")
            Version = "00.00.00"
            If (strComps.Length = 4) Then
                Version = strComps(1).Trim().PadLeft(2, "0") & "." & _
                          strComps(2).Trim().PadLeft(2, "0") & "." & _
                          strComps(3).Trim().PadLeft(2, "0")
            End If
            Return True
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        End Try
    End Function
#End Region
#Region "Gestión de Errores Interna"
    ''' <summary>
    ''' Read after an operation returns False to learn why; the value is only meaningful for the
    ''' most recent call on this instance.
    ''' </summary>
    Public Function CodigoError() As Integer Implements ITransActAPI_Operaciones_v400.CodigoError
        Return _CodigoError
    End Function

    Public Function MensajeError() As String Implements ITransActAPI_Operaciones_v400.MensajeError
        Return _MensajeError
    End Function

    ''' <summary>
    ''' Run at the start of each operation so that an error from an earlier call is not reported for
    ''' this one; 1 is the value left in place when the operation does not fail.
    ''' </summary>
    Private Sub LimpiarError()
        _CodigoError = 1
        _MensajeError = String.Empty
    End Sub

    ''' <summary>
    ''' Codigo comes from TransactApiException and goes through ObtenerCodigoError, so the caller
    ''' sees 0, 2, 3 or 4 rather than the raw driver value.
    ''' </summary>
    Private Sub RegistrarError(ByVal Codigo As Integer, ByVal Mensaje As String)
        _CodigoError = CInt(ObtenerCodigoError(Codigo))
        _MensajeError = Mensaje
    End Sub

    ''' <summary>
    ''' Used for any exception that is not a TransactApiException, always reporting code 2 with the
    ''' exception's message.
    ''' </summary>
    Private Sub RegistrarError(ByVal Mensaje As String)
        _CodigoError = 2
        _MensajeError = Mensaje
    End Sub
#End Region
#Region "Cédula de Identidad"
    ''' <summary>
    ''' ODato is cleared before anything else, so on any failure, including an exception, the caller
    ''' receives an empty string rather than stale data.
    ''' </summary>
    Public Function CEDLeerCedula(ByRef ODato As String) As Boolean Implements ITransActAPI_Operaciones_v400.CEDLeerCedula
        Try
            ODato = ""

            LimpiarError()
            ConstruirTransactOperaciones()

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.CedulaLeerDatosBiograficos(ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as CEDLeerCedula, reading the MRZ data into ODato through CedulaLeerMRZ.
    ''' </summary>
    Public Function CEDObtenerMRZ(ByRef ODato As String) As Boolean Implements ITransActAPI_Operaciones_v400.CEDObtenerMRZ
        Try
            ODato = ""

            LimpiarError()
            ConstruirTransactOperaciones()

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.CedulaLeerMRZ(ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Same sequence, reading the document number through CedulaLeerNroDoc; ODato is empty on
    ''' failure.
    ''' </summary>
    Public Function CEDObtenerIDDocumento(ByRef ODato As String) As Boolean Implements ITransActAPI_Operaciones_v400.CEDObtenerIDDocumento
        Try
            ODato = ""

            LimpiarError()
            ConstruirTransactOperaciones()

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.CedulaLeerNroDoc(ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Forwards a hash to the card for signing; the "01" and True arguments are fixed here and
    ''' cannot be chosen by the caller.
    ''' </summary>
    Public Function CEDFirmaExterna(ByVal Mensaje As String, ByVal AlgoId As Byte, ByVal HashHex As String, ByRef ODato As String) As Boolean Implements ITransActAPI_Operaciones_v400.CEDFirmaExterna
        Try
            ODato = ""

            LimpiarError()
            ConstruirTransactOperaciones()
            EsperarIntervaloMinimoEntreLlamadas()
            ' The algorithm byte becomes decimal text padded to two digits: 5 gives "05", 12 gives
            ' "12", and 200 stays "200".
            Dim AlgoStr As String = (AlgoId & "").PadLeft(2, "0")
            Return _objTransact.CedulaFirmarHash(Mensaje, "01", AlgoStr, HashHex, True, ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' CI and MinuciaHex are passed unchanged to CedulaMatchOnCard, and the card's answer comes
    ''' back in ODato.
    ''' </summary>
    Public Function CEDMachOnCard(ByVal CI As String, ByVal MinuciaHex As String, ByRef ODato As String) As Boolean Implements ITransActAPI_Operaciones_v400.CEDMachOnCard
        Try
            ODato = ""

            LimpiarError()
            ConstruirTransactOperaciones()

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.CedulaMatchOnCard(CI, MinuciaHex, ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The certificate is read in numbered parts and joined in order; a single pacing wait comes
    ''' before the loop, not between parts.
    ''' </summary>
    Public Function CEDObtenerCertificado(ByRef ODato As String) As Boolean Implements ITransActAPI_Operaciones_v400.CEDObtenerCertificado
        Try
            ODato = ""

            LimpiarError()
            ConstruirTransactOperaciones()

            ' Parts are numbered from 1; the expected count starts at 3 but is passed ByRef to the
            ' helper, which may change the loop bound.
            Dim NroParteIng As Integer = 1
            Dim CantPartesIng As Integer = 3
            Dim Resultado As Boolean = True
            Dim DatoCedula As String = ""

            EsperarIntervaloMinimoEntreLlamadas()
            ' Stops at the first failed part, for example if part 2 fails, part 3 is never
            ' requested and the loop exits with Resultado False.
            While (Resultado AndAlso NroParteIng <= CantPartesIng)
                Dim DatoParte As String = ""

                Resultado = CedulaLeerCertificadoParte(NroParteIng, CantPartesIng, DatoParte)
                If (Resultado) Then
                    DatoCedula = DatoCedula & DatoParte
                    NroParteIng += 1
                End If
            End While

            ' Only a complete read is returned, for example parts "AB", "CD" and "EF" give
            ' "ABCDEF"; a partial read leaves ODato empty.
            If (Resultado) Then ODato = DatoCedula
            Return Resultado
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Same part-by-part scheme as CEDObtenerCertificado, applied to the photo, with the parts
    ''' joined in order.
    ''' </summary>
    Public Function CEDObtenerFoto(ByRef ODato As String) As Boolean Implements ITransActAPI_Operaciones_v400.CEDObtenerFoto
        Try
            ODato = ""

            LimpiarError()
            ConstruirTransactOperaciones()

            Dim NroParteIng As Integer = 1
            Dim CantPartesIng As Integer = 3
            Dim Resultado As Boolean = True
            Dim DatoCedula As String = ""

            EsperarIntervaloMinimoEntreLlamadas()
            ' As with the certificate, a failed part ends the loop and ODato stays empty, while
            ' the helper has already recorded the error.
            While (Resultado AndAlso NroParteIng <= CantPartesIng)
                Dim DatoParte As String = ""

                Resultado = CedulaLeerFotoParte(NroParteIng, CantPartesIng, DatoParte)
                If (Resultado) Then
                    DatoCedula = DatoCedula & DatoParte
                    NroParteIng += 1
                End If
            End While

            If (Resultado) Then ODato = DatoCedula
            Return Resultado
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The text returned by CedulaLiberar goes into a local and is discarded; only the success flag
    ''' reaches the caller.
    ''' </summary>
    Public Function CEDLiberarCedula() As Boolean Implements ITransActAPI_Operaciones_v400.CEDLiberarCedula
        Dim OTxt As String = String.Empty
        Try
            LimpiarError()
            ConstruirTransactOperaciones()

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.CedulaLiberar(OTxt)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Relies on the caller having built _objTransact and neither paces nor releases it; CantPartes
    ''' is a ByRef String, so the Integer argument is converted on the way in and copied back as an
    ''' Integer on the way out.
    ''' </summary>
    Private Function CedulaLeerCertificadoParte(ByVal NroParte As Integer, ByRef CantPartes As String, ByRef DatoParte As String) As Boolean
        Try
            LimpiarError()

            Return _objTransact.CedulaLeerCertificadoParte(NroParte, CantPartes, DatoParte)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Photo counterpart of CedulaLeerCertificadoParte, with the same reliance on an existing
    ''' device object and the same ByRef conversion of CantPartes.
    ''' </summary>
    Private Function CedulaLeerFotoParte(ByVal NroParte As Integer, ByRef CantPartes As String, ByRef DatoParte As String) As Boolean
        Try
            LimpiarError()

            Return _objTransact.CedulaLeerFotoParte(NroParte, CantPartes, DatoParte)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        End Try
    End Function
#End Region
#Region "Servicio al Cliente"
    ''' <summary>
    ''' Each DS operation sends a fixed six-letter command through ProcesarComandoSTM, together with
    ''' an input string, a ByRef integer and a ByRef output string; this one sends no parameters and
    ''' discards both outputs.
    ''' </summary>
    Public Function DSIniciar() As Boolean Implements ITransActAPI_Operaciones_v400.DSIniciar
        Try
            Dim ODato As String = ""

            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMINI"
            Dim Parametros As String = String.Empty
            Dim CodResp As Integer = 0

            EsperarIntervaloMinimoEntreLlamadas()
            ' Only the Boolean result reaches the caller; CodResp and ODato are locals here.
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, CodResp, ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Same shape as DSIniciar with a different command: empty parameters, and both outputs
    ''' discarded.
    ''' </summary>
    Public Function DSFinalizar() As Boolean Implements ITransActAPI_Operaciones_v400.DSFinalizar
        Try
            Dim ODato As String = ""

            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMFIN"
            Dim Parametros As String = String.Empty
            Dim CodResp As Integer = 0

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, CodResp, ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' OSecPaq is cleared first, then receives the command's output string; the integer code is
    ''' discarded.
    ''' </summary>
    Public Function DSAbrirSesion(ByRef OSecPaq As String) As Boolean Implements ITransActAPI_Operaciones_v400.DSAbrirSesion
        Try
            OSecPaq = ""

            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMASI"
            Dim Parametros As String = String.Empty
            Dim CodResp As Integer = 0

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, CodResp, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Passes the caller's ISecPaq as the command input and returns the output string in OSecPaq
    ''' and the integer in OSecCod.
    ''' </summary>
    Public Function DSActualizarPostPago(ByVal ISecPaq As String, _
                                         ByRef OSecPaq As String, _
                                         ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSActualizarPostPago
        Try
            OSecPaq = ""

            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMHAP"

            EsperarIntervaloMinimoEntreLlamadas()
            ' OSecCod is handed over as the integer slot without being reset here, so if the
            ' device object does not set it, the caller's value remains.
            Return _objTransact.ProcesarComandoSTM(Comando, ISecPaq, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Same input/output shape as DSActualizarPostPago with its own command; OSecPaq is cleared
    ''' first and OSecCod is not.
    ''' </summary>
    Public Function DSAnularRecargaTarjeta(ByVal ISecPaq As String, _
                                           ByRef OSecPaq As String, _
                                           ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSAnularRecargaTarjeta
        Try
            OSecPaq = ""

            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMART"

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, ISecPaq, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Neither output is reset here, so on failure OSecPaq and OSecCod hold whatever the device
    ''' object left or the caller passed in.
    ''' </summary>
    Public Function DSCerrarSesion(ByRef OSecPaq As String, _
                                   ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSCerrarSesion
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMCER"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The integer slot of the command is returned as OSesId, which is zeroed first so a failure
    ''' reports 0; the output string is discarded.
    ''' </summary>
    Public Function DSConfirmarAperturaSesion(ByVal ISecPaq As String, _
                                              ByRef OSesId As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSConfirmarAperturaSesion
        Try
            OSesId = 0

            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMCAS"
            Dim ODato As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, ISecPaq, OSesId, ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Like DSConfirmarAperturaSesion, the integer slot comes back as OConfId, zeroed first, and
    ''' the output string is not returned.
    ''' </summary>
    Public Function DSConfirmaTransaccion(ByVal ISecPaq As String, _
                                          ByRef OConfId As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSConfirmaTransaccion
        Try
            OConfId = 0

            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMCTX"
            Dim ODato As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, ISecPaq, OConfId, ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Both outputs are reset before the call, so on failure the caller receives an empty string
    ''' and 0.
    ''' </summary>
    Public Function DSConsultaActualizarPostPago(ByRef OSecPaq As String, _
                                                 ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSConsultaActualizarPostPago
        Try
            OSecPaq = ""
            OSecCod = 0

            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMCAP"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Same shape as DSConsultaActualizarPostPago: empty parameters, outputs reset first, results
    ''' in OSecPaq and OSecCod.
    ''' </summary>
    Public Function DSConsultaAnularRecargaTarjeta(ByRef OSecPaq As String, _
                                                   ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSConsultaAnularRecargaTarjeta
        Try
            OSecPaq = ""
            OSecCod = 0

            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMCAR"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Unlike the two previous queries, the outputs are not reset here, so their values on failure
    ''' depend on the device object.
    ''' </summary>
    Public Function DSConsultaEmpadronarTarjeta(ByRef OSecPaq As String, _
                                                ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSConsultaEmpadronarTarjeta
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMCET"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Sends an empty parameter string and returns the output string and integer code; the outputs
    ''' are not reset first.
    ''' </summary>
    Public Function DSConsultaRecargaTarjeta(ByRef OSecPaq As String, _
                                             ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSConsultaRecargaTarjeta
        Try

            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMCCT"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Same shape as DSConsultaRecargaTarjeta with its own command; outputs are not reset here.
    ''' </summary>
    Public Function DSConsultaRepararTarjeta(ByRef OSecPaq As String, _
                                             ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSConsultaRepararTarjeta
        Try

            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMCRT"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Another parameterless query returning OSecPaq and OSecCod, again without resetting them
    ''' first.
    ''' </summary>
    Public Function DSConsultaTransferirSaldoTarjeta(ByRef OSecPaq As String, _
                                                     ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSConsultaTransferirSaldoTarjeta
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMCTS"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Sends ISecPaq and returns both outputs; neither output is cleared before the call.
    ''' </summary>
    Public Function DSEmpadronarTarjeta(ByVal ISecPaq As String, _
                                        ByRef OSecPaq As String, _
                                        ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSEmpadronarTarjeta
        Try
            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMHET"

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, ISecPaq, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The command's output string is returned as ONroMiFare and its integer as OSecCod; the
    ''' success flag alone does not say whether a card was found, since that depends on what the
    ''' device object writes into these.
    ''' </summary>
    Public Function DSHayTarjeta(ByRef ONroMiFare As String, _
                                 ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSHayTarjeta
        Try
            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMHTI"
            Dim Params As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Params, OSecCod, ONroMiFare)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The output string is returned as OIDSTM; no parameters are sent.
    ''' </summary>
    Public Function DSObtenerIDSTM(ByRef OIDSTM As String, _
                                   ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSObtenerIDSTM
        Try
            LimpiarError()


            ConstruirTransactOperaciones()

            Const Comando As String = "STMOID"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OIDSTM)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The output string is returned as ONroSAM, with the integer in OSecCod.
    ''' </summary>
    Public Function DSObtenerNumeroSAM(ByRef ONroSAM As String, _
                                       ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSObtenerNumeroSAM
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMONS"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, ONroSAM)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The output string is returned as OVersionFirmware, with the integer in OSecCod.
    ''' </summary>
    Public Function DSObtenerVersionFirmware(ByRef OVersionFirmware As String, _
                                             ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSObtenerVersionFirmware
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMOVF"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OVersionFirmware)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Parameterless query returning its output string in OSecPaq and its integer in OSecCod,
    ''' without resetting them first.
    ''' </summary>
    Public Function DSOpcionesRecargaTarjeta(ByRef OSecPaq As String, _
                                             ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSOpcionesRecargaTarjeta
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMORT"
            Dim Parametros As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, Parametros, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Sends ISecPaq and returns the output string and integer; same shape as DSEmpadronarTarjeta.
    ''' </summary>
    Public Function DSRecargaTarjeta(ByVal ISecPaq As String, _
                                     ByRef OSecPaq As String, _
                                     ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSRecargaTarjeta
        Try
            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMREC"

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, ISecPaq, OSecCod, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Sends ISecPaq and returns only the integer code; the output string goes into a local and is
    ''' discarded.
    ''' </summary>
    Public Function DSRepararTarjeta(ByVal ISecPaq As String, _
                                     ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSRepararTarjeta
        Try
            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMREP"
            Dim ODato As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, ISecPaq, OSecCod, ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Returns only the output string; the integer code is a local here and the caller never sees
    ''' it.
    ''' </summary>
    Public Function DSTransferirSaldoTarjeta(ByVal ISecPaq As String, _
                                             ByRef OSecPaq As String) As Boolean Implements ITransActAPI_Operaciones_v400.DSTransferirSaldoTarjeta
        Try
            OSecPaq = ""

            LimpiarError()

            ConstruirTransactOperaciones()
            Const Comando As String = "STMTST"
            Dim CodResp As Integer = 0

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, ISecPaq, CodResp, OSecPaq)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Sends an empty parameter and returns only the integer code; the output string is discarded.
    ''' </summary>
    Public Function DSMiFareOff(ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSMiFareOff
        Try
            Dim ODato As String = ""
            Dim IParam As String = ""

            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMMFO"
            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, IParam, OSecCod, ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Same shape as DSMiFareOff with its own command: only the integer code reaches the caller.
    ''' </summary>
    Public Function DSGetLastCTLSError(ByRef OSecCod As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.DSGetLastCTLSError
        Try
            Dim ODato As String = ""
            Dim IParam As String = ""

            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMCUE"
            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.ProcesarComandoSTM(Comando, IParam, OSecCod, ODato)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The only DS operation that interprets the output: the returned string is converted to a
    ''' Boolean.
    ''' </summary>
    Public Function DSHaySessionAbierta(ByRef OSesion As Boolean) As Boolean Implements ITransActAPI_Operaciones_v400.DSHaySessionAbierta
        Try
            OSesion = False

            LimpiarError()

            ConstruirTransactOperaciones()

            Const Comando As String = "STMHSA"
            Dim CodRespuesta As Integer = 0
            Dim IParam As String = String.Empty
            Dim OParam As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            Dim Resultado As Boolean = _objTransact.ProcesarComandoSTM(Comando, IParam, CodRespuesta, OParam)
            If (Resultado) Then
                ' CBool accepts "True"/"False" in any case and numeric text such as "0" or "1";
                ' any other text, including an empty string, throws InvalidCastException, which
                ' the general handler turns into code 2 and False.
                OSesion = CBool(OParam)
            End If

            Return Resultado
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function
#End Region
#Region "POS"
    ''' <summary>
    ''' Prompts for text on the terminal; the title, description, wait, and length limits are
    ''' forwarded unchanged, and the entered text comes back in TextoIng.
    ''' </summary>
    Public Function PedirAlfanumerico(ByVal Titulo As String, _
                                      ByVal Descripcion As String, _
                                      ByVal SegEspera As Integer, _
                                      ByVal LargoMin As Integer, _
                                      ByVal LargoMax As Integer, _
                                      ByRef TextoIng As String) As Boolean Implements ITransActAPI_Operaciones_v400.PedirAlfanumerico
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.IngresarDatosAlfanumerico(Titulo, Descripcion, SegEspera, LargoMin, LargoMax, TextoIng)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Date counterpart of PedirAlfanumerico; the limits are passed as given, and no check is made
    ''' here that FechaMin is not later than FechaMax.
    ''' </summary>
    Public Function PedirFecha(ByVal Titulo As String, _
                               ByVal Descripcion As String, _
                               ByVal SegEspera As Integer, _
                               ByVal FechaMin As Date, _
                               ByVal FechaMax As Date, _
                               ByRef FechaIng As Date) As Boolean Implements ITransActAPI_Operaciones_v400.PedirFecha
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.IngresarDatosFecha(Titulo, Descripcion, SegEspera, FechaMin, FechaMax, FechaIng)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' The user's answer comes back as an integer in Respuesta; its meaning is whatever
    ''' IngresarConfirmacion writes there.
    ''' </summary>
    Public Function PedirConfirmacion(ByVal Titulo As String, _
                                      ByVal Descripcion As String, _
                                      ByVal SegEspera As Integer, _
                                      ByRef Respuesta As Integer) As Boolean Implements ITransActAPI_Operaciones_v400.PedirConfirmacion
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.IngresarConfirmacion(Titulo, Descripcion, SegEspera, Respuesta)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Number prompt whose result is returned as text, so leading zeros can be kept.
    ''' </summary>
    Public Function PedirNumero(ByVal Titulo As String, _
                                ByVal Descripcion As String, _
                                ByVal SegEspera As Integer, _
                                ByVal LargoMin As Integer, _
                                ByVal LargoMax As Integer, _
                                ByRef NumeroIng As String) As Boolean Implements ITransActAPI_Operaciones_v400.PedirNumero
        Try
            ' Reset to "0" before anything else, so a failure before the device call leaves "0"
            ' rather than the caller's earlier value.
            NumeroIng = "0"

            LimpiarError()

            ConstruirTransactOperaciones()

            EsperarIntervaloMinimoEntreLlamadas()
            Return _objTransact.IngresarDatosNumerico(Titulo, Descripcion, SegEspera, LargoMin, LargoMax, NumeroIng)
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Runs a survey prompt on the terminal and returns the chosen answer as the interface's
    ''' PinPadResultadoEncuesta enumeration.
    ''' </summary>
    Public Function ConsultarSatisfaccion(ByVal CantidadBeep As Integer, _
                                          ByVal SegEspera As Integer, _
                                          ByRef Resultado As ITransActAPI_Operaciones_v400.PinPadResultadoEncuesta) As Boolean Implements ITransActAPI_Operaciones_v400.ConsultarSatisfaccion
        Try
            LimpiarError()

            ConstruirTransactOperaciones()

            ' The image name is fixed and must already exist on the device; the title and
            ' description are sent empty.
            Dim ICaritas As String = "ENCUESTA01.BMP"
            Dim TituloLeyenda As String = ""
            Dim DescripcionLeyenda As String = ""
            Dim ResultadoEncuesta As Integer
            EsperarIntervaloMinimoEntreLlamadas()
            Dim Resp As Boolean = _objTransact.IngresarEncuesta(TituloLeyenda, DescripcionLeyenda, CantidadBeep, SegEspera, ICaritas, ResultadoEncuesta)
            ' The conversion runs even when Resp is False, so Resultado then holds whatever
            ' integer the device object left, or 0 if it set nothing.
            Resultado = CType(ResultadoEncuesta, ITransActAPI_Operaciones_v400.PinPadResultadoEncuesta)
            Return Resp
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' DatoTarjeta must already refer to an object such as DatoBanda; only its three properties are
    ''' assigned, never the reference itself.
    ''' </summary>
    Public Function LeerBanda(ByRef DatoTarjeta As ITransActAPI_Operaciones_v400.IDatoBanda) As Boolean Implements ITransActAPI_Operaciones_v400.LeerBanda
        Try
            LimpiarError()

            ConstruirTransactOperaciones()
            ' The read uses a fixed 15-second timeout and fixed encryption type and certificate
            ' arguments, which callers cannot change.
            Dim SecsTimeout As Integer = 15
            Dim TipoEncPP As Integer = 5
            Dim NomCertificado As String = "LEEBANRSA.PEM"
            Dim OBin As String = String.Empty
            Dim OTrack1 As String = String.Empty
            Dim OTrack2 As String = String.Empty

            EsperarIntervaloMinimoEntreLlamadas()
            ' TipoEncPP and NomCertificado are forwarded as the encryption type and certificate
            ' arguments, and the card data comes back in three strings.
            Dim Res As Boolean = _objTransact.LeerBanda(TipoEncPP, NomCertificado, SecsTimeout, OBin, OTrack1, OTrack2)
            ' The caller's object is touched only on success; if DatoTarjeta is Nothing, the
            ' assignment throws and the general handler records code 2 and returns False.
            If (Res) Then
                DatoTarjeta.Banda = OBin
                DatoTarjeta.Track1 = OTrack1
                DatoTarjeta.Track2 = OTrack2
            End If
            Return Res
        Catch ex As TransactApiException
            RegistrarError(ex.Codigo, ex.Message)
            Return False
        Catch ex As Exception
            RegistrarError(ex.Message)
            Return False
        Finally
            ActualizarTmstUltimaLlamada()
            LiberarTransactOperaciones()
        End Try
    End Function

    ''' <summary>
    ''' Maps driver codes to reported codes: 1 gives 3, 2 gives 0, 3 gives 4, and anything else,
    ''' including 0 and 4, gives 2; the result is boxed as Object and unboxed by CInt in
    ''' RegistrarError.
    ''' </summary>
    Private Function ObtenerCodigoError(ByVal CodResp As Integer) As Object
        Dim CodErr As Integer = 2
        Select Case (CodResp)
            Case PinPadError.ppAprobado
                CodErr = 3
            Case PinPadError.ppNOAprobado
                CodErr = 0
            Case PinPadError.ppCancel
                CodErr = 4
        End Select
        Return CodErr
    End Function
#End Region
#Region "Intervalo"
    ''' <summary>
    ''' Overload used by every paced operation, supplying the class constant as the minimum gap.
    ''' </summary>
    Private Sub EsperarIntervaloMinimoEntreLlamadas()
        EsperarIntervaloMinimoEntreLlamadas(TransActAPI_Operaciones_v400.MILISEGUNDOS_INTERVALO_LLAMADAS)
    End Sub

    ''' <summary>
    ''' Busy-waits in 10 ms sleeps until the gap reaches the minimum, for example a call starting 30
    ''' ms after the previous one ended sleeps about seven times; any exception simply ends the
    ''' wait.
    ''' </summary>
    Private Sub EsperarIntervaloMinimoEntreLlamadas(ByVal MsEsperaMinima As Integer)
        Try
            While (ObtenerIntervaloDesdeUltimaLlamada() < MsEsperaMinima)
                ' The 10 ms step means the actual gap can overshoot the minimum by up to about one
                ' sleep interval plus timer resolution.
                System.Threading.Thread.Sleep(10)
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns milliseconds since the last finished call, capped at 99999; both the first-ever call
    ''' and any exception return 99999, so they never wait.
    ''' </summary>
    Private Function ObtenerIntervaloDesdeUltimaLlamada() As Double
        Try
            Dim MSIntervalo As Double = 99999
            Dim TmstActual As DateTime = DateTime.Now

            ' Uses the non-short-circuit And, so both comparisons run; they are cheap and have no
            ' side effects.
            If (TransActAPI_Operaciones_v400.TmstUltimaLlamada <> DateTime.MinValue And TmstActual <> DateTime.MinValue) Then
                ' Math.Abs makes a clock moved backwards count as elapsed time, for example a 50
                ' ms step back reads as 50 ms and the caller still waits.
                MSIntervalo = Math.Abs(TmstActual.Subtract(TransActAPI_Operaciones_v400.TmstUltimaLlamada).TotalMilliseconds)
            End If

            ' Capping keeps the value small enough to compare with the minimum; any gap over
            ' roughly 100 seconds is treated the same.
            If (MSIntervalo > 99999) Then Return 99999
            Return MSIntervalo
        Catch ex As Exception
            Return 99999
        End Try
    End Function

    ''' <summary>
    ''' Uses the local clock (DateTime.Now), the same clock ObtenerIntervaloDesdeUltimaLlamada
    ''' reads, so the two stay comparable.
    ''' </summary>
    Private Sub ActualizarTmstUltimaLlamada()
        TransActAPI_Operaciones_v400.TmstUltimaLlamada = DateTime.Now
    End Sub
#End Region
#Region "Propiedades P7"
    ''' <summary>
    ''' Returns the live settings object, not a copy, so callers configure the connection by setting
    ''' its properties before calling an operation.
    ''' </summary>
    Public ReadOnly Property Configuracion As ITransActAPI_Operaciones_v400.IConfiguracion Implements ITransActAPI_Operaciones_v400.Configuracion
        Get
            Return Me._objConfiguracion
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Plain holder for the connection settings read by ConstruirTransactOperaciones; it does no
    ''' validation, so out-of-range values reach TransActOperaciones unchanged.
    ''' </summary>
    Public Class CConfiguracion
        Implements ITransActAPI_Operaciones_v400.IConfiguracion

        ''' <summary>
        ''' Integers start at -1, strings empty and flags False; these are the values sent to the
        ''' device object if the caller never sets them.
        ''' </summary>
        Public Sub New()
            Me.TipoPOS = -1
            Me.TipoCnxPOS = -1
            Me.EmpCod = String.Empty
            Me.TermCod = String.Empty
            Me.PDVId = String.Empty
            Me.DireccionPOS = String.Empty
            Me.PuertoPOS = -1
            Me.SegsTimeoutPOS = -1
            Me.PermiteCancelar = -1
            Me.ModoEmulacion = False
            Me.TrazaEncendida = False
        End Sub

        Public Property TipoPOS As Integer Implements ITransActAPI_Operaciones_v400.IConfiguracion.TipoPOS

        Public Property TipoCnxPOS As Integer Implements ITransActAPI_Operaciones_v400.IConfiguracion.TipoCnxPOS

        Public Property EmpCod As String Implements ITransActAPI_Operaciones_v400.IConfiguracion.EmpCod

        Public Property TermCod As String Implements ITransActAPI_Operaciones_v400.IConfiguracion.TermCod

        Public Property PDVId As String Implements ITransActAPI_Operaciones_v400.IConfiguracion.PDVId

        Public Property DireccionPOS As String Implements ITransActAPI_Operaciones_v400.IConfiguracion.DireccionPOS

        Public Property PuertoPOS As Integer Implements ITransActAPI_Operaciones_v400.IConfiguracion.PuertoPOS

        Public Property SegsTimeoutPOS As Integer Implements ITransActAPI_Operaciones_v400.IConfiguracion.SegsTimeoutPOS

        Public Property ModoEmulacion As Boolean Implements ITransActAPI_Operaciones_v400.IConfiguracion.ModoEmulacion

        Public Property PermiteCancelar As Integer Implements ITransActAPI_Operaciones_v400.IConfiguracion.PermiteCancelar

        Public Property TrazaEncendida As Boolean Implements ITransActAPI_Operaciones_v400.IConfiguracion.TrazaEncendida
    End Class

    ''' <summary>
    ''' Concrete class callers can create and pass to LeerBanda, which fills Banda, Track1 and
    ''' Track2 on a successful read; like the outer class, COM sees it only through its interface.
    ''' </summary>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
    Public Class DatoBanda
        Implements ITransActAPI_Operaciones_v400.IDatoBanda

        Public Property Banda As String Implements ITransActAPI_Operaciones_v400.IDatoBanda.Banda

        Public Property Track1 As String Implements ITransActAPI_Operaciones_v400.IDatoBanda.Track1

        Public Property Track2 As String Implements ITransActAPI_Operaciones_v400.IDatoBanda.Track2
    End Class
End Class
