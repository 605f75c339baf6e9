' Card operations front end that keeps each request's and reply's data as named fields in a
' Transaccion, and hands that bag to the shared TransAct instance for every card operation. The
' ICampos methods pass straight through to the bag, so callers set input fields, call an
' operation, then read the reply fields from the same object. Each operation subscribes to
' TransAct's progress events for the length of the call and re-raises them as this class's own
' events. It turns a trimmed CODRESP other than "0" into an exception carrying MSGRESP. Instances
' also wrap individual collection items handed out by Transaccion.GetCampo_Coleccion.
Namespace Core
    Public Class Tarjetas
        Implements ITarjetas
        Implements ICampos

        ''' <summary>
        ''' Field bag used by every call on this instance. Inputs such as TRNID or TOKEN are written
        ''' into it, and CODRESP and MSGRESP are read back from it after each TransAct call, so
        ''' values from one call stay visible to the next.
        ''' </summary>
        Private objTrn As Transaccion

        ''' <summary>
        ''' Starts with an empty bag; no field exists until a SetCampo call or an operation adds it.
        ''' </summary>
        Public Sub New()
            objTrn = New Transaccion()
        End Sub


        ''' <summary>
        ''' Stores the given item itself rather than a copy, so SetCampo calls on this wrapper
        ''' change the item inside the parent's collection; Transaccion.GetCampo_Coleccion builds
        ''' one wrapper per item.
        ''' </summary>
        Friend Sub New(ByVal objTrn As WelmeVo.API.NET.IPOS.ITransaccion)
            Me.objTrn = objTrn
        End Sub

#Region "Metodos ICampos"
        ''' <summary>
        ''' Each ICampos member forwards to the bag unchanged. PermiteModificar only takes effect
        ''' when the field is first created, since an existing field just gets its value replaced.
        ''' </summary>
        Public Sub SetCampo_Boolean(Campo As String, Valor As Boolean, PermiteModificar As Boolean) Implements ICampos.SetCampo_Boolean
            objTrn.SetCampo_Boolean(Campo, Valor, PermiteModificar)
        End Sub

        Public Sub SetCampo_DateTime(Campo As String, Valor As Date, PermiteModificar As Boolean) Implements ICampos.SetCampo_DateTime
            objTrn.SetCampo_DateTime(Campo, Valor, PermiteModificar)
        End Sub

        Public Sub SetCampo_Integer(Campo As String, Valor As Integer, PermiteModificar As Boolean) Implements ICampos.SetCampo_Integer
            objTrn.SetCampo_Integer(Campo, Valor, PermiteModificar)
        End Sub

        Public Sub SetCampo_Long(Campo As String, Valor As Long, PermiteModificar As Boolean) Implements ICampos.SetCampo_Long
            objTrn.SetCampo_Long(Campo, Valor, PermiteModificar)
        End Sub

        Public Sub SetCampo_String(Campo As String, Valor As String, PermiteModificar As Boolean) Implements ICampos.SetCampo_String
            objTrn.SetCampo_String(Campo, Valor, PermiteModificar)
        End Sub

        ''' <summary>
        ''' Returns each stored item wrapped in a new Tarjetas, or an empty list when the field is
        ''' absent.
        ''' </summary>
        Public Function GetCampo_Coleccion(Campo As String) As System.Collections.Generic.List(Of ICampos) Implements ICampos.GetCampo_Coleccion
            Return objTrn.GetCampo_Coleccion(Campo)
        End Function

        Public Function GetCampo_Boolean(Campo As String) As Boolean Implements ICampos.GetCampo_Boolean
            Return objTrn.GetCampo_Boolean(Campo)
        End Function

        Public Function GetCampo_DateTime(Campo As String) As Date Implements ICampos.GetCampo_DateTime
            Return objTrn.GetCampo_DateTime(Campo)
        End Function

        Public Function GetCampo_Integer(Campo As String) As Integer Implements ICampos.GetCampo_Integer
            Return objTrn.GetCampo_Integer(Campo)
        End Function

        Public Function GetCampo_Long(Campo As String) As Long Implements ICampos.GetCampo_Long
            Return objTrn.GetCampo_Long(Campo)
        End Function

        ''' <summary>
        ''' CODRESP and MSGRESP are read through here, so a missing field reads as "" and a
        ''' non-String value throws instead of returning.
        ''' </summary>
        Public Function GetCampo_String(Campo As String) As String Implements ICampos.GetCampo_String
            Return objTrn.GetCampo_String(Campo)
        End Function
#End Region

        ''' <summary>
        ''' Progress messages and the Esc-press notice from TransAct are re-raised through these
        ''' only while an operation that subscribed to them is running.
        ''' </summary>
        Public Event ReporteDeAvance(ByVal Mensaje As String) Implements ITarjetas.ReporteDeAvance
        Public Event ReporteEscPressReportarAvance() Implements ITarjetas.ReporteEscPressReportarAvance

        ''' <summary>
        ''' Unlike the card operations below, these return TransAct's Boolean directly, without
        ''' subscribing to progress events or checking CODRESP.
        ''' </summary>
        Public Function DispositivoReiniciar() As Boolean Implements ITarjetas.DispositivoReiniciar
            Return TransAct.GetInstance().DispositivoReiniciar(objTrn)
        End Function

        Public Function DispositivoEstado() As Boolean Implements ITarjetas.DispositivoEstado
            Return TransAct.GetInstance().DispositivoEstado(objTrn)
        End Function

        ''' <summary>
        ''' Subscribes to both TransAct events, runs the load and throws when the reply code is not
        ''' "0". The Finally block detaches the handlers on success and on failure alike.
        ''' </summary>
        Public Sub CargarDatosTarjeta() Implements ITarjetas.CargarDatosTarjeta

            Try
                ' TransAct is a single shared instance, so handlers are added per call and removed
                ' in Finally. Left attached, every later call would raise each message once per
                ' leftover handler, and the singleton would keep this instance referenced.
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                AddHandler TransAct.GetInstance().ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                TransAct.GetInstance().TarjetasCargarDatosTarjeta(objTrn)
                ' The check is on the trimmed string, so " 0" passes. A missing CODRESP reads as
                ' "" and throws with MSGRESP, which is itself "" if that field is absent too.
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                RemoveHandler TransAct.GetInstance().ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
            End Try
        End Sub

        ''' <summary>
        ''' RemoveHandler can detach these forwarders because AddressOf on the same method of the
        ''' same instance yields an equal delegate.
        ''' </summary>
        Private Sub evtReporteDeAvance(ByVal Mensaje As String)
            RaiseEvent ReporteDeAvance(Mensaje)
        End Sub

        Private Sub evtReporteEscPressReportarAvance()
            RaiseEvent ReporteEscPressReportarAvance()
        End Sub

        ''' <summary>
        ''' Same sequence as CargarDatosTarjeta, with both events forwarded during processing.
        ''' </summary>
        Public Sub ProcesarTransaccion() Implements ITarjetas.ProcesarTransaccion

            Try
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                AddHandler TransAct.GetInstance().ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                TransAct.GetInstance().TarjetasProcesarTransaccion(objTrn)
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                RemoveHandler TransAct.GetInstance().ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
            End Try
        End Sub

        ''' <summary>
        ''' Only ReporteDeAvance is forwarded here, so an Esc-press notice raised during
        ''' confirmation is not re-raised by this instance.
        ''' </summary>
        Public Sub ConfirmarTransaccion(TrnId As Long) Implements ITarjetas.ConfirmarTransaccion

            Try
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                ' Overwrites any earlier TRNID before TransAct reads the bag. The False flag only
                ' applies if TRNID is new; an existing TRNID keeps its original flag and type
                ' code.
                SetCampo_Long("TRNID", TrnId, False)

                TransAct.GetInstance().TarjetasConfirmarTransaccion(objTrn)
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern as ConfirmarTransaccion, writing TRNID before the query call.
        ''' </summary>
        Public Sub ConsultarConfirmacionTransaccion(TrnId As Long) Implements ITarjetas.ConsultarConfirmacionTransaccion

            Try
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                SetCampo_Long("TRNID", TrnId, False)

                TransAct.GetInstance().TarjetasConsultarConfirmacionTransaccion(objTrn)
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
            End Try
        End Sub

        ''' <summary>
        ''' No field is written here; whatever is already in the bag is what TransAct receives.
        ''' </summary>
        Public Sub ProcesarCierre() Implements ITarjetas.ProcesarCierre

            Try
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance

                TransAct.GetInstance().TarjetasProcesarCierre(objTrn)
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
            End Try
        End Sub

        ''' <summary>
        ''' Stores TokenCierre in TOKEN as a String before the status query, replacing any earlier
        ''' token.
        ''' </summary>
        Public Sub ConsultarEstadoCierre(TokenCierre As String) Implements ITarjetas.ConsultarEstadoCierre

            Try
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                SetCampo_String("TOKEN", TokenCierre, False)

                TransAct.GetInstance().TarjetasConsultarEstadoCierre(objTrn)
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
            End Try
        End Sub

        ''' <summary>
        ''' Like ProcesarCierre, this passes the bag as it stands and forwards only ReporteDeAvance.
        ''' </summary>
        Public Sub Reimprimir() Implements ITarjetas.Reimprimir

            Try
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance

                TransAct.GetInstance().TarjetasReimprimir(objTrn)
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
            End Try
        End Sub

        ''' <summary>
        ''' Writes TRNID as ConfirmarTransaccion does, then raises MSGRESP as an exception when the
        ''' reversal reply code is not "0".
        ''' </summary>
        Public Sub ReversarTransaccion(TrnId As Long) Implements ITarjetas.ReversarTransaccion
            Try
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                SetCampo_Long("TRNID", TrnId, False)

                TransAct.GetInstance().TarjetasReversarTransaccion(objTrn)
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
            End Try
        End Sub

        ''' <summary>
        ''' Forwards both events, so a listener can react to the Esc-press notice while the card is
        ''' read.
        ''' </summary>
        Public Sub LeerTarjeta() Implements ITarjetas.LeerTarjeta

            Try
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                AddHandler TransAct.GetInstance().ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance

                TransAct.GetInstance().TarjetasLeerTarjeta(objTrn)
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                RemoveHandler TransAct.GetInstance().ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
            End Try
        End Sub

        ''' <summary>
        ''' Writes to the API's trace while tracing is on in the settings.
        ''' </summary>
        Public Shared Sub EscribirTraza(ByVal Traza As String)
            If Configuracion.ObtenerTrazaEncendida() Then Utilidades.APILog.Instancia.GrabarLogProc(Traza)
        End Sub

        ''' <summary>
        ''' Same subscribe, call, check and detach sequence as LeerTarjeta, with the reply judged by
        ''' CODRESP like the other card operations.
        ''' </summary>
        Public Sub GestionarPinRSA() Implements ITarjetas.GestionarPinRSA
            Try
                AddHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                AddHandler TransAct.GetInstance().ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance

                TransAct.GetInstance().GestionarPinRSA(objTrn)
                If Trim(GetCampo_String("CODRESP")) <> "0" Then
                    Throw New Exception(GetCampo_String("MSGRESP"))
                End If

            Finally
                RemoveHandler TransAct.GetInstance().ReporteDeAvance, AddressOf evtReporteDeAvance
                RemoveHandler TransAct.GetInstance().ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
            End Try
        End Sub
    End Class
End Namespace
