Imports WelmeVo.API.NET.Core

''' <summary>
''' With ClassInterfaceType.None, COM clients get no automatic class interface and reach this object
''' only through ITransActAPI_Tarjetas_v400. A new public member is visible to them only if it is
''' added to that interface.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)>
Public Class TransActAPI_Tarjetas_v400
    Implements ITransActAPI_Tarjetas_v400

#Region "ATRIBUTOS PROPIEDADES"

    ''' <summary>
    ''' RECURSO QUE PROHIBE QUE LOS COMANDOS SE PISEN ENTRE SI. NO SE PUEDE REALIZAR UN NUEVO COMANDO HASTA TANTO ESTO NO SE LIBERE.
    ''' DEMORA 2 SEGUNDOS ENTRE LLAMADAS DE MANERA DE ESPERAR QUE SE LIBERE EL RECURSO DEL DISPOSITIVO.
    ''' </summary>
    Private TmstUltimaLlamada As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Minimum gap in milliseconds between the end of one stamped device command and the start of
    ''' the next. Raising it delays every waiting command by the difference. ConfirmarTransaccion's
    ''' own device call does not wait for it, but its follow-up queries do.
    ''' </summary>
    Private Const MILISEGUNDOS_INTERVALO_LLAMADAS As Integer = 2000
    ''' <summary>
    ''' Blocks the calling thread in 100 ms steps until at least MILISEGUNDOS_INTERVALO_LLAMADAS
    ''' have passed since the last stamped command. Example: last stamp at 10:00:00.000 and a call
    ''' at 10:00:01.250 reads 1250 ms, so it sleeps about eight more steps and goes on near
    ''' 10:00:02.050. Because of the 100 ms step, the real wait can overshoot by up to 100 ms. The
    ''' empty Catch means a failure inside only ends the wait and never aborts the command that
    ''' called it.
    ''' </summary>
    Friend Sub EsperarIntervaloMinimoEntreLlamadas()
        Try
            ' The first reading is taken before any sleep. When the gap has already passed, the
            ' loop body never runs and the method returns at once. Example: a stamp at
            ' 10:00:00.000 and a call at 10:00:03.000 read 3000 ms, which is not below 2000, so
            ' the command goes ahead with no blocking at all.
            Dim IntervaloDesdeUltimaLlamada As Double = ObtenerIntervaloDesdeUltimaLlamada()
            ' Every helper compares against this one class constant, so Transaccion, CierreLote,
            ' Impresion and LectorTarjeta all wait for the same 2000 ms.
            ' ObtenerIntervaloDesdeUltimaLlamada answers 99999 on any failure, so a broken clock
            ' reading ends the loop instead of leaving it running.
            Do While IntervaloDesdeUltimaLlamada < TransActAPI_Tarjetas_v400.MILISEGUNDOS_INTERVALO_LLAMADAS
                ' Each pass blocks the calling thread for 100 ms, so directly after a stamp the
                ' loop runs about twenty passes. The thread that asked for the device command is
                ' the one held here. Nothing else runs on that thread until the loop ends.
                System.Threading.Thread.Sleep(100)
                ' The stamp is read again on every pass instead of computing the remaining time
                ' once. If ActualizarTmstUltimaLlamada writes a newer stamp while this loop runs,
                ' the wait stretches to 2000 ms after that newer stamp and not after the one seen
                ' on entry.
                IntervaloDesdeUltimaLlamada = ObtenerIntervaloDesdeUltimaLlamada()
            Loop
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Returns the milliseconds since the last stamped command, clamped to 0..99999. While
    ''' TmstUltimaLlamada is still MinValue, no command has been stamped, so it returns 99999 and
    ''' the first command never waits. Math.Abs counts a clock moved backwards as elapsed time: a
    ''' stamp at 10:00:05.000 and Now at 10:00:03.500 read as 1500 ms rather than a negative value,
    ''' so the wait still ends. Any exception also returns 99999, which means no wait.
    ''' </summary>
    Friend Function ObtenerIntervaloDesdeUltimaLlamada() As Double
        Try
            ' 99999 is the answer for "no earlier command". It reaches the Return unchanged only
            ' when the If below is skipped, which happens while TmstUltimaLlamada still holds
            ' DateTime.MinValue.
            Dim diff As Double = 99999

            ' Local time from DateTime.Now, the same source that ActualizarTmstUltimaLlamada
            ' stamps with. A clock jump larger than about 100 s, such as a one-hour seasonal
            ' change, makes Abs give a value like 3599000. The cap below turns that into 99999, so
            ' the next command does not wait at all.
            Dim current As DateTime = DateTime.Now
            ' The first test is what separates the first command ever sent from later ones. And
            ' evaluates both sides, but both are plain comparisons with no side effects, so
            ' evaluating both changes nothing here.
            If TmstUltimaLlamada <> DateTime.MinValue And current <> DateTime.MinValue Then
                ' Subtract yields a TimeSpan whose TotalMilliseconds is fractional, for example
                ' 1250.4. The waiting loop therefore compares a Double that is not rounded to
                ' whole milliseconds against the 2000 threshold.
                diff = Math.Abs(current.Subtract(TmstUltimaLlamada).TotalMilliseconds)
            End If

            ' The cap keeps the result at most 99999 ms, about 100 s. That is far above the 2000
            ' ms threshold, so a long pause never changes the comparison.
            If diff > 99999 Then
                Return 99999
            Else
                Return diff
            End If
        Catch ex As Exception
            ' Reached only if something above throws. Answering 99999 lets
            ' EsperarIntervaloMinimoEntreLlamadas leave at once, instead of treating the failure
            ' as a gap that has not yet ended.
            Return 99999
        End Try
    End Function
    ''' <summary>
    ''' Stamps the end of a device command. Callers run it in Finally, so the 2 s gap is measured
    ''' from the end of the previous command to the start of the next, whether that command
    ''' succeeded or failed. The stamp lives on the facade, which Transaccion, CierreLote, Impresion
    ''' and LectorTarjeta all share. The four therefore space their commands against each other and
    ''' not only against themselves.
    ''' </summary>
    Friend Sub ActualizarTmstUltimaLlamada()

        ' Stores the moment the command ended, taken from DateTime.Now. That is the same clock the
        ' subtraction in ObtenerIntervaloDesdeUltimaLlamada reads, so both sides of the difference
        ' come from one local time source.
        TmstUltimaLlamada = DateTime.Now

    End Sub

#Region "IMPLEMENTACION DE LA INTERFAZ ITransActAPI_Tarjetas_v400"


    ''' <summary>
    ''' Holds the single settings object created in New. Commands read its properties at the moment
    ''' they run and do not copy them. A change such as a new POSPuerto made between two commands
    ''' therefore applies to the second one.
    ''' </summary>
    Property Configuracion As ITransActAPI_Tarjetas_v400.IConfiguracion Implements ITransActAPI_Tarjetas_v400.Configuracion

    ''' <summary>
    ''' The transaction helper keeps its own EmpCod, TermCod, PDVId and MultiEmp. Values set here
    ''' are not seen by CierreLote, Impresion or LectorTarjeta. Each of those keeps separate fields
    ''' that must be set on it directly before its commands reach the right terminal.
    ''' </summary>
    Property Transaccion As ITransActAPI_Tarjetas_v400.ITransaccion Implements ITransActAPI_Tarjetas_v400.Transaccion

    ''' <summary>
    ''' Closing helper. Its parameters survive across ProcesarCierre and the ConsultarEstadoCierre
    ''' polls that follow. They are cleared only when a status query reports the closing finished.
    ''' </summary>
    Property CierreLote As ITransActAPI_Tarjetas_v400.ICierreLote Implements ITransActAPI_Tarjetas_v400.CierreLote

    ''' <summary>
    ''' Reprint helper. It sends the configuration plus its own EmpCod, TermCod and PDVId, and
    ''' reports only a message.
    ''' </summary>
    Property Impresion As ITransActAPI_Tarjetas_v400.IImpresion Implements ITransActAPI_Tarjetas_v400.Impresion

    ''' <summary>
    ''' Card-track reader helper, with its own identity fields and its own CancelarOperacion.
    ''' </summary>
    Property LectorTarjeta As ITransActAPI_Tarjetas_v400.ILectorTarjeta Implements ITransActAPI_Tarjetas_v400.LectorTarjeta

#End Region

#End Region

    ''' <summary>
    ''' Configuracion must be built first, because the other four receive it. All four keep this
    ''' same object, so later changes to its properties reach every command. Assigning a new object
    ''' to the Configuracion property afterwards does not reach them. Each helper also receives Me,
    ''' so all of them share the call-spacing timestamp.
    ''' </summary>
    Sub New()
        ' The property is typed by the interface, while the four helper constructors below take
        ' TarjetasConfiguracion. VB converts the value to that class implicitly at each of the
        ' next four calls. That succeeds because the object created here is of exactly that class.
        Configuracion = New TarjetasConfiguracion
        ' None of the four helper constructors touches another helper, so the order of these four
        ' lines carries no dependency between them.
        Transaccion = New TarjetasTransaccion(Configuracion, Me)
        CierreLote = New TarjetasCierreLote(Configuracion, Me)
        Impresion = New TarjetasImpresion(Configuracion, Me)
        LectorTarjeta = New TarjetasLector(Configuracion, Me)
    End Sub

    ''' <summary>
    ''' Represents one card operation on the device. Every device command builds a new core object,
    ''' sends only the fields set since NuevaTransaccion, and reads the reply into new response
    ''' objects. _Procesada and _Confirmada block a repeat of processing or confirmation until
    ''' NuevaTransaccion.
    ''' </summary>
    Private Class TarjetasTransaccion
        Implements ITransActAPI_Tarjetas_v400.ITransaccion

#Region "ATRIBUTOS SinSeteoPrevio"

        ''' <summary>
        ''' Each field has a Seteado flag that its setter raises. Only flagged fields are sent to
        ''' the core, so a field left at its default and one set to that same value explicitly are
        ''' treated differently. A field can only be cleared through NuevaTransaccion.
        ''' </summary>
        Friend _ModificarCuotas As Boolean
        Friend _ModificarCuotasSeteado As Boolean
        Friend _ModificarDecretoLey As Boolean
        Friend _ModificarDecretoLeySeteado As Boolean
        Friend _ModificarFactura As Boolean
        Friend _ModificarFacturaSeteado As Boolean
        Friend _ModificarMoneda As Boolean
        Friend _ModificarMonedaSeteado As Boolean
        Friend _ModificarMontos As Boolean
        Friend _ModificarMontosSeteado As Boolean
        Friend _ModificarPlan As Boolean
        Friend _ModificarPlanSeteado As Boolean
        Friend _ModificarTarjeta As Boolean
        Friend _ModificarTarjetaSeteado As Boolean
        Friend _ModificarTipoCuenta As Boolean
        Friend _ModificarTipoCuentaSeteado As Boolean

#End Region

#Region "ATRIBUTOS DE LOS CAMPOS GRABADOS"

        Friend _EmpCod As String
        Friend _EmpCodSeteado As Boolean
        Friend _TermCod As String
        Friend _TermCodSeteado As Boolean
        ''' <summary>
        ''' Besides SetearTransaccion, CancelarOperacion reads this value directly and passes it to
        ''' TransActOperaciones, whether or not _PDVIdSeteado is True.
        ''' </summary>
        Friend _PDVId As String
        Friend _PDVIdSeteado As Boolean
        Friend _MultiEmp As Integer
        Friend _MultiEmpSeteado As Boolean
        ''' <summary>
        ''' SeteoOperacion rewrites this in place before most commands. After the first such command
        ''' it holds the long form, for example "DEVOLUCION" where the caller set "DEV", and the
        ''' caller's original text is gone.
        ''' </summary>
        Friend _Operacion As String
        Friend _OperacionSeteado As Boolean
        Friend _Medio As String
        Friend _MedioSeteado As Boolean
        Friend _MonedaISO As String
        Friend _MonedaISOSeteado As Boolean
        ''' <summary>
        ''' Kept as a Double but sent through SetCampo_Long, and read back from replies through
        ''' GetCampo_Long. Only whole amounts therefore travel in either direction.
        ''' </summary>
        Friend _Monto As Double
        Friend _MontoSeteado As Boolean
        Friend _MontoTAP As Double
        Friend _MontoTAPSeteado As Boolean
        Friend _MontoTAPOculto As Boolean
        Friend _MontoTAPOcultoSeteado As Boolean
        Friend _MontoPropina As Double
        Friend _MontoPropinaSeteado As Boolean
        Friend _MontoCashBack As Double
        Friend _MontoCashBackSeteado As Boolean
        ''' <summary>
        ''' Sent as FACTURA through SetCampo_Long, with ModificarFactura as the third argument. A
        ''' number with a fraction is rounded on the way out, like the amounts.
        ''' </summary>
        Friend _FacturaNro As Double
        Friend _FacturaNroSeteado As Boolean
        Friend _FacturaMonto As Double
        Friend _FacturaMontoSeteado As Boolean
        Friend _FacturaMontoGravado As Double
        Friend _FacturaMontoGravadoSeteado As Boolean
        Friend _FacturaMontoIVA As Double
        Friend _FacturaMontoIVASeteado As Boolean
        Friend _FacturaMontoResguardo As Double
        Friend _FacturaMontoResguardoSeteado As Boolean
        Friend _FacturaMontoComision As Double
        Friend _FacturaMontoComisionSeteado As Boolean
        Friend _FacturaConsumidorFinal As Boolean
        Friend _FacturaConsumidorFinalSeteado As Boolean
        Friend _TarjetaId As Integer
        Friend _TarjetaIdSeteado As Boolean
        Friend _NroVale As String
        Friend _NroValeSeteado As Boolean
        Friend _TarjetaTipo As String
        Friend _TarjetaTipoSeteado As Boolean
        Friend _TarjetaAlimentacion As Boolean
        Friend _TarjetaAlimentacionSeteado As Boolean
        Friend _EmisorId As Integer
        Friend _EmisorIdSeteado As Boolean
        ''' <summary>
        ''' An Integer, unlike the Double amounts, and sent through SetCampo_Integer. The setter
        ''' keeps it only when the value is positive.
        ''' </summary>
        Friend _TicketOriginal As Integer
        Friend _TicketOriginalSeteado As Boolean
        Friend _T3NroDocOriginal As String
        Friend _T3NroDocOriginalSeteado As Boolean
        Friend _MultiTransaccion As Boolean
        Friend _MultiTransaccionSeteado As Boolean
        Friend _ApagarCtls As Boolean
        Friend _ApagarCtlsSeteado As Boolean

#End Region

#Region "ATRIBUTOS DE ALCANCE INTERNO DE LA CLASE"

        ''' <summary>
        ''' The shared settings object. SetearTransaccion and CancelarOperacion read it again on
        ''' every call and never copy it, so settings changed between commands take effect on the
        ''' next one.
        ''' </summary>
        Private _cfg As TarjetasConfiguracion
        ''' <summary>
        ''' The facade whose timestamp spaces this object's device commands against those of the
        ''' other three helpers.
        ''' </summary>
        Private _fachada As TransActAPI_Tarjetas_v400
        ''' <summary>
        ''' Only ProcesarTransaccion sets this, after a reply was loaded. ProcesarTransaccion and
        ''' CargarDatosTarjeta read it. DispositivoReiniciar, DispositivoEstado,
        ''' ReversarTransaccion, AsignarPin and CambiarPin neither read nor change it.
        ''' </summary>
        Private _Procesada As Boolean
        ''' <summary>
        ''' Only ConfirmarTransaccion sets this, after success. ConfirmarTransaccion and
        ''' CargarDatosTarjeta read it, but ProcesarTransaccion does not. A transaction confirmed
        ''' before being processed can therefore still be processed.
        ''' </summary>
        Private _Confirmada As Boolean

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITransActAPI_Tarjetas_v400.ITransaccion"

        ''' <summary>
        ''' NuevaTransaccion swaps in a new Extendida. A caller that kept a reference to the old
        ''' object and sets values on it afterwards changes an object that no command reads any
        ''' more. Fetch Extendida again after each NuevaTransaccion.
        ''' </summary>
        Property Extendida As ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida Implements ITransActAPI_Tarjetas_v400.ITransaccion.Extendida

        ''' <summary>
        ''' Created once in the constructor and never replaced. Its setters write straight into this
        ''' transaction's fields, so a reference the caller kept stays valid across
        ''' NuevaTransaccion.
        ''' </summary>
        Property Comportamiento As ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento Implements ITransActAPI_Tarjetas_v400.ITransaccion.Comportamiento

        ''' <summary>
        ''' Replaced by a new object on every reply, every error and every NuevaTransaccion, and
        ''' never updated in place. A reference read before a command keeps showing the old reply,
        ''' so read the property again after each command.
        ''' </summary>
        Property Respuesta As ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta Implements ITransActAPI_Tarjetas_v400.ITransaccion.Respuesta

        ''' <summary>
        ''' Replaced only by a successful CargarDatosTarjeta. Every other command, NuevaTransaccion
        ''' included, leaves it as it was.
        ''' </summary>
        Property DatosTarjeta As ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta Implements ITransActAPI_Tarjetas_v400.ITransaccion.DatosTarjeta

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.Comportamiento"

        ''' <summary>
        ''' Write-only switches stored on the owning transaction. Each set raises the matching
        ''' Seteado flag, so the switch is sent as its MODIFICAR field. Its value is also passed
        ''' along with the related fields in SetearTransaccion.
        ''' </summary>
        Private Class TarjetasTransaccionComportamiento
            Implements ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento

            ''' <summary>
            ''' The owning transaction. The setters below write into its Friend fields directly, so
            ''' nothing is stored in this class itself.
            ''' </summary>
            Private _Transaccion As TarjetasTransaccion

            Friend Sub New(Transaccion As TarjetasTransaccion)
                _Transaccion = Transaccion
            End Sub

            Public WriteOnly Property ModificarCuotas As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento.ModificarCuotas
                Set(value As Boolean)
                    ' The setter writes both the value and the flag. Setting False therefore still
                    ' raises the flag, and MODIFICARCUOTAS is sent with False instead of being
                    ' left out. The same value becomes the third argument for CUOTAS in
                    ' SetearTransaccionExtendida.
                    _Transaccion._ModificarCuotas = value
                    _Transaccion._ModificarCuotasSeteado = True
                End Set
            End Property

            Public WriteOnly Property ModificarDecretoLey As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento.ModificarDecretoLey
                Set(value As Boolean)
                    ' Used as the third argument only for DECRETOLEY, which carries
                    ' Extendida.DecretoLeyId.
                    _Transaccion._ModificarDecretoLey = value
                    _Transaccion._ModificarDecretoLeySeteado = True
                End Set
            End Property

            Public WriteOnly Property ModificarFactura As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento.ModificarFactura
                Set(value As Boolean)
                    ' Used as the third argument for FACTURA, MONTOFACTURA, MONTOGRAVADO,
                    ' MONTOIVA, CONSUMIDORFINAL and the extended T3NRODOC. MONTORESGUARDO and
                    ' MONTOCOMISION pass False instead, so this switch does not reach them.
                    _Transaccion._ModificarFactura = value
                    _Transaccion._ModificarFacturaSeteado = True
                End Set
            End Property

            Public WriteOnly Property ModificarMoneda As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento.ModificarMoneda
                Set(value As Boolean)
                    _Transaccion._ModificarMoneda = value
                    _Transaccion._ModificarMonedaSeteado = True
                End Set
            End Property

            Public WriteOnly Property ModificarMontos As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento.ModificarMontos
                Set(value As Boolean)
                    _Transaccion._ModificarMontos = value
                    _Transaccion._ModificarMontosSeteado = True
                End Set
            End Property

            Public WriteOnly Property ModificarPlan As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento.ModificarPlan
                Set(value As Boolean)
                    ' Used as the third argument only for PLANVTA, which carries Extendida.PlanId.
                    ' PLANVTAID passes False whatever this holds.
                    _Transaccion._ModificarPlan = value
                    _Transaccion._ModificarPlanSeteado = True
                End Set
            End Property

            Public WriteOnly Property ModificarTarjeta As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento.ModificarTarjeta
                Set(value As Boolean)
                    ' No main transaction field takes this flag. It reaches only the extended card
                    ' fields, while TarjetaId, TarjetaTipo and TarjetaAlimentacion on the
                    ' transaction pass False.
                    _Transaccion._ModificarTarjeta = value
                    _Transaccion._ModificarTarjetaSeteado = True
                End Set
            End Property

            Public WriteOnly Property ModificarTipoCuenta As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IComportamiento.ModificarTipoCuenta
                Set(value As Boolean)
                    ' Sent as MODIFICARTIPOCUENTA, but no field uses it as its third argument.
                    ' TIPOCUENTA takes ModificarTarjeta instead.
                    _Transaccion._ModificarTipoCuenta = value
                    _Transaccion._ModificarTipoCuentaSeteado = True
                End Set
            End Property

        End Class

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.Respuesta"

        ''' <summary>
        ''' The reply to a transaction, filled only by the loaders in TarjetasTransaccion and
        ''' read-only to callers. A new instance already holds an empty DatosTransaccion with an
        ''' empty Extendida, so a failure response can be navigated without Nothing checks.
        ''' </summary>
        Friend Class TarjetasTransaccionRespuesta
            Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta

            ''' <summary>
            ''' Loaded from TRNID through GetCampo_Long, so it holds a whole number even though its
            ''' type is Double. ConfirmarTransaccion and ReversarTransaccion take an id of the same
            ''' Double type.
            ''' </summary>
            Friend _RespTransaccionId As Double
            ''' <summary>
            ''' Stays False in every response built by an error or reset loader. False alone
            ''' therefore does not tell a declined transaction from a failure, and MsgRespuesta and
            ''' CodRespuesta must be read too.
            ''' </summary>
            Friend _RespAprobada As Boolean
            Friend _RespNroAutorizacion As String
            Friend _RespCodRespuesta As String
            Friend _RespMsgRespuesta As String
            Friend _RespLote As Double
            Friend _RespTicket As Double
            Friend _RespTarjetaId As Integer
            ''' <summary>
            ''' Taken from PROCID, or from the ADQID table in CargarRespTransaccion when PROCID is
            ''' 0.
            ''' </summary>
            Friend _RespProcesadorId As Integer
            Friend _RespTarjetaTipo As String
            Friend _RespEsOffline As Boolean
            ''' <summary>
            ''' Nothing in responses built by the error and reset loaders, because they never assign
            ''' it. The Voucher getter fills it in on first read.
            ''' </summary>
            Friend _RespVoucher As Generic.List(Of String)

            Public Sub New()
                DatosTransaccion = New TarjetasTransaccionRespuestaDatosTransaccion
            End Sub

            Public ReadOnly Property Aprobada As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.Aprobada
                Get
                    Return _RespAprobada
                End Get
            End Property

            Public ReadOnly Property CodRespuesta As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.CodRespuesta
                Get
                    Return _RespCodRespuesta
                End Get
            End Property

            Public ReadOnly Property Lote As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.Lote
                Get
                    Return _RespLote
                End Get
            End Property

            Public ReadOnly Property MsgRespuesta As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.MsgRespuesta
                Get
                    Return _RespMsgRespuesta
                End Get
            End Property

            Public ReadOnly Property NroAutorizacion As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.NroAutorizacion
                Get
                    Return _RespNroAutorizacion
                End Get
            End Property

            Public ReadOnly Property Ticket As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.Ticket
                Get
                    Return _RespTicket
                End Get
            End Property

            Public ReadOnly Property TarjetaId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.TarjetaId
                Get
                    Return _RespTarjetaId
                End Get
            End Property

            Public ReadOnly Property ProcesadorId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.ProcesadorId
                Get
                    Return _RespProcesadorId
                End Get
            End Property

            Public ReadOnly Property TarjetaTipo As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.TarjetaTipo
                Get
                    Return _RespTarjetaTipo
                End Get
            End Property
            Public ReadOnly Property EsOffline As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.EsOffline
                Get
                    Return _RespEsOffline
                End Get
            End Property

            Public ReadOnly Property TransaccionId As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.TransaccionId
                Get
                    Return _RespTransaccionId
                End Get
            End Property

            ''' <summary>
            ''' Has a public setter through the interface. The loaders replace the empty default
            ''' with one built from the reply, while error responses keep the empty default.
            ''' </summary>
            Public Property DatosTransaccion As ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.DatosTransaccion

            Public ReadOnly Property Voucher As String() Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.Voucher
                Get
                    ' The list is created on first read when a response was built without one, so
                    ' Voucher never returns Nothing. ToArray hands out a copy, so a caller cannot
                    ' change the stored lines.
                    If IsNothing(_RespVoucher) Then _RespVoucher = New Generic.List(Of String)
                    Return _RespVoucher.ToArray
                End Get
            End Property

            Friend Class TarjetasTransaccionRespuestaDatosTransaccion
                Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion

                ''' <summary>
                ''' Holds the three-letter code from ObtenerOperacion, not the long form that was
                ''' sent. "DEVOLUCION" sent therefore comes back as "DEV", and "DEPOSITO" as "VTA".
                ''' </summary>
                Friend _RespOperacion As String
                Friend _RespMonedaISO As String
                ''' <summary>
                ''' Whole amounts only, because the reply value is read through GetCampo_Long.
                ''' </summary>
                Friend _RespMonto As Double
                Friend _RespMontoPropina As Double
                Friend _RespMontoCashBack As Double
                Friend _RespCuotas As Integer
                Friend _RespTarjetaNro As String
                Friend _RespTarjetaIIN As String
                Friend _RespTarjetaExtranjera As Boolean
                Friend _RespTarjetaPrestaciones As Boolean
                Friend _RespTarjetaAlimentacion As Boolean
                Friend _RespTarjetaIngPIN As Boolean
                Friend _RespTarjetaAfinidad As String
                Friend _RespEmisorId As Integer
                Friend _RespDecretoLeyAplicado As Boolean
                Friend _RespDecretoLeyNro As String
                Friend _RespDecretoLeyMonto As Double

                Public Sub New()
                    Extendida = New TarjetasTransaccionRespuestaDatosTransaccionExtendida
                End Sub

                Public ReadOnly Property Operacion As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.Operacion
                    Get
                        Return _RespOperacion
                    End Get
                End Property

                Public ReadOnly Property Cuotas As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.Cuotas
                    Get
                        Return _RespCuotas
                    End Get
                End Property

                Public ReadOnly Property DecretoLeyMonto As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.DecretoLeyMonto
                    Get
                        Return _RespDecretoLeyMonto
                    End Get
                End Property

                Public ReadOnly Property DecretoLeyNro As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.DecretoLeyNro
                    Get
                        Return _RespDecretoLeyNro
                    End Get
                End Property

                Public ReadOnly Property DecretoLeyAplicado As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.DecretoLeyAplicado
                    Get
                        Return _RespDecretoLeyAplicado
                    End Get
                End Property

                Public ReadOnly Property MonedaISO As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.MonedaISO
                    Get
                        Return _RespMonedaISO
                    End Get
                End Property

                Public ReadOnly Property Monto As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.Monto
                    Get
                        Return _RespMonto
                    End Get
                End Property

                Public ReadOnly Property MontoCashBack As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.MontoCashBack
                    Get
                        Return _RespMontoCashBack
                    End Get
                End Property

                Public ReadOnly Property MontoPropina As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.MontoPropina
                    Get
                        Return _RespMontoPropina
                    End Get
                End Property

                Public ReadOnly Property TarjetaExtranjera As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.TarjetaExtranjera
                    Get
                        Return _RespTarjetaExtranjera
                    End Get
                End Property

                Public ReadOnly Property TarjetaIIN As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.TarjetaIIN
                    Get
                        Return _RespTarjetaIIN
                    End Get
                End Property

                Public ReadOnly Property TarjetaNro As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.TarjetaNro
                    Get
                        Return _RespTarjetaNro
                    End Get
                End Property

                Public ReadOnly Property TarjetaPrestaciones As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.TarjetaPrestaciones
                    Get
                        Return _RespTarjetaPrestaciones
                    End Get
                End Property

                Public ReadOnly Property TarjetaAlimentacion As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.TarjetaAlimentacion
                    Get
                        Return _RespTarjetaAlimentacion
                    End Get
                End Property

                Public ReadOnly Property TarjetaAfinidad As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.TarjetaAfinidad
                    Get
                        Return _RespTarjetaAfinidad
                    End Get
                End Property

                Public ReadOnly Property TarjetaIngPIN As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.TarjetaIngPIN
                    Get
                        Return _RespTarjetaIngPIN
                    End Get
                End Property

                Public Property Extendida As ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.Extendida

                Public ReadOnly Property EmisorId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.EmisorId
                    Get
                        Return _RespEmisorId
                    End Get
                End Property

                Friend Class TarjetasTransaccionRespuestaDatosTransaccionExtendida
                    Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida

                    ''' <summary>
                    ''' Left at DateTime.MinValue in an empty or error response, since a DateTime
                    ''' field that is never assigned holds that value. A caller can test for it to
                    ''' spot a response that carries no transaction data.
                    ''' </summary>
                    Friend _RespTransaccionFechaHora As DateTime
                    Friend _RespEmpresaRUT As String
                    Friend _RespEmpresaNombre As String
                    Friend _RespSucursalNombre As String
                    Friend _RespSucursalDireccion As String
                    Friend _RespMerchantID As String
                    Friend _RespTerminalID As String
                    Friend _RespEmisorNombre As String
                    Friend _RespTarjetaMedio As String
                    Friend _RespTarjetaNombre As String
                    Friend _RespProcesadorNombre As String
                    Friend _RespTarjetaTitular As String
                    Friend _RespTarjetaVencimiento As String
                    Friend _RespTarjetaDocIdentidad As String
                    ''' <summary>
                    ''' FACTURA is read back through GetCampo_Long, the same width used when sending
                    ''' it, so the invoice number comes back as a whole number.
                    ''' </summary>
                    Friend _RespFacturaNro As Double
                    Friend _RespFacturaMonto As Double
                    Friend _RespFacturaMontoGravado As Double
                    ''' <summary>
                    ''' MONTOGRAVADOTRN and MONTOIVATRN have no counterpart among the input fields.
                    ''' They exist only in the reply.
                    ''' </summary>
                    Friend _RespFacturaMontoGravadoTrn As Double
                    Friend _RespFacturaMontoIVA As Double
                    Friend _RespFacturaMontoIVATrn As Double
                    Friend _RespDecretoLeyId As Integer
                    Friend _RespDecretoLeyNom As String
                    Friend _RespDecretoLeyAdqId As String
                    Friend _RespDecretoLeyVoucher As String
                    ''' <summary>
                    ''' Read from PLAN in the reply, while the request sends the plan id as PLANVTA.
                    ''' PlanVentaId uses PLANVTAID in both directions.
                    ''' </summary>
                    Friend _RespPlanId As Integer
                    Friend _RespPlanVentaId As Integer
                    Friend _RespPlanNombre As String
                    Friend _RespPlanNroPlan As Integer
                    Friend _RespPlanNroTipoPlan As Integer
                    Friend _RespTipoCuentaId As Integer
                    Friend _RespTipoCuentaNombre As String
                    Friend _RespCuentaNro As String
                    Friend _RespEmvAppId As String
                    Friend _RespEmvAppName As String
                    ''' <summary>
                    ''' From FIRMARVOUCHER. False in an empty or error response.
                    ''' </summary>
                    Friend _RespFirmarVoucher As Boolean
                    Friend _RespTextoAdicional As String

                    Public ReadOnly Property CuentaNro As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.CuentaNro
                        Get
                            Return _RespCuentaNro
                        End Get
                    End Property

                    Public ReadOnly Property DecretoLeyId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.DecretoLeyId
                        Get
                            Return _RespDecretoLeyId
                        End Get
                    End Property

                    Public ReadOnly Property DecretoLeyNom As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.DecretoLeyNom
                        Get
                            Return _RespDecretoLeyNom
                        End Get
                    End Property

                    Public ReadOnly Property DecretoLeyAdqId As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.DecretoLeyAdqId
                        Get
                            Return _RespDecretoLeyAdqId
                        End Get
                    End Property

                    Public ReadOnly Property DecretoLeyVoucher As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.DecretoLeyVoucher
                        Get
                            Return _RespDecretoLeyVoucher
                        End Get
                    End Property

                    Public ReadOnly Property EmpresaNombre As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.EmpresaNombre
                        Get
                            Return _RespEmpresaNombre
                        End Get
                    End Property

                    Public ReadOnly Property EmpresaRUT As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.EmpresaRUT
                        Get
                            Return _RespEmpresaRUT
                        End Get
                    End Property

                    Public ReadOnly Property EmvAppId As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.EmvAppId
                        Get
                            Return _RespEmvAppId
                        End Get
                    End Property

                    Public ReadOnly Property EmvAppName As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.EmvAppName
                        Get
                            Return _RespEmvAppName
                        End Get
                    End Property

                    Public ReadOnly Property FacturaMonto As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.FacturaMonto
                        Get
                            Return _RespFacturaMonto
                        End Get
                    End Property

                    Public ReadOnly Property FacturaMontoGravado As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.FacturaMontoGravado
                        Get
                            Return _RespFacturaMontoGravado
                        End Get
                    End Property

                    Public ReadOnly Property FacturaMontoGravadoTrn As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.FacturaMontoGravadoTrn
                        Get
                            Return _RespFacturaMontoGravadoTrn
                        End Get
                    End Property

                    Public ReadOnly Property FacturaMontoIVA As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.FacturaMontoIVA
                        Get
                            Return _RespFacturaMontoIVA
                        End Get
                    End Property

                    Public ReadOnly Property FacturaMontoIVATrn As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.FacturaMontoIVATrn
                        Get
                            Return _RespFacturaMontoIVATrn
                        End Get
                    End Property

                    Public ReadOnly Property FacturaNro As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.FacturaNro
                        Get
                            Return _RespFacturaNro
                        End Get
                    End Property

                    Public ReadOnly Property FirmarVoucher As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.FirmarVoucher
                        Get
                            Return _RespFirmarVoucher
                        End Get
                    End Property

                    Public ReadOnly Property MerchantID As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.MerchantID
                        Get
                            Return _RespMerchantID
                        End Get
                    End Property

                    Public ReadOnly Property PlanId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.PlanId
                        Get
                            Return _RespPlanId
                        End Get
                    End Property

                    Public ReadOnly Property PlanVentaId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.PlanVentaId
                        Get
                            Return _RespPlanVentaId
                        End Get
                    End Property

                    Public ReadOnly Property PlanNombre As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.PlanNombre
                        Get
                            Return _RespPlanNombre
                        End Get
                    End Property

                    Public ReadOnly Property PlanNroPlan As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.PlanNroPlan
                        Get
                            Return _RespPlanNroPlan
                        End Get
                    End Property

                    Public ReadOnly Property PlanNroTipoPlan As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.PlanNroTipoPlan
                        Get
                            Return _RespPlanNroTipoPlan
                        End Get
                    End Property

                    Public ReadOnly Property SucursalDireccion As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.SucursalDireccion
                        Get
                            Return _RespSucursalDireccion
                        End Get
                    End Property

                    Public ReadOnly Property SucursalNombre As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.SucursalNombre
                        Get
                            Return _RespSucursalNombre
                        End Get
                    End Property

                    Public ReadOnly Property TarjetaDocIdentidad As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TarjetaDocIdentidad
                        Get
                            Return _RespTarjetaDocIdentidad
                        End Get
                    End Property

                    Public ReadOnly Property TarjetaMedio As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TarjetaMedio
                        Get
                            Return _RespTarjetaMedio
                        End Get
                    End Property

                    Public ReadOnly Property TarjetaNombre As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TarjetaNombre
                        Get
                            Return _RespTarjetaNombre
                        End Get
                    End Property

                    Public ReadOnly Property ProcesadorNombre As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.ProcesadorNombre
                        Get
                            Return _RespProcesadorNombre
                        End Get
                    End Property

                    Public ReadOnly Property TarjetaTitular As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TarjetaTitular
                        Get
                            Return _RespTarjetaTitular
                        End Get
                    End Property

                    Public ReadOnly Property TarjetaVencimiento As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TarjetaVencimiento
                        Get
                            Return _RespTarjetaVencimiento
                        End Get
                    End Property

                    Public ReadOnly Property TerminalID As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TerminalID
                        Get
                            Return _RespTerminalID
                        End Get
                    End Property

                    Public ReadOnly Property TextoAdicional As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TextoAdicional
                        Get
                            Return _RespTextoAdicional
                        End Get
                    End Property

                    Public ReadOnly Property TipoCuentaId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TipoCuentaId
                        Get
                            Return _RespTipoCuentaId
                        End Get
                    End Property

                    Public ReadOnly Property TipoCuentaNombre As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TipoCuentaNombre
                        Get
                            Return _RespTipoCuentaNombre
                        End Get
                    End Property

                    Public ReadOnly Property TransaccionFechaHora As Date Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.TransaccionFechaHora
                        Get
                            Return _RespTransaccionFechaHora
                        End Get
                    End Property

                    Public ReadOnly Property EmisorNombre As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida.EmisorNombre
                        Get
                            Return _RespEmisorNombre
                        End Get
                    End Property

                End Class

            End Class

        End Class

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.Extendida"

        ''' <summary>
        ''' Holds extra input fields, write-only to callers and read by SetearTransaccionExtendida.
        ''' NuevaTransaccion replaces it with a fresh instance, and that is its only reset.
        ''' </summary>
        Friend Class TarjetasTransaccionExtendida
            Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida

            Friend _Cuotas As Integer
            Friend _CuotasSeteado As Boolean
            Friend _CuotasObligarIngreso As Boolean
            Friend _DecretoLeyId As Integer
            Friend _DecretoLeyIdSeteado As Boolean
            Friend _PlanId As Integer
            Friend _PlanIdSeteado As Boolean
            Friend _PlanVentaId As Integer
            Friend _PlanVentaIdSeteado As Boolean
            Friend _TarjetaControl As String
            Friend _TarjetaControlSeteado As Boolean
            Friend _TarjetaCVC As String
            Friend _TarjetaCVCSeteado As Boolean
            Friend _TarjetaDocIdentidad As String
            Friend _TarjetaDocIdentidadSeteado As Boolean
            Friend _TarjetaPedirDocIdentidad As Boolean
            Friend _TarjetaNro As String
            Friend _TarjetaNroSeteado As Boolean
            Friend _TarjetaTitular As String
            Friend _TarjetaTitularSeteado As Boolean
            Friend _TarjetaVencimiento As String
            Friend _TarjetaVencimientoSeteado As Boolean
            Friend _TarjetaMedioLectura As ITransActAPI_Tarjetas_v400.ITarjetaMedioLectura
            Friend _TarjetaMedioLecturaSeteado As Boolean
            Friend _TipoCuentaId As Integer
            Friend _TipoCuentaIdSeteado As Boolean
            Friend _T3NroDoc As String
            Friend _T3NroDocSeteado As Boolean

            Public WriteOnly Property Cuotas As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.Cuotas
                Set(value As Integer)
                    ' Only positive counts are kept. Zero or less is ignored, and an earlier value
                    ' stays.
                    If value > 0 Then
                        _Cuotas = value
                        _CuotasSeteado = True
                    End If
                End Set
            End Property

            Public WriteOnly Property CuotasObligarIngreso As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.CuotasObligarIngreso
                Set(value As Boolean)
                    _CuotasObligarIngreso = value
                End Set
            End Property

            Public WriteOnly Property DecretoLeyId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.DecretoLeyId
                Set(value As Integer)
                    ' Unlike Cuotas and PlanId, there is no range check here. 0 or a negative id
                    ' is kept and raises the flag, so DecretoLeyId = 0 sends DECRETOLEY with 0.
                    _DecretoLeyId = value
                    _DecretoLeyIdSeteado = True
                End Set
            End Property

            Public WriteOnly Property PlanId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.PlanId
                Set(value As Integer)
                    ' Same positive-only rule as Cuotas. PlanId = 0 leaves an earlier PlanId in
                    ' place, and that earlier value is still sent.
                    If value > 0 Then
                        _PlanId = value
                        _PlanIdSeteado = True
                    End If
                End Set
            End Property

            Public WriteOnly Property PlanVentaId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.PlanVentaId
                Set(value As Integer)
                    ' Positive-only as well. Only this value reaches PLANVTAID, and that field
                    ' always gets False as its third argument.
                    If value > 0 Then
                        _PlanVentaId = value
                        _PlanVentaIdSeteado = True
                    End If
                End Set
            End Property

            Public WriteOnly Property T3NroDoc As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.T3NroDoc
                Set(value As String)
                    ' Unlike T3NroDocOriginal on the transaction, Nothing and "" are accepted here
                    ' and raise the flag. T3NRODOC is then sent even when empty.
                    _T3NroDoc = value
                    _T3NroDocSeteado = True
                End Set
            End Property

            Public WriteOnly Property TarjetaControl As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.TarjetaControl
                Set(value As String)
                    ' Sent as CONTROL, with ModificarTarjeta as its third argument.
                    _TarjetaControl = value
                    _TarjetaControlSeteado = True
                End Set
            End Property

            Public WriteOnly Property TarjetaCVC As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.TarjetaCVC
                Set(value As String)
                    ' Sent as CVC. It stays in this object until NuevaTransaccion replaces
                    ' Extendida, so every command of the same transaction sends it again. That
                    ' includes confirmation, confirmation queries and reversal attempts, which all
                    ' run SetearTransaccion.
                    _TarjetaCVC = value
                    _TarjetaCVCSeteado = True
                End Set
            End Property

            Public WriteOnly Property TarjetaDocIdentidad As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.TarjetaDocIdentidad
                Set(value As String)
                    _TarjetaDocIdentidad = value
                    _TarjetaDocIdentidadSeteado = True
                End Set
            End Property

            Public WriteOnly Property TarjetaPedirDocIdentidad As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.TarjetaPedirDocIdentidad
                Set(value As Boolean)
                    ' Writes no flag, like CuotasObligarIngreso. PEDIRDOCIDENTIDAD is sent only
                    ' while this value is True.
                    _TarjetaPedirDocIdentidad = value
                End Set
            End Property

            Public WriteOnly Property TarjetaNro As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.TarjetaNro
                Set(value As String)
                    ' Sent as PAN, the same field name the reply uses for
                    ' DatosTransaccion.TarjetaNro.
                    _TarjetaNro = value
                    _TarjetaNroSeteado = True
                End Set
            End Property

            Public WriteOnly Property TarjetaTitular As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.TarjetaTitular
                Set(value As String)
                    _TarjetaTitular = value
                    _TarjetaTitularSeteado = True
                End Set
            End Property

            Public WriteOnly Property TarjetaVencimento As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.TarjetaVencimento
                Set(value As String)
                    ' The interface member is spelled TarjetaVencimento. That name fills
                    ' _TarjetaVencimiento, which is sent as VENCIMIENTO.
                    _TarjetaVencimiento = value
                    _TarjetaVencimientoSeteado = True
                End Set
            End Property

            Public WriteOnly Property TipoCuentaId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.TipoCuentaId
                Set(value As Integer)
                    ' Any integer is accepted, zero included, and sent as TIPOCUENTA with
                    ' ModificarTarjeta.
                    _TipoCuentaId = value
                    _TipoCuentaIdSeteado = True
                End Set
            End Property

            Public WriteOnly Property TarjetaMedioLectura As ITransActAPI_Tarjetas_v400.ITarjetaMedioLectura Implements ITransActAPI_Tarjetas_v400.ITransaccion.IExtendida.TarjetaMedioLectura
                Set(value As ITransActAPI_Tarjetas_v400.ITarjetaMedioLectura)
                    ' The flag is raised for any enum value, so once assigned even the member with
                    ' value 0 is sent, as the text "0".
                    _TarjetaMedioLectura = value
                    _TarjetaMedioLecturaSeteado = True
                End Set
            End Property

        End Class

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.DatosTarjeta"

        ''' <summary>
        ''' Card data from CargarDatosTarjeta. Each successful read replaces it, and
        ''' NuevaTransaccion does not clear it.
        ''' </summary>
        Friend Class TarjetasTransaccionDatosTarjeta
            Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta

            ''' <summary>
            ''' The Integer fields in this class are loaded through GetCampo_Long and narrowed by VB
            ''' on assignment.
            ''' </summary>
            Friend _EmisorId As Integer
            Friend _TarjetaId As Integer
            Friend _TarjetaTipo As String
            Friend _TarjetaIIN As String
            Friend _TarjetaLargo As Integer
            Friend _TarjetaUlt4 As String
            Friend _TarjetaPrestaciones As Boolean
            Friend _TarjetaAlimentacion As Boolean
            Friend _TarjetaPrepaga As Boolean
            Friend _TarjetaNro As String
            Friend _TarjetaAfinidad As String
            Friend _TarjetaIngPIN As Boolean
            Friend _TarjetaMedio As String

            Public ReadOnly Property EmisorId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.EmisorId
                Get
                    Return _EmisorId
                End Get
            End Property

            Public ReadOnly Property TarjetaId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaId
                Get
                    Return _TarjetaId
                End Get
            End Property

            Public ReadOnly Property TarjetaTipo As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaTipo
                Get
                    Return _TarjetaTipo
                End Get
            End Property

            Public ReadOnly Property TarjetaIIN As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaIIN
                Get
                    Return _TarjetaIIN
                End Get
            End Property

            Public ReadOnly Property TarjetaLargo As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaLargo
                Get
                    Return _TarjetaLargo
                End Get
            End Property

            Public ReadOnly Property TarjetaUlt4 As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaUlt4
                Get
                    Return _TarjetaUlt4
                End Get
            End Property

            Public ReadOnly Property TarjetaPrestaciones As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaPrestaciones
                Get
                    Return _TarjetaPrestaciones
                End Get
            End Property

            Public ReadOnly Property TarjetaAlimentacion As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaAlimentacion
                Get
                    Return _TarjetaAlimentacion
                End Get
            End Property

            Public ReadOnly Property TarjetaPrepaga As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaPrepaga
                Get
                    Return _TarjetaPrepaga
                End Get
            End Property

            Public ReadOnly Property TarjetaNro As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaNro
                Get
                    Return _TarjetaNro
                End Get
            End Property

            Public ReadOnly Property TarjetaAfinidad As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaAfinidad
                Get
                    Return _TarjetaAfinidad
                End Get
            End Property

            Public ReadOnly Property TarjetaIngPIN As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaIngPIN
                Get
                    Return _TarjetaIngPIN
                End Get
            End Property

            Public ReadOnly Property TarjetaMedio As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.IDatosTarjeta.TarjetaMedio
                Get
                    Return _TarjetaMedio
                End Get
            End Property

        End Class

#End Region

#Region "VARIABLES"

        Private Sub evtReporteDeAvance(Mensaje As String)
            ' RaiseEvent calls each subscriber in turn and returns only after all of them have
            ' run. A slow handler on this object therefore also delays the core call that raised
            ' the progress report.
            RaiseEvent ReporteDeAvance(Mensaje)
        End Sub

        Private Sub evtReporteEscPressReportarAvance()
            ' Called while a command is still running on the device. CancelarOperacion does not
            ' wait the 2 s gap, so the cancel is not held back.
            CancelarOperacion()
        End Sub

#End Region

#Region "EVENTOS DE LA INTERFAZ IET003CB"

        ''' <summary>
        ''' Subscribers attach to this long-lived object, not to the per-call core objects. Only the
        ''' links from each core object to this one are added and removed per command, so a caller's
        ''' handler stays attached across transactions.
        ''' </summary>
        Public Event ReporteDeAvance(Mensaje As String) Implements ITransActAPI_Tarjetas_v400.ITransaccion.ReporteDeAvance

#End Region

#Region "IMPLEMENTACION DE LOS METODOS DE LA INTERFAZ ITarjetas"

        '   THIS
        Friend Sub New(ByVal cfg As TarjetasConfiguracion, ByVal fachada As TransActAPI_Tarjetas_v400)
            ' Extendida must always be a TarjetasTransaccionExtendida, because SetearTransaccion
            ' converts it to that class.
            Extendida = New TarjetasTransaccionExtendida
            ' Comportamiento gets Me, so its setters write into the Modificar fields of this same
            ' object.
            Comportamiento = New TarjetasTransaccionComportamiento(Me)
            ' Starts empty, with Aprobada False and CodRespuesta Nothing, until the first command
            ' or NuevaTransaccion replaces it.
            Respuesta = New TarjetasTransaccionRespuesta
            ' Empty until CargarDatosTarjeta succeeds: all strings are Nothing and all numbers 0.
            DatosTarjeta = New TarjetasTransaccionDatosTarjeta
            ' The same TarjetasConfiguracion instance that the facade and the other three helpers
            ' hold.
            _cfg = cfg
            _fachada = fachada
        End Sub

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property EmpCod As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.EmpCod
            Set(value As String)
                ' No guard: Nothing or "" still raises the flag and is sent as EMPCOD.
                _EmpCod = value
                _EmpCodSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property TermCod As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.TermCod
            Set(value As String)
                ' Sent as TERMCOD. CancelarOperacion reads the same field to reach the terminal.
                _TermCod = value
                _TermCodSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property PDVId As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.PDVId
            Set(value As String)
                _PDVId = value
                _PDVIdSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property MultiEmp As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.MultiEmp
            Set(value As Integer)
                ' Sent through SetCampo_Integer as MULTIEMP, with False as the third argument.
                _MultiEmp = value
                _MultiEmpSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property Operacion As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.Operacion
            Set(value As String)
                ' Stored as given, and SeteoOperacion maps it just before sending. A value outside
                ' that table, such as "REFUND", goes to the device as "VENTA".
                _Operacion = value
                _OperacionSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property Medio As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.Medio
            Set(value As String)
                ' MEDIO is also the reply field read into DatosTarjeta.TarjetaMedio and into the
                ' extended reply's TarjetaMedio.
                _Medio = value
                _MedioSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property MonedaISO As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.MonedaISO
            Set(value As String)
                ' Sent as MONEDA. The reply's MONEDA comes back into DatosTransaccion.MonedaISO
                ' unchanged.
                _MonedaISO = value
                _MonedaISOSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property Monto As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.Monto
            Set(value As Double)
                ' Zero and negative amounts are ignored and leave the flag as it was, so setting 0
                ' cannot clear an amount; only NuevaTransaccion resets it. The same holds for
                ' MontoTAP and TicketOriginal, and in Extendida for Cuotas, PlanId and
                ' PlanVentaId.
                If value > 0 Then
                    _Monto = value
                    _MontoSeteado = True
                End If
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property MontoTAP As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.MontoTAP
            Set(value As Double)
                If value > 0 Then
                    ' The same positive-only rule as Monto applies. The amount goes through
                    ' SetCampo_Long with False, because no Modificar flag covers MONTOTAP.
                    _MontoTAP = value
                    _MontoTAPSeteado = True
                End If
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property MontoTAPOculto As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.MontoTAPOculto
            Set(value As Boolean)
                _MontoTAPOculto = value
                ' Sent through SetCampo_Boolean, unlike MULTITRANS and APAGARCTLS, which travel as
                ' text.
                _MontoTAPOcultoSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property MontoPropina As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.MontoPropina
            Set(value As Double)
                ' Unlike Monto, zero and negative values are accepted and sent.
                _MontoPropina = value
                _MontoPropinaSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property MontoCashBack As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.MontoCashBack
            Set(value As Double)
                ' Any value is kept, zero and negatives included, and sent as CASHBACK with
                ' ModificarMontos.
                _MontoCashBack = value
                _MontoCashBackSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property FacturaNro As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.FacturaNro
            Set(value As Double)
                ' Any value is kept, including 0 and negatives, and sent as FACTURA.
                _FacturaNro = value
                _FacturaNroSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property FacturaMonto As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.FacturaMonto
            Set(value As Double)
                _FacturaMonto = value
                _FacturaMontoSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property FacturaMontoGravado As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.FacturaMontoGravado
            Set(value As Double)
                ' Sent as MONTOGRAVADO. The reply returns both MONTOGRAVADO and MONTOGRAVADOTRN.
                _FacturaMontoGravado = value
                _FacturaMontoGravadoSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property FacturaMontoIVA As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.FacturaMontoIVA
            Set(value As Double)
                _FacturaMontoIVA = value
                _FacturaMontoIVASeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property FacturaMontoResguardo As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.FacturaMontoResguardo
            Set(value As Double)
                ' Sent as MONTORESGUARDO with False as the third argument, so ModificarFactura
                ' does not apply to it. MONTOCOMISION below is treated the same way.
                _FacturaMontoResguardo = value
                _FacturaMontoResguardoSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property FacturaMontoComision As Double Implements ITransActAPI_Tarjetas_v400.ITransaccion.FacturaMontoComision
            Set(value As Double)
                _FacturaMontoComision = value
                _FacturaMontoComisionSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property FacturaConsumidorFinal As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.FacturaConsumidorFinal
            Set(value As Boolean)
                ' Sent through SetCampo_Boolean as CONSUMIDORFINAL, with ModificarFactura as its
                ' third argument.
                _FacturaConsumidorFinal = value
                _FacturaConsumidorFinalSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property TarjetaId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.TarjetaId
            Set(value As Integer)
                ' Any value, zero included, raises the flag.
                _TarjetaId = value
                _TarjetaIdSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property NroVale As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.NroVale
            Set(value As String)
                _NroVale = value
                _NroValeSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property TarjetaTipo As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.TarjetaTipo
            Set(value As String)
                ' Sent as TIPOTARJETA, while replies carry the type as TARJETATIPO.
                _TarjetaTipo = value
                _TarjetaTipoSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property TarjetaAlimentacion As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.TarjetaAlimentacion
            Set(value As Boolean)
                _TarjetaAlimentacion = value
                _TarjetaAlimentacionSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property EmisorId As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.EmisorId
            Set(value As Integer)
                ' Any value raises the flag and is sent as EMISORID, the same name the reply uses.
                _EmisorId = value
                _EmisorIdSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property TicketOriginal As Integer Implements ITransActAPI_Tarjetas_v400.ITransaccion.TicketOriginal
            Set(value As Integer)
                If value > 0 Then
                    _TicketOriginal = value
                    _TicketOriginalSeteado = True
                End If
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property T3NroDocOriginal As String Implements ITransActAPI_Tarjetas_v400.ITransaccion.T3NroDocOriginal
            Set(value As String)
                ' Nothing or an empty string is ignored and the previous value stays until
                ' LimpiarTransaccion resets it.
                If Not String.IsNullOrEmpty(value) Then
                    _T3NroDocOriginal = value
                    _T3NroDocOriginalSeteado = True
                End If
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property MultiTransaccion As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.MultiTransaccion
            Set(value As Boolean)
                _MultiTransaccion = value
                _MultiTransaccionSeteado = True
            End Set
        End Property
        '   ITransActAPI_Tarjetas_v400.ITransaccion
        Public WriteOnly Property ApagarCtls As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.ApagarCtls
            Set(value As Boolean)
                _ApagarCtls = value
                _ApagarCtlsSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ITransaccion.DispositivoReiniciar
        Public Function DispositivoReiniciar() As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.DispositivoReiniciar
            ' Restarts the device and returns the core's Boolean. Respuesta is reset beforehand to
            ' a failure shape (Aprobada False, code "TS", empty message) and is not filled on
            ' success, so only the return value shows success. On an exception the message goes
            ' into Respuesta and False is returned. It waits the minimum interval but does not
            ' stamp the time afterwards.
            Dim objCore As ITarjetas = Nothing
            Try
                ' Runs before the wait, so Respuesta already shows the failure shape while the
                ' method is still blocked on the interval.
                LimpiarRespuestaByException()
                _fachada.EsperarIntervaloMinimoEntreLlamadas()
                ' No handlers are attached to this core object. No progress events reach
                ' ReporteDeAvance during the restart, and an Esc press reported by the core cannot
                ' start CancelarOperacion.
                objCore = New WelmeVo.API.NET.Core.Tarjetas()
                ' SeteoOperacion is not called, so OPERACION goes out as _Operacion stands now.
                ' That is the caller's raw text if no earlier command normalized it, or the long
                ' form if one did.
                SetearTransaccion(objCore)
                ' A False from the core is returned without touching Respuesta, which keeps code
                ' "TS" and an empty message.
                Return objCore.DispositivoReiniciar()
            Catch ex As Exception
                ' Only an exception gets here. Its innermost message, in capitals, replaces the
                ' empty message written at the start.
                CargarRespuestaByException(ex)
                Return False
            End Try

        End Function

        '   ITransActAPI_Tarjetas_v400.ITransaccion.DispositivoEstado
        Public Function DispositivoEstado() As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.DispositivoEstado
            ' Same pattern as DispositivoReiniciar. Only the return value reports the result, and
            ' Respuesta keeps the reset failure shape on success. The time is not stamped, so the
            ' next command measures its gap from the previous stamped command.
            Dim objCore As ITarjetas = Nothing
            Try
                ' Same early reset as in DispositivoReiniciar, done before the wait.
                LimpiarRespuestaByException()
                _fachada.EsperarIntervaloMinimoEntreLlamadas()
                ' As with the restart, no event handlers are attached, so the status query gives
                ' no progress reports and no Esc handling.
                objCore = New WelmeVo.API.NET.Core.Tarjetas()
                ' Sends _Operacion without normalizing it, exactly as DispositivoReiniciar does.
                SetearTransaccion(objCore)
                Return objCore.DispositivoEstado()
            Catch ex As Exception
                CargarRespuestaByException(ex)
                Return False
            End Try
        End Function

        '   ITransActAPI_Tarjetas_v400.ITransaccion.NuevaTransaccion
        Public Sub NuevaTransaccion() Implements ITransActAPI_Tarjetas_v400.ITransaccion.NuevaTransaccion
            ' The only way to clear the processed and confirmed marks, so it must be called before
            ' each new operation on the same object. It does not talk to the device, does not wait
            ' the interval and does not stamp the time.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVOCADA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.NuevaTransaccion")
            _Procesada = False
            _Confirmada = False
            ' Afterwards Respuesta is a plain empty object: Aprobada False and CodRespuesta
            ' Nothing. LimpiarRespuestaByException, by contrast, writes "TS" into the code.
            LimpiarTransaccion()
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.NuevaTransaccion")
        End Sub

        '   ITransActAPI_Tarjetas_v400.ITransaccion.CargarDatosTarjeta
        Public Function CargarDatosTarjeta() As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.CargarDatosTarjeta
            ' Reads the card before processing and fills DatosTarjeta. It sets neither _Procesada
            ' nor _Confirmada, so it can be repeated until the transaction is processed or
            ' confirmed; after that it refuses until NuevaTransaccion. It returns True only when
            ' both the device call and the read-back succeed.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVOCADA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.CargarDatosTarjeta")
            Dim objCore As ITarjetas = Nothing
            Try
                ' The guard throws a plain Exception inside the Try, so it lands in the general
                ' Catch with code "TS". Nothing is sent to the device.
                If _Procesada Or _Confirmada Then Throw New Exception("Ya se habia invocado el metodo CargarDatosTarjeta, debe crear una NuevaTransaccion".ToUpper)
                ' The wait comes after the guard, so a refused call returns without blocking.
                _fachada.EsperarIntervaloMinimoEntreLlamadas()
                objCore = New WelmeVo.API.NET.Core.Tarjetas()
                ' Progress messages are raised again as this object's ReporteDeAvance. An Esc
                ' press reported by the core calls CancelarOperacion, which goes through a
                ' separate TransActOperaciones object.
                AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                AddHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                ' Normalizes _Operacion before it is sent, so a card read with Operacion "DEV"
                ' sends "DEVOLUCION".
                SeteoOperacion()
                SetearTransaccion(objCore)
                ' Returns nothing. The card data is read back from this same core object in the
                ' next step.
                objCore.CargarDatosTarjeta()
                ' On success Respuesta is left as it was before this call and may still hold an
                ' earlier error. Callers read DatosTarjeta after a True return, not Respuesta.
                CargarRespCargarDatosTarjeta(objCore)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.CargarDatosTarjeta True")
                Return True
            Catch ex As TransactApiException
                ' Keeps the core's own code in Respuesta.CodRespuesta instead of the fixed "TS".
                CargarRespuestaByTransactApiException(ex)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.CargarDatosTarjeta False")
                Return False
            Catch ex As Exception
                ' Any other failure, the guard included, gets code "TS" and the innermost message
                ' in capitals.
                CargarRespuestaByException(ex)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.CargarDatosTarjeta False")
                Return False
            Finally
                ' Handlers are detached whatever the outcome, so events from this core object stop
                ' reaching this instance once the call ends. The IsNot Nothing check covers the
                ' guard that throws before objCore exists; the time is stamped even then.
                If objCore IsNot Nothing Then
                    RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                    RemoveHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                End If
                _fachada.ActualizarTmstUltimaLlamada()
            End Try
        End Function

        '   ITransActAPI_Tarjetas_v400.ITransaccion.ProcesarTransaccion
        Public Sub ProcesarTransaccion() Implements ITransActAPI_Tarjetas_v400.ITransaccion.ProcesarTransaccion
            ' Runs the transaction on the device. It returns nothing: the outcome, approved or
            ' not, and any error text are read from Respuesta afterwards. Errors never escape,
            ' because the inner Catch turns them into a Respuesta with Aprobada False and code
            ' "TS".
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVOCADA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.ProcesarTransaccion")
            Dim objCore As ITarjetas = Nothing
            ' The outer Try exists only for its Finally. The inner Try turns every error into
            ' Respuesta, so nothing propagates to the caller.
            Try

                Try
                    ' A repeated call is rejected as an error response, not as an exception.
                    ' Nothing is sent to the device, but Finally still stamps the time, so the
                    ' next command waits the full interval.
                    If _Procesada Then Throw New Exception("Ya se habia invocado el metodo ProcesarTransaccion, debe crear una NuevaTransaccion".ToUpper)
                    ' As in CargarDatosTarjeta, the wait follows the guard, so a refused repeat
                    ' does not block before it fails.
                    _fachada.EsperarIntervaloMinimoEntreLlamadas()
                    objCore = New WelmeVo.API.NET.Core.Tarjetas()

                    ' Progress messages are relayed while the device works. An Esc press reported
                    ' by the core starts CancelarOperacion from inside this call, through the
                    ' handler on the next line.
                    AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                    AddHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                    ' SeteoOperacion must run before SetearTransaccion, which sends the normalized
                    ' _Operacion.
                    SeteoOperacion()
                    ' Sends the configuration, the transaction fields with the Operacion just
                    ' normalized, and the extended fields.
                    SetearTransaccion(objCore)
                    ' The device run. The reply stays in the core object's fields until
                    ' CargarRespTransaccion reads it.
                    objCore.ProcesarTransaccion()
                    CargarRespTransaccion(objCore)

                    ' Set only after the reply has been loaded. A failed or thrown processing
                    ' leaves the transaction open for another ProcesarTransaccion without
                    ' NuevaTransaccion. A declined transaction still counts as processed, because
                    ' Aprobada is not checked here.
                    _Procesada = True

                Catch ex As Exception
                    ' Also catches TransactApiException. Here its own code is replaced by "TS",
                    ' unlike in CargarDatosTarjeta, which keeps it.
                    CargarRespuestaByException(ex)
                End Try

            Finally
                If objCore IsNot Nothing Then
                    RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                    RemoveHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                End If
                _fachada.ActualizarTmstUltimaLlamada()
            End Try

            ' Written after Finally on every path, since no path in this Sub returns early.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.ProcesarTransaccion ")
        End Sub

        '   ITransActAPI_Tarjetas_v400.ITransaccion.ConfirmarTransaccion
        Public Function ConfirmarTransaccion(ByVal TransaccionId As Double) As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.ConfirmarTransaccion
            ' Confirms the transaction with the given id. Unlike the other commands, its device
            ' call does not wait the minimum interval and does not stamp the time; it only pauses
            ' 100 ms first. It does not check _Procesada, so any id can be confirmed. It only
            ' refuses a second confirmation on this object until NuevaTransaccion.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVOCADA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.ConfirmarTransaccion")
            ' Declared outside the Try so Finally can see it. It stays Nothing when the guard
            ' throws.
            Dim objCore As ITarjetas = Nothing
            Try
                ' This guard throws inside the outer Try, so the exception never leaves the
                ' method. The caller gets False and the message in Respuesta.MsgRespuesta.
                If _Confirmada Then Throw New Exception("Ya se habia invocado el metodo ConfirmarTransaccion, debe crear una NuevaTransaccion".ToUpper)
                Try
                    ' Built without calling EsperarIntervaloMinimoEntreLlamadas, so the
                    ' confirmation can go out well within 2 s of the processing stamp.
                    objCore = New WelmeVo.API.NET.Core.Tarjetas()
                    ' Only progress is relayed. No Esc handler is attached, so an Esc press
                    ' reported during confirmation does not start CancelarOperacion.
                    AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                    ' Normalizes _Operacion, so the confirmation carries the same long form that
                    ' processing sent.
                    SeteoOperacion()
                    ' Sends the full set of transaction fields again, extended ones included,
                    ' along with the id passed in the next call.
                    SetearTransaccion(objCore)
                    System.Threading.Thread.Sleep(100)
                    ' The id comes from the argument, not from Respuesta.TransaccionId, so the
                    ' caller decides which transaction is confirmed.
                    objCore.ConfirmarTransaccion(TransaccionId)
                Catch ex As Exception
                    ' Only a failed device confirmation gets here. If the follow-up query reports
                    ' the transaction confirmed, the error is dropped and the method marks the
                    ' transaction confirmed and returns True. If the query says it is not
                    ' confirmed, or never gets an answer, the original confirmation error is
                    ' rethrown and ends up in Respuesta. Example: the device call times out, the
                    ' first query fails, and the second answers CONFIRMADA True;
                    ' ConfirmarTransaccion then returns True.
                    If Not IntentoConsultarConfirmacionTransaccion(TransaccionId) Then
                        ' Throw ex sends on the same exception object, so its message and any
                        ' inner exception reach the outer Catch unchanged. That Catch reads only
                        ' GetBaseException.Message.
                        Throw ex
                    End If
                End Try

                ' Set only after success, whether the success came from the device call or from
                ' the follow-up query. A failed confirmation can therefore be tried again on the
                ' same transaction.
                _Confirmada = True
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.ConfirmarTransaccion True")
                Return True
            Catch ex As Exception
                ' Reached by the guard, by the rethrown confirmation error, and by failures while
                ' building or filling the core object. All of them get code "TS".
                CargarRespuestaByException(ex)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.ConfirmarTransaccion False")
                Return False
            Finally
                ' There is no ActualizarTmstUltimaLlamada here. The last stamp is the one written
                ' by processing or by a follow-up query, if one ran.
                If objCore IsNot Nothing Then
                    RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                End If
            End Try

        End Function

        ''' <summary>
        ''' Asks the device up to three times whether TransaccionId is confirmed. Only a failed
        ''' query is retried; the first real answer, confirmed or not, is returned at once. After
        ''' each failed query it sleeps 3000 ms, the last one included, so three failures cost about
        ''' 9 s of pauses plus device time. The 3000 ms pause is longer than the 2000 ms minimum, so
        ''' the second and third queries do not wait again. When all three fail, the last query
        ''' error is loaded into Respuesta, but the caller then rethrows its own error, which
        ''' replaces it.
        ''' </summary>
        Private Function IntentoConsultarConfirmacionTransaccion(ByVal TransaccionId As Double) As Boolean
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("Ingresa a ITransActAPI_Tarjetas_v400.ITransaccion.IntentoConsultarConfirmacionTransaccion ")
            ' Holds the last query's error so it can be loaded into Respuesta after the loop.
            Dim excepResult As Exception = Nothing
            Dim i As Integer = 1
            ' At most three query attempts, with i counting from 1.
            Do While i <= 3
                ' Cleared at the start of each pass, so after the loop it holds only the third
                ' attempt's error.
                excepResult = Nothing
                ' In VB, a Dim without an initializer inside a loop keeps its value between
                ' passes. That does not matter here, because the value is read only on the pass
                ' where the query succeeded and set it.
                Dim EstaConfirmada As Boolean
                ' True means the device answered. That answer, confirmed or not, is final, and no
                ' further attempt is made.
                If ConsultarConfirmacionTransaccion(TransaccionId, EstaConfirmada, excepResult) Then
                    WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("Retorna de ITransActAPI_Tarjetas_v400.ITransaccion.IntentoConsultarConfirmacionTransaccion ")
                    ' Returns the device's answer. False here means the device answered "not
                    ' confirmed", and ConfirmarTransaccion then rethrows its own error.
                    Return EstaConfirmada
                End If
                i = i + 1
                ' Runs after the third failure too, before the loop test ends the loop, which adds
                ' a last 3 s pause with no query after it.
                System.Threading.Thread.Sleep(3000)
            Loop
            ' Always set after three failures, since each failed query fills Excep through its
            ' ByRef argument.
            If Not IsNothing(excepResult) Then
                CargarRespuestaByException(excepResult)
            End If
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("Retorna de ITransActAPI_Tarjetas_v400.ITransaccion.IntentoConsultarConfirmacionTransaccion ")
            ' False lets the caller rethrow the original confirmation error.
            Return False
        End Function

        ''' <summary>
        ''' Runs one confirmation query. It returns True when the device answered, with the answer
        ''' in EstaConfirmada. It returns False when the device did not answer and hands the error
        ''' back through Excep. Unlike the outer confirmation, it waits the minimum interval and
        ''' stamps the time in Finally. It sends the current transaction fields, with Operacion
        ''' normalized, together with the id.
        ''' </summary>
        Private Function ConsultarConfirmacionTransaccion(ByVal TransaccionId As Double, ByRef EstaConfirmada As Boolean, ByRef Excep As Exception) As Boolean
            Dim objCore As ITarjetas = Nothing
            Try

                ' The core object is built before the wait, as in LeerTarjeta. Nothing is sent
                ' until SetearTransaccion runs.
                objCore = New WelmeVo.API.NET.Core.Tarjetas()
                AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                ' For the first query, the gap is measured from the processing stamp, because the
                ' failed confirmation did not write one.
                _fachada.EsperarIntervaloMinimoEntreLlamadas()
                ' Keeps OPERACION in the same long form the confirmation used.
                SeteoOperacion()
                SetearTransaccion(objCore)
                objCore.ConsultarConfirmacionTransaccion(TransaccionId)
                ' The answer is read from the CONFIRMADA field of the same core object, after the
                ' query has run.
                EstaConfirmada = CType(objCore, ICampos).GetCampo_Boolean("CONFIRMADA")
                ' Reached only when both the query and the field read succeeded.
                Return True
            Catch ex As Exception
                ' ByRef, so the caller's variable receives this error object.
                Excep = ex
                Return False
            Finally
                RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                ' Stamped after every query, successful or not.
                _fachada.ActualizarTmstUltimaLlamada()
            End Try

        End Function

        '   ITransActAPI_Tarjetas_v400.ITransaccion.ReversarTransaccion
        Public Function ReversarTransaccion(ByVal TransaccionId As Double) As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.ReversarTransaccion
            ' Reverses the transaction with the given id, trying the device up to three times. The
            ' minimum interval is waited once, before the first attempt. After each failed attempt
            ' it sleeps 3000 ms, which also carries the next attempt past the 2 s gap. The first
            ' attempt that does not throw returns True at once. After three failures the last
            ' error is rethrown to the outer Catch and loaded into Respuesta, and the method
            ' returns False. The worst case is about 9 s of pauses plus three device calls. It
            ' neither checks nor changes _Procesada or _Confirmada.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVICADA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.ReversarTransaccion")
            Dim objCore As ITarjetas = Nothing
            ' Declared outside the loop so the last attempt's error survives it. The outer Catch
            ' uses the name ex1 because ex is already taken.
            Dim ex As Exception = Nothing
            Try
                _fachada.EsperarIntervaloMinimoEntreLlamadas()
                Dim i As Integer = 1
                Do While i <= 3
                    Try
                        ' Cleared at the start of each attempt, so after the loop it holds only
                        ' the third failure.
                        ex = Nothing
                        ' Each attempt uses a fresh core object, so no field state from a failed
                        ' attempt carries over. Every attempt sends the configuration and the
                        ' current transaction fields again.
                        objCore = New WelmeVo.API.NET.Core.Tarjetas()

                        ' Only progress is relayed. No Esc handler is attached during a reversal.
                        AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                        ' Normalizes _Operacion before each attempt. After the first attempt the
                        ' value is already the long form and maps to itself.
                        SeteoOperacion()
                        SetearTransaccion(objCore)

                        ' A short pause before each device call, on top of the 3000 ms sleep after
                        ' a failure.
                        System.Threading.Thread.Sleep(100)
                        ' The id comes from the argument, so any transaction can be reversed
                        ' through this object, not just the one it processed.
                        objCore.ReversarTransaccion(TransaccionId)
                        WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.ReversarTransaccion True")
                        ' Returning from inside the Try still runs Finally, so the handler is
                        ' detached and the time stamped.
                        Return True
                    Catch e As Exception
                        ' Keeps the error for the rethrow after the loop.
                        ex = e
                        ' The count advances only on failure. Success leaves the loop through
                        ' Return.
                        i = i + 1
                        ' Sleeps after the third failure as well, before the loop test ends the
                        ' loop.
                        Threading.Thread.Sleep(3000)
                    End Try

                Loop

                ' After three failures, ex holds the error of the last attempt. It is rethrown so
                ' that the outer Catch loads that message into Respuesta.
                If Not IsNothing(ex) Then Throw ex

                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.ReversarTransaccion False")
                Return False

            Catch ex1 As Exception
                ' Loads the last attempt's innermost message, in capitals, with code "TS".
                CargarRespuestaByException(ex1)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.ReversarTransaccion False")
                Return False
            Finally
                RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                ' Stamped after success and after failure alike.
                _fachada.ActualizarTmstUltimaLlamada()
            End Try
        End Function

        '   ITransActAPI_Tarjetas_v400.ITransaccion.CancelarOperacion
        Public Sub CancelarOperacion() Implements ITransActAPI_Tarjetas_v400.ITransaccion.CancelarOperacion
            ' Asks the device to cancel the operation in progress through a separate
            ' TransActOperaciones object. That object is built from the current configuration and
            ' from the EmpCod, TermCod and PDVId set on this transaction, so those must be set for
            ' the cancel to reach the same terminal. It does not wait the interval or stamp the
            ' time, so it runs at once even while another command is busy. All errors are
            ' swallowed, and the caller gets no sign of whether the cancel reached the device.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVOCADA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.CancelarOperacion")
            Try

                ' Settings are read at the moment of the cancel. They match what the running
                ' command sent unless Configuracion changed in between.
                Dim POSTipo As Integer = _cfg.POSTipo
                Dim POSTipoCnx As Integer = _cfg.POSTipoCnx
                ' Read from the field without checking _EmpCodSeteado. It is Nothing before the
                ' first NuevaTransaccion and "" after one if it was never set again. TermCod and
                ' PDVId below behave the same way.
                Dim EmpCod As String = _EmpCod
                Dim TermCod As String = _TermCod
                Dim PDVId As String = _PDVId
                Dim POSDireccionIP As String = _cfg.POSDireccionIP
                Dim POSPuerto As Integer = _cfg.POSPuerto
                Dim POSSegsTimeout As Integer = _cfg.POSSegsTimeout
                Dim ModoEmulacion As Boolean = _cfg.ModoEmulacion
                ' PermiteCancelar is also sent as PERMITECANCELAR with every command by
                ' SetearConfig. Here it is the last argument to TransActOperaciones.
                Dim GUIPermiteCancelar As Integer = _cfg.GUI.PermiteCancelar
                ' Takes the assembly's FileVersion text, trims its ends and turns commas into
                ' dots. Inner spaces stay, so "1, 2, 3, 4" becomes "1. 2. 3. 4". This differs from
                ' VersionLibreria, which builds a digit string for APIVER.
                Dim VersionCodigo As String = Trim(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion).Replace(",", ".")

                ' Every argument is a local copied just above, so the cancel uses the values as
                ' they stood at this moment.
                Dim objOp As New TransActOperaciones(VersionCodigo, POSTipo, POSTipoCnx, EmpCod, TermCod, PDVId, POSDireccionIP, POSPuerto, POSSegsTimeout, ModoEmulacion, GUIPermiteCancelar)
                objOp.CancelarOperacion()
            Catch ex As Exception
            End Try

            ' Logged on every path, since the Catch above swallows all errors.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ITransaccion.CancelarOperacion")
        End Sub

        ''' <summary>
        ''' Assigns a PIN through GestionarPinRSA and loads the reply into Respuesta the same way as
        ''' a processed transaction. It returns True from inside the Try, and Finally still detaches
        ''' the handlers and stamps the time. It returns False only when an error was caught and
        ''' loaded into Respuesta. It ignores _Procesada and _Confirmada and does not set them.
        ''' </summary>
        Public Function AsignarPin() As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.AsignarPin
            Dim objCore As ITarjetas = Nothing

            Try

                Try
                    ' Waits like the other commands before the core object is built.
                    _fachada.EsperarIntervaloMinimoEntreLlamadas()
                    objCore = New WelmeVo.API.NET.Core.Tarjetas()

                    ' An Esc press during PIN entry starts CancelarOperacion, as in
                    ' ProcesarTransaccion.
                    AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                    AddHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                    SetearTransaccion(objCore)
                    ' Must stay after SetearTransaccion. Both write the OPERACION field and the
                    ' later write wins, so swapping them would send the caller's Operacion instead
                    ' of "ASIGNACION". _Operacion is not normalized here, because whatever
                    ' SetearTransaccion sends for it is overwritten.
                    SetearPinRSAOperacionAsignacion(objCore)

                    ' Assignment and change use the same core entry point. Only the OPERACION
                    ' value written just before tells them apart.
                    objCore.GestionarPinRSA()
                    ' Loads the reply with the transaction loader, so a PIN reply is read through
                    ' TRNID, APROBADA, DISVOUCHER and the other transaction fields.
                    CargarRespTransaccion(objCore)
                    Return True

                Catch ex As Exception
                    ' Code "TS" and the innermost message in capitals. Execution then leaves
                    ' through Finally to the Return False below.
                    CargarRespuestaByException(ex)
                End Try

            Finally
                ' Runs after a successful Return as well as after an error.
                RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                RemoveHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                _fachada.ActualizarTmstUltimaLlamada()
            End Try

            ' Reached only when the Catch above ran.
            Return False

        End Function

        ''' <summary>
        ''' Same flow as AsignarPin, but with OPERACION "CAMBIO". It returns True only when both the
        ''' device call and the loading of the reply succeed.
        ''' </summary>
        Public Function CambiarPin() As Boolean Implements ITransActAPI_Tarjetas_v400.ITransaccion.CambiarPin
            Dim objCore As ITarjetas = Nothing

            Try

                Try
                    ' Same sequence as AsignarPin: wait, build the core object, attach handlers,
                    ' send fields, overwrite OPERACION, call, then load the reply.
                    _fachada.EsperarIntervaloMinimoEntreLlamadas()
                    objCore = New WelmeVo.API.NET.Core.Tarjetas()

                    AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                    AddHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                    SetearTransaccion(objCore)
                    ' Same ordering rule as in AsignarPin. This write of "CAMBIO" must follow
                    ' SetearTransaccion so that it replaces any OPERACION sent there.
                    SetearPinRSAOperacionCambio(objCore)

                    ' Same entry point as AsignarPin. The "CAMBIO" written above selects the
                    ' change.
                    objCore.GestionarPinRSA()
                    CargarRespTransaccion(objCore)
                    Return True

                Catch ex As Exception
                    CargarRespuestaByException(ex)
                End Try

            Finally
                RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                RemoveHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                _fachada.ActualizarTmstUltimaLlamada()
            End Try

            ' Reached only after an error was loaded into Respuesta.
            Return False

        End Function


        ''' <summary>
        ''' Normalizes _Operacion in place before it is sent. The short and long forms map to one
        ''' long form: "DEV" to "DEVOLUCION", "CON" to "CONSULTASALDO", "DEP" to "DEPOSITO", "RET"
        ''' to "RETIRO", "ANU" to "ANULACION", and "CAMBIOPIN" or "ASIGNACIONPIN" to "PIN". Every
        ''' other value becomes "VENTA", including an empty string. Each result maps to itself, so running it again on every command
        ''' leaves the value unchanged. When Operacion was never set nothing happens, and no
        ''' OPERACION field is sent.
        ''' </summary>
        Private Sub SeteoOperacion()
            ' When the flag is False, _Operacion is Nothing or "" and is never sent, so no mapping
            ' is needed.
            If _OperacionSeteado Then
                ' Cases are checked top to bottom and the first match wins. Each long form is
                ' listed with its short form, so both map to the same result.
                Select Case _Operacion
                    Case "DEVOLUCION", "DEV"
                        _Operacion = "DEVOLUCION"
                    Case "CONSULTASALDO", "CON"
                        _Operacion = "CONSULTASALDO"
                    Case "DEPOSITO", "DEP"
                        _Operacion = "DEPOSITO"
                    Case "RETIRO", "RET"
                        _Operacion = "RETIRO"
                    Case "ANULACION", "ANU"
                        _Operacion = "ANULACION"
                    ' "PIN" is kept, and both longer PIN spellings collapse into it. AsignarPin
                    ' and CambiarPin do not depend on this, since they write OPERACION themselves
                    ' after SetearTransaccion.
                    Case "PIN", "CAMBIOPIN", "ASIGNACIONPIN"
                        _Operacion = "PIN"
                    Case Else
                        ' Nothing also lands here. VB compares Nothing as "", and "" matches no
                        ' case, so an Operacion set to Nothing is sent as "VENTA".
                        _Operacion = "VENTA"
                End Select
            End If

        End Sub

        Private Sub SetearPinRSAOperacionAsignacion(objCore As WelmeVo.API.NET.Core.ICampos)
            ' The third argument is False, so no Modificar switch applies to a PIN operation.
            objCore.SetCampo_String("OPERACION", "ASIGNACION", False)
        End Sub

        Private Sub SetearPinRSAOperacionCambio(objCore As WelmeVo.API.NET.Core.ICampos)
            ' Same as the assignment variant, with "CAMBIO".
            objCore.SetCampo_String("OPERACION", "CAMBIO", False)
        End Sub

        ''' <summary>
        ''' Writes the configuration first, then every transaction field whose Seteado flag is set,
        ''' then the extended fields. Fields that were never set are not written at all, so the core
        ''' keeps its own defaults for them. The third argument carries the matching Modificar flag
        ''' (Moneda, Montos, Factura, Cuotas, DecretoLey, Plan, Tarjeta); fields that have no such
        ''' flag pass False. A Modificar value is used even when its own Seteado flag is False, and
        ''' in that case it is False.
        ''' </summary>
        Private Sub SetearTransaccion(objCore As ICampos)
            ' Configuration goes first and is written on every command, so a settings change
            ' between commands reaches the next command with no other call.
            _cfg.SetearConfig(objCore)
            ' Booleans go through the String setter here, so VB turns them into "True" or "False".
            ' MULTITRANS and APAGARCTLS below send "TRUE" or "FALSE" instead, through
            ' ToString.ToUpper. Keep each field in the form it has now.
            If _ModificarCuotasSeteado Then objCore.SetCampo_String("MODIFICARCUOTAS", _ModificarCuotas, False)
            ' Like every Modificar field, sent whenever its flag is raised, even when the value is
            ' False.
            If _ModificarDecretoLeySeteado Then objCore.SetCampo_String("MODIFICARDECRETOLEY", _ModificarDecretoLey, False)
            If _ModificarFacturaSeteado Then objCore.SetCampo_String("MODIFICARFACTURA", _ModificarFactura, False)
            If _ModificarMonedaSeteado Then objCore.SetCampo_String("MODIFICARMONEDA", _ModificarMoneda, False)
            If _ModificarMontosSeteado Then objCore.SetCampo_String("MODIFICARMONTOS", _ModificarMontos, False)
            If _ModificarPlanSeteado Then objCore.SetCampo_String("MODIFICARPLAN", _ModificarPlan, False)
            If _ModificarTarjetaSeteado Then objCore.SetCampo_String("MODIFICARTARJETA", _ModificarTarjeta, False)
            If _ModificarTipoCuentaSeteado Then objCore.SetCampo_String("MODIFICARTIPOCUENTA", _ModificarTipoCuenta, False)
            ' Sent only when set. CancelarOperacion uses the same value whether or not it was set.
            If _EmpCodSeteado Then objCore.SetCampo_String("EMPCOD", _EmpCod, False)
            If _TermCodSeteado Then objCore.SetCampo_String("TERMCOD", _TermCod, False)
            If _PDVIdSeteado Then objCore.SetCampo_String("PDVID", _PDVId, False)
            ' Goes through SetCampo_Integer, unlike EMPCOD and TERMCOD, which are text.
            If _MultiEmpSeteado Then objCore.SetCampo_Integer("MULTIEMP", _MultiEmp, False)
            ' Carries the normalized form only when SeteoOperacion ran first.
            ' DispositivoReiniciar, DispositivoEstado, AsignarPin and CambiarPin call this method
            ' without it.
            If _OperacionSeteado Then objCore.SetCampo_String("OPERACION", _Operacion, False)
            ' MEDIO is sent as text with False.
            If _MedioSeteado Then objCore.SetCampo_String("MEDIO", _Medio, False)
            ' MONEDA is the only field that takes ModificarMoneda.
            If _MonedaISOSeteado Then objCore.SetCampo_String("MONEDA", _MonedaISO, _ModificarMoneda)
            ' Amounts are held as Double but written through SetCampo_Long, so a fractional amount
            ' is rounded by VB with halves going to even: 10.5 is sent as 10 and 11.5 as 12.
            ' MONTO, PROPINA and CASHBACK all take the ModificarMontos flag.
            If _MontoSeteado Then objCore.SetCampo_Long("MONTO", _Monto, _ModificarMontos)
            ' MONTOTAP passes False, so ModificarMontos does not apply to it.
            If _MontoTAPSeteado Then objCore.SetCampo_Long("MONTOTAP", _MontoTAP, False)
            ' Boolean setter with False, so this value is not sent as text.
            If _MontoTAPOcultoSeteado Then objCore.SetCampo_Boolean("MONTOTAPOCULTO", _MontoTAPOculto, False)
            If _MontoPropinaSeteado Then objCore.SetCampo_Long("PROPINA", _MontoPropina, _ModificarMontos)
            If _MontoCashBackSeteado Then objCore.SetCampo_Long("CASHBACK", _MontoCashBack, _ModificarMontos)
            ' FACTURA is an invoice number, yet it goes through SetCampo_Long like the amounts, so
            ' a fractional number is rounded.
            If _FacturaNroSeteado Then objCore.SetCampo_Long("FACTURA", _FacturaNro, _ModificarFactura)
            If _FacturaMontoSeteado Then objCore.SetCampo_Long("MONTOFACTURA", _FacturaMonto, _ModificarFactura)
            If _FacturaMontoGravadoSeteado Then objCore.SetCampo_Long("MONTOGRAVADO", _FacturaMontoGravado, _ModificarFactura)
            If _FacturaMontoIVASeteado Then objCore.SetCampo_Long("MONTOIVA", _FacturaMontoIVA, _ModificarFactura)
            ' These two invoice amounts pass False, so ModificarFactura does not reach them.
            If _FacturaMontoResguardoSeteado Then objCore.SetCampo_Long("MONTORESGUARDO", _FacturaMontoResguardo, False)
            If _FacturaMontoComisionSeteado Then objCore.SetCampo_Long("MONTOCOMISION", _FacturaMontoComision, False)
            If _FacturaConsumidorFinalSeteado Then objCore.SetCampo_Boolean("CONSUMIDORFINAL", _FacturaConsumidorFinal, _ModificarFactura)
            ' TarjetaId is sent as the ADQID field. The reply reads ADQID back into
            ' Respuesta.TarjetaId.
            If _TarjetaIdSeteado Then objCore.SetCampo_Integer("ADQID", _TarjetaId, False)
            ' NROVALE is sent as text with False.
            If _NroValeSeteado Then objCore.SetCampo_String("NROVALE", _NroVale, False)
            ' Sent as TIPOTARJETA. Replies carry the type as TARJETATIPO, a different name.
            If _TarjetaTipoSeteado Then objCore.SetCampo_String("TIPOTARJETA", _TarjetaTipo, False)
            ' A Boolean sent through the Integer setter becomes -1 for True and 0 for False under
            ' VB conversion rules, not 1.
            If _TarjetaAlimentacionSeteado Then objCore.SetCampo_Integer("TARJETAALIMENTACION", _TarjetaAlimentacion, False)
            ' EMISORID, the same name in both directions.
            If _EmisorIdSeteado Then objCore.SetCampo_Integer("EMISORID", _EmisorId, False)
            ' An Integer that the setter allows only when positive.
            If _TicketOriginalSeteado Then objCore.SetCampo_Integer("TICKETORIGINAL", _TicketOriginal, False)
            ' T3NRODOCORIGINAL is sent only after a non-empty value was set.
            If _T3NroDocOriginalSeteado Then objCore.SetCampo_String("T3NRODOCORIGINAL", _T3NroDocOriginal, False)
            If _MultiTransaccionSeteado Then objCore.SetCampo_String("MULTITRANS", _MultiTransaccion.ToString.ToUpper, False)
            If _ApagarCtlsSeteado Then objCore.SetCampo_String("APAGARCTLS", _ApagarCtls.ToString.ToUpper, False)
            ' Extendida is declared through the interface but always holds a
            ' TarjetasTransaccionExtendida, set in the constructor and in LimpiarTransaccion. This
            ' call converts it to that class, so assigning any other implementation would fail
            ' here.
            SetearTransaccionExtendida(Extendida, objCore)
        End Sub

        ''' <summary>
        ''' Follows the same rule as the main fields: only values whose Seteado flag is set are
        ''' sent. CONTROL, CVC, DOCIDENTIDAD, PAN, TITULAR, VENCIMIENTO, TIPOCUENTA and
        ''' TARJMEDIOLECTURA all take the ModificarTarjeta flag, and T3NRODOC takes
        ''' ModificarFactura.
        ''' </summary>
        Private Sub SetearTransaccionExtendida(objExt As TarjetasTransaccionExtendida, objCore As ICampos)

            ' CUOTAS takes ModificarCuotas, which lives on the transaction, not on Extendida.
            If objExt._CuotasSeteado Then objCore.SetCampo_Integer("CUOTAS", objExt._Cuotas, _ModificarCuotas)
            ' CuotasObligarIngreso has no Seteado flag. It is sent as 1 only when True; a False
            ' value is never sent, so it cannot switch off a value the core already holds.
            If objExt._CuotasObligarIngreso Then objCore.SetCampo_Integer("CUOTASOBLIGARINGRESO", 1, False)
            ' DECRETOLEY carries whatever id was set, zero included.
            If objExt._DecretoLeyIdSeteado Then objCore.SetCampo_Integer("DECRETOLEY", objExt._DecretoLeyId, _ModificarDecretoLey)
            ' PlanId goes out as PLANVTA, and the reply brings the plan id back as PLAN.
            If objExt._PlanIdSeteado Then objCore.SetCampo_Integer("PLANVTA", objExt._PlanId, _ModificarPlan)
            ' PlanVentaId goes out as PLANVTAID, the same name the reply uses.
            If objExt._PlanVentaIdSeteado Then objCore.SetCampo_Integer("PLANVTAID", objExt._PlanVentaId, False)
            If objExt._TarjetaControlSeteado Then objCore.SetCampo_String("CONTROL", objExt._TarjetaControl, _ModificarTarjeta)
            If objExt._TarjetaCVCSeteado Then objCore.SetCampo_String("CVC", objExt._TarjetaCVC, _ModificarTarjeta)
            If objExt._TarjetaDocIdentidadSeteado Then objCore.SetCampo_String("DOCIDENTIDAD", objExt._TarjetaDocIdentidad, _ModificarTarjeta)
            ' Like CuotasObligarIngreso, this is sent only when True.
            If objExt._TarjetaPedirDocIdentidad Then objCore.SetCampo_Boolean("PEDIRDOCIDENTIDAD", objExt._TarjetaPedirDocIdentidad, False)
            ' The card number is sent as PAN with ModificarTarjeta.
            If objExt._TarjetaNroSeteado Then objCore.SetCampo_String("PAN", objExt._TarjetaNro, _ModificarTarjeta)
            If objExt._TarjetaTitularSeteado Then objCore.SetCampo_String("TITULAR", objExt._TarjetaTitular, _ModificarTarjeta)
            If objExt._TarjetaVencimientoSeteado Then objCore.SetCampo_String("VENCIMIENTO", objExt._TarjetaVencimiento, _ModificarTarjeta)
            If objExt._TipoCuentaIdSeteado Then objCore.SetCampo_Integer("TIPOCUENTA", objExt._TipoCuentaId, _ModificarTarjeta)
            If objExt._T3NroDocSeteado Then objCore.SetCampo_String("T3NRODOC", objExt._T3NroDoc, _ModificarFactura)
            ' Sends the enum's numeric value as text; for example, a member whose value is 2 is
            ' sent as "2".
            If objExt._TarjetaMedioLecturaSeteado Then objCore.SetCampo_String("TARJMEDIOLECTURA", CStr(CInt(objExt._TarjetaMedioLectura)), _ModificarTarjeta)

        End Sub

        ''' <summary>
        ''' Replaces DatosTarjeta with a new object and leaves Respuesta as it was. TarjetaNro here
        ''' is the masked number from PANENMASCARADO, whereas Respuesta.DatosTransaccion.TarjetaNro
        ''' after processing comes from PAN.
        ''' </summary>
        Private Sub CargarRespCargarDatosTarjeta(objCore As ICampos)
            Dim Resp As New TarjetasTransaccion.TarjetasTransaccionDatosTarjeta
            ' GetCampo_Long, narrowed to Integer on assignment.
            Resp._EmisorId = objCore.GetCampo_Long("EMISORID")
            Resp._TarjetaAlimentacion = objCore.GetCampo_Boolean("TARJETAALIMENTACION")
            ' ADQID is read as Long here, while CargarRespTransaccion reads it with
            ' GetCampo_Integer. Both end in an Integer field.
            Resp._TarjetaId = objCore.GetCampo_Long("ADQID")
            Resp._TarjetaIIN = objCore.GetCampo_String("PANIIN")
            Resp._TarjetaLargo = objCore.GetCampo_Long("PANLARGO")
            Resp._TarjetaPrepaga = objCore.GetCampo_Boolean("TARJETAPREPAGA")
            Resp._TarjetaPrestaciones = objCore.GetCampo_Boolean("TARJETAPRESTACIONES")
            Resp._TarjetaTipo = objCore.GetCampo_String("TARJETATIPO")
            Resp._TarjetaUlt4 = objCore.GetCampo_String("PAN4")
            Resp._TarjetaNro = objCore.GetCampo_String("PANENMASCARADO")
            Resp._TarjetaAfinidad = objCore.GetCampo_String("AFINIDAD")
            Resp._TarjetaIngPIN = objCore.GetCampo_Boolean("INGPIN")
            ' MEDIO from the reply, the same name used to send Medio.
            Resp._TarjetaMedio = objCore.GetCampo_String("MEDIO")
            ' Assigned last. A read error in any line above leaves the previous DatosTarjeta in
            ' place, and the caller's Catch reports the error.
            Me.DatosTarjeta = Resp
        End Sub

        ''' <summary>
        ''' Builds a new Respuesta from the core fields and swaps it in as the last step. A read
        ''' error midway leaves the earlier Respuesta in place, and the caller's Catch then replaces
        ''' it with the error, so _Procesada stays False.
        ''' </summary>
        Private Sub CargarRespTransaccion(objCore As WelmeVo.API.NET.Core.ICampos)
            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasTransaccion.TarjetasTransaccionRespuesta

            ' TRNID through GetCampo_Long into a Double field.
            Resp._RespTransaccionId = objCore.GetCampo_Long("TRNID")

            Resp._RespAprobada = objCore.GetCampo_Boolean("APROBADA")
            Resp._RespNroAutorizacion = objCore.GetCampo_String("NROAUTORIZACION")
            Resp._RespCodRespuesta = objCore.GetCampo_String("CODRESPADQ")
            Resp._RespMsgRespuesta = objCore.GetCampo_String("MSGRESP")
            Resp._RespLote = objCore.GetCampo_Long("LOTE")
            Resp._RespTicket = objCore.GetCampo_Long("TICKET")
            ' ADQID read as Integer. The processor-id fallback below reuses it.
            Resp._RespTarjetaId = objCore.GetCampo_Integer("ADQID")
            Resp._RespProcesadorId = objCore.GetCampo_Integer("PROCID")
            ' When the core leaves PROCID at 0, the id is derived from ADQID. An ADQID missing
            ' from that table keeps 0.
            If Resp._RespProcesadorId = 0 Then
                Resp._RespProcesadorId = ObtenerProcesadorIdPorAdqId(Resp._RespTarjetaId)
            End If
            Resp._RespTarjetaTipo = objCore.GetCampo_String("TARJETATIPO")
            ' ESOFFLINE sits on the top-level response, not in DatosTransaccion.
            Resp._RespEsOffline = objCore.GetCampo_Boolean("ESOFFLINE")
            ' The DISVOUCHER text becomes one entry per CR-separated line.
            Resp._RespVoucher = ObtenerLineasVoucherByString(objCore.GetCampo_String("DISVOUCHER"))
            ' The nested builders read the same core object, so all three levels reflect one
            ' reply.
            Resp.DatosTransaccion = ObtenerRespTransaccionDatosTransaccion(objCore)

            Me.Respuesta = Resp

        End Sub

        ''' <summary>
        ''' Splits the voucher text on carriage returns only. Nothing, empty or blank text gives an
        ''' empty list. With CR LF line ends the line feed stays at the start of the next line: "A"
        ''' CR LF "B" gives "A" and LF "B". A trailing CR adds a final empty line, and empty lines
        ''' in the middle are kept.
        ''' </summary>
        Private Function ObtenerLineasVoucherByString(Voucher As String) As Generic.List(Of String)
            Dim strLines As String()
            Dim Lines As New Generic.List(Of String)

            ' Trim of Nothing returns "" in VB, so this one test also covers Nothing.
            If Trim(Voucher) = "" Then
                Return Lines
            End If
            strLines = Voucher.Split(CChar(vbCr))
            ' Copied into a List so the response can store it and hand out ToArray copies.
            For Each item As String In strLines
                Lines.Add(item)
            Next
            Return Lines

        End Function

        Private Function ObtenerRespTransaccionDatosTransaccion(objCore As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasTransaccion.TarjetasTransaccionRespuesta.TarjetasTransaccionRespuestaDatosTransaccion
            ' Only the three-letter operation code is kept from the reply.
            Resp._RespOperacion = ObtenerOperacion(objCore.GetCampo_String("OPERACION"))
            ' MONEDA is read back unchanged.
            Resp._RespMonedaISO = objCore.GetCampo_String("MONEDA")

            ' Amounts come back through GetCampo_Long into Double fields, whole numbers only.
            Resp._RespMonto = objCore.GetCampo_Long("MONTO")
            Resp._RespMontoPropina = objCore.GetCampo_Long("PROPINA")
            Resp._RespMontoCashBack = objCore.GetCampo_Long("CASHBACK")
            ' CUOTAS, the same name used to send Extendida.Cuotas.
            Resp._RespCuotas = objCore.GetCampo_Integer("CUOTAS")

            Resp._RespTarjetaNro = objCore.GetCampo_String("PAN")
            Resp._RespTarjetaIIN = objCore.GetCampo_String("PANIIN")
            Resp._RespTarjetaExtranjera = objCore.GetCampo_Boolean("TARJETAEXTRANJERA")
            Resp._RespTarjetaPrestaciones = objCore.GetCampo_Boolean("TARJETAPRESTACIONES")
            Resp._RespTarjetaAlimentacion = objCore.GetCampo_Boolean("TARJETAALIMENTACION")
            Resp._RespTarjetaAfinidad = objCore.GetCampo_String("AFINIDAD")
            Resp._RespTarjetaIngPIN = objCore.GetCampo_Boolean("INGPIN")

            ' EMISORID read as Integer here, while CargarRespCargarDatosTarjeta reads it as Long.
            Resp._RespEmisorId = objCore.GetCampo_Integer("EMISORID")

            ' DECRETOLEYAPLICADO, DECRETOLEYNRO and DECRETOLEYMONTO are read back as Boolean, text
            ' and Long.
            Resp._RespDecretoLeyAplicado = objCore.GetCampo_Boolean("DECRETOLEYAPLICADO")
            Resp._RespDecretoLeyNro = objCore.GetCampo_String("DECRETOLEYNRO")
            Resp._RespDecretoLeyMonto = objCore.GetCampo_Long("DECRETOLEYMONTO")
            ' Built from the same core object as the rest of this level.
            Resp.Extendida = ObtenerRespTransaccionDatosTransaccionExtendida(objCore)

            Return Resp

        End Function

        ''' <summary>
        ''' Reduces the OPERACION field of a reply to a three-letter code. "DEV" or "DEVOLUCION"
        ''' gives "DEV", and "ANU" or "ANULACION" gives "ANU". Anything else gives "VTA", including
        ''' "CONSULTASALDO", "PIN" and an empty field. Callers cannot use this value to tell those
        ''' other operations apart.
        ''' </summary>
        Private Function ObtenerOperacion(Operacion As String) As String
            ' The input is the reply's OPERACION, not _Operacion. A reply that echoes "RETIRO"
            ' gives "VTA".
            Select Case Operacion
                Case "DEV", "DEVOLUCION"
                    Return "DEV"
                Case "ANU", "ANULACION"
                    Return "ANU"
                Case Else
                    Return "VTA"
            End Select
        End Function

        Private Function ObtenerRespTransaccionDatosTransaccionExtendida(objCore As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ITransaccion.IRespuesta.IDatosTransaccion.IDatosTransaccionExtendida

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasTransaccion.TarjetasTransaccionRespuesta.TarjetasTransaccionRespuestaDatosTransaccion.TarjetasTransaccionRespuestaDatosTransaccionExtendida

            ' FCHHORA through GetCampo_DateTime.
            Resp._RespTransaccionFechaHora = objCore.GetCampo_DateTime("FCHHORA")
            Resp._RespEmpresaRUT = objCore.GetCampo_String("EMPRUT")
            Resp._RespEmpresaNombre = objCore.GetCampo_String("EMPNOM")
            Resp._RespSucursalNombre = objCore.GetCampo_String("SUCNOM")
            Resp._RespSucursalDireccion = objCore.GetCampo_String("SUCDIR")
            Resp._RespMerchantID = objCore.GetCampo_String("MID")
            Resp._RespTerminalID = objCore.GetCampo_String("TID")
            Resp._RespEmisorNombre = objCore.GetCampo_String("EMISORNOM")
            Resp._RespTarjetaMedio = objCore.GetCampo_String("MEDIO")
            ' ADQNOM fills TarjetaNombre. The ADQID value itself sits on Respuesta.TarjetaId.
            Resp._RespTarjetaNombre = objCore.GetCampo_String("ADQNOM")
            Resp._RespProcesadorNombre = objCore.GetCampo_String("PROCNOM")
            ' Same fallback as for the processor id: when PROCNOM is empty, the name comes from
            ' the ADQID table, and an unknown ADQID leaves "".
            If String.IsNullOrEmpty(Resp._RespProcesadorNombre) Then
                ' ADQID is read from the core again here, because this builder does not receive
                ' the parent's TarjetaId.
                Resp._RespProcesadorNombre = ObtenerProcesadorNombrePorAdqId(objCore.GetCampo_Integer("ADQID"))
            End If
            Resp._RespTarjetaTitular = objCore.GetCampo_String("TITULAR")
            Resp._RespTarjetaVencimiento = objCore.GetCampo_String("VENCIMIENTO")
            Resp._RespTarjetaDocIdentidad = objCore.GetCampo_String("DOCIDENTIDAD")

            Resp._RespFacturaNro = objCore.GetCampo_Long("FACTURA")
            Resp._RespFacturaMonto = objCore.GetCampo_Long("MONTOFACTURA")
            Resp._RespFacturaMontoGravado = objCore.GetCampo_Long("MONTOGRAVADO")
            ' The TRN variants of the invoice amounts have no input field.
            Resp._RespFacturaMontoGravadoTrn = objCore.GetCampo_Long("MONTOGRAVADOTRN")
            Resp._RespFacturaMontoIVA = objCore.GetCampo_Long("MONTOIVA")
            Resp._RespFacturaMontoIVATrn = objCore.GetCampo_Long("MONTOIVATRN")

            Resp._RespDecretoLeyId = objCore.GetCampo_Integer("DECRETOLEY")
            Resp._RespDecretoLeyNom = objCore.GetCampo_String("DECRETOLEYNOM")
            Resp._RespDecretoLeyAdqId = objCore.GetCampo_String("DECRETOLEYADQID")
            Resp._RespDecretoLeyVoucher = objCore.GetCampo_String("DECRETOLEYVOUCHER")

            ' PLAN here, not PLANVTA, which carried the plan id in the request.
            Resp._RespPlanId = objCore.GetCampo_Integer("PLAN")
            Resp._RespPlanVentaId = objCore.GetCampo_Integer("PLANVTAID")
            Resp._RespPlanNombre = objCore.GetCampo_String("PLANNOM")
            ' PLANADQPLAN and PLANADQTIPOPLAN fill PlanNroPlan and PlanNroTipoPlan.
            Resp._RespPlanNroPlan = objCore.GetCampo_Integer("PLANADQPLAN")
            Resp._RespPlanNroTipoPlan = objCore.GetCampo_Integer("PLANADQTIPOPLAN")

            ' TIPOCUENTA, the same name as sent.
            Resp._RespTipoCuentaId = objCore.GetCampo_Integer("TIPOCUENTA")
            Resp._RespTipoCuentaNombre = objCore.GetCampo_String("TIPOCUENTANOM")
            Resp._RespCuentaNro = objCore.GetCampo_String("CUENTA")

            Resp._RespEmvAppId = objCore.GetCampo_String("EMVAPPID")
            Resp._RespEmvAppName = objCore.GetCampo_String("EMVAPPNAME")

            ' FIRMARVOUCHER, read as Boolean.
            Resp._RespFirmarVoucher = objCore.GetCampo_Boolean("FIRMARVOUCHER")
            Resp._RespTextoAdicional = objCore.GetCampo_String("TEXTOADICIONAL")

            'ESOFFLINE (va en nivel 1)

            Return Resp

        End Function

        ''' <summary>
        ''' Maps an ADQID to a processor id. Several ADQIDs share one processor: 1, 3, 15, 17, 20
        ''' and 21 all give 1, and 25 and 26 give 18. Some map to a different number, such as 22
        ''' giving 19 and 29 giving 22. Unknown ids give 0. The keys must stay identical to those in
        ''' ObtenerProcesadorNombrePorAdqId, or the fallback id and fallback name will disagree.
        ''' </summary>
        Private Function ObtenerProcesadorIdPorAdqId(AdqId As Integer) As Integer
            ' ADQIDs 7, 10, 11, 13, 18, 23 and 24 are not listed and give 0. So do 0, negative ids
            ' and anything above 29.
            Select Case AdqId
                ' Six ADQIDs collapse into processor 1.
                Case 1, 3, 15, 17, 20, 21
                    Return 1 'FIRST DATA
                Case 2
                    Return 2 'VISANET
                Case 4
                    Return 4 'AMEX
                Case 5
                    Return 5 'TARJETA D
                Case 6
                    Return 6 'OCA
                ' 8 and 19 share processor 8.
                Case 8, 19
                    Return 8 'CABAL
                Case 9
                    Return 9 'ANDA
                Case 12
                    Return 12 'CREDITEL
                Case 14
                    Return 14 'PASSCARD
                Case 16
                    Return 16 'CLUB DEL ESTE
                ' 25 and 26 share processor 18.
                Case 25, 26
                    Return 18 'FIDELY NAD
                ' From here on the processor ids no longer equal the ADQID: 22 gives 19, 27 gives
                ' 20, 28 gives 21 and 29 gives 22.
                Case 22
                    Return 19 'MIDES
                Case 27
                    Return 20 'DUCSA NAD
                Case 28
                    Return 21 'TAXFREE NAD
                Case 29
                    Return 22 'MERCADO PAGO WS

                Case Else
                    ' 0 is also what Respuesta.ProcesadorId shows when PROCID was 0 and the ADQID
                    ' is unknown.
                    Return 0

            End Select
        End Function

        ''' <summary>
        ''' Name counterpart of ObtenerProcesadorIdPorAdqId, used only when the core sends no
        ''' PROCNOM. Unknown ids give "". Add any new ADQID to both tables.
        ''' </summary>
        Private Function ObtenerProcesadorNombrePorAdqId(AdqId As Integer) As String
            ' Same case lists as ObtenerProcesadorIdPorAdqId, in the same order, so an ADQID gets
            ' a name exactly where it gets an id.
            Select Case AdqId
                Case 1, 3, 15, 17, 20, 21
                    Return "FIRST DATA"
                Case 2
                    Return "VISANET"
                Case 4
                    Return "AMEX"
                Case 5
                    Return "TARJETA D"
                Case 6
                    Return "OCA"
                Case 8, 19
                    Return "CABAL"
                Case 9
                    Return "ANDA"
                Case 12
                    Return "CREDITEL"
                Case 14
                    Return "PASSCARD"
                Case 16
                    Return "CLUB DEL ESTE"
                Case 25, 26
                    Return "FIDELY NAD"
                Case 22
                    Return "MIDES"
                Case 27
                    Return "DUCSA NAD"
                Case 28
                    Return "TAXFREE NAD"
                Case 29
                    Return "MERCADO PAGO WS"

                Case Else
                    ' "" leaves ProcesadorNombre empty when PROCNOM was empty as well.
                    Return ""

            End Select
        End Function

        ''' <summary>
        ''' Resets the per-transaction fields and their Seteado flags, and replaces Extendida and
        ''' Respuesta with fresh objects. PDVId, MontoTAPOculto and ApagarCtls are not touched
        ''' here, and neither is DatosTarjeta. Those values set on an earlier transaction are
        ''' therefore sent or shown again until they are set anew.
        ''' </summary>
        Private Sub LimpiarTransaccion()
            ' Strings are reset to "" rather than Nothing. Values read after a reset therefore
            ' differ from those of a fresh object, for example the EmpCod that CancelarOperacion
            ' passes.
            _EmpCod = ""
            _EmpCodSeteado = False
            _TermCod = ""
            _TermCodSeteado = False
            _MultiEmp = 0
            _MultiEmpSeteado = False
            ' With the flag also cleared, no OPERACION is sent until Operacion is set again.
            _Operacion = ""
            _OperacionSeteado = False
            _MonedaISO = ""
            _MonedaISOSeteado = False
            ' Amounts go back to 0 with their flags cleared. For Monto, MontoTAP and
            ' TicketOriginal this is the only way to clear them, since their setters ignore zero.
            _Monto = 0
            _MontoSeteado = False
            _MontoPropina = 0
            _MontoPropinaSeteado = False
            _MontoCashBack = 0
            _MontoCashBackSeteado = False
            _FacturaNro = 0
            _FacturaNroSeteado = False
            _FacturaMonto = 0
            _FacturaMontoSeteado = False
            _FacturaMontoGravado = 0
            _FacturaMontoGravadoSeteado = False
            _FacturaMontoIVA = 0
            _FacturaMontoIVASeteado = False
            _FacturaMontoResguardo = 0
            _FacturaMontoResguardoSeteado = False
            _FacturaMontoComision = 0
            _FacturaMontoComisionSeteado = False
            _FacturaConsumidorFinal = False
            _FacturaConsumidorFinalSeteado = False
            _TarjetaId = 0
            _TarjetaIdSeteado = False
            _TarjetaTipo = ""
            _TarjetaTipoSeteado = False
            _TarjetaAlimentacion = False
            _TarjetaAlimentacionSeteado = False
            _EmisorId = 0
            _EmisorIdSeteado = False
            _TicketOriginal = 0
            _TicketOriginalSeteado = False
            _MontoTAP = 0
            _MontoTAPSeteado = False
            _T3NroDocOriginal = ""
            _T3NroDocOriginalSeteado = False
            _MultiTransaccion = False
            _MultiTransaccionSeteado = False
            ' atributos sin seteo previo
            _MedioSeteado = False
            ' String.Empty equals "", like the other string resets here.
            _Medio = String.Empty
            _NroValeSeteado = False
            _NroVale = String.Empty
            ' Every Modificar value goes back to False with its flag cleared, so no MODIFICAR
            ' field is sent until one is set again.
            _ModificarCuotas = False
            _ModificarCuotasSeteado = False
            _ModificarDecretoLey = False
            _ModificarDecretoLeySeteado = False
            _ModificarFactura = False
            _ModificarFacturaSeteado = False
            _ModificarMoneda = False
            _ModificarMonedaSeteado = False
            _ModificarMontos = False
            _ModificarMontosSeteado = False
            _ModificarPlan = False
            _ModificarPlanSeteado = False
            _ModificarTarjeta = False
            _ModificarTarjetaSeteado = False
            _ModificarTipoCuenta = False
            _ModificarTipoCuentaSeteado = False
            ' Replacing Extendida drops every extended field and its flag in one step, including
            ' CuotasObligarIngreso and TarjetaPedirDocIdentidad.
            Extendida = New TarjetasTransaccionExtendida
            Respuesta = New TarjetasTransaccionRespuesta
        End Sub

        ''' <summary>
        ''' Puts Respuesta in a failure shape before a device command. A caller that reads it after
        ''' a success that does not fill it sees Aprobada False, code "TS" and an empty message, not
        ''' the previous transaction's reply.
        ''' </summary>
        Private Sub LimpiarRespuestaByException()
            Dim Resp As New TarjetasTransaccionRespuesta
            Resp._RespAprobada = False
            ' "TS" is the same code the error loaders write. After a reset, only the empty
            ' MsgRespuesta tells it apart from an error.
            Resp._RespCodRespuesta = "TS"
            Resp._RespMsgRespuesta = ""
            Respuesta = Resp
        End Sub

        ''' <summary>
        ''' Reports any error as not approved, with the fixed code "TS" and the innermost
        ''' exception's message in capitals. The new response already holds empty DatosTransaccion
        ''' and Voucher objects, so callers can read them after a failure without Nothing checks.
        ''' </summary>
        Private Sub CargarRespuestaByException(ex As Exception)
            Dim Resp As New TarjetasTransaccionRespuesta
            Resp._RespAprobada = False
            Resp._RespCodRespuesta = "TS"
            ' GetBaseException walks the InnerException chain to the innermost exception, so a
            ' wrapper whose inner exception reads "timeout" yields "TIMEOUT". ToUpper uses the
            ' current culture.
            Resp._RespMsgRespuesta = ex.GetBaseException.Message.ToUpper
            Respuesta = Resp
        End Sub

        ''' <summary>
        ''' Same as CargarRespuestaByException, but it keeps the code carried by the
        ''' TransactApiException.
        ''' </summary>
        Private Sub CargarRespuestaByTransactApiException(ex As WelmeVo.API.NET.Core.TransactApiException)
            Dim Resp As New TarjetasTransaccionRespuesta
            Resp._RespAprobada = False
            ' The exception's Codigo replaces the fixed "TS".
            Resp._RespCodRespuesta = ex.Codigo
            Resp._RespMsgRespuesta = ex.GetBaseException.Message.ToUpper
            Respuesta = Resp
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Runs batch closings. ProcesarCierre starts one and returns a token in Respuesta.
    ''' ConsultarEstadoCierre is called with that token until Respuesta.Finalizado is True. The
    ''' parameters set here are kept across those calls and are cleared only when a status query
    ''' reports the closing finished.
    ''' </summary>
    Private Class TarjetasCierreLote
        Implements ITransActAPI_Tarjetas_v400.ICierreLote

#Region "ATRIBUTOS SinSeteoPrevio"

        Friend _ModificarProcesadorId As Boolean
        ''' <summary>
        ''' SetearCierre tests the value _ModificarProcesadorId, not this flag. LimpiarParamsCierre
        ''' clears both.
        ''' </summary>
        Friend _ModificarProcesadorIdSeteado As Boolean

#End Region

#Region "ATRIBUTOS DE LOS CAMPOS GRABADOS"

        Friend _EmpCod As String
        Friend _EmpCodSeteado As Boolean
        Friend _TermCod As String
        Friend _TermCodSeteado As Boolean
        Friend _PDVId As String
        Friend _PDVIdSeteado As Boolean
        Friend _MultiEmp As Integer
        Friend _MultiEmpSeteado As Boolean
        ''' <summary>
        ''' Sent as PROCID through the String setter, so 3 goes out as "3".
        ''' </summary>
        Friend _ProcesadorId As Integer
        Friend _ProcesadorIdSeteado As Boolean
        ''' <summary>
        ''' Sent through SetCampo_Boolean with False.
        ''' </summary>
        Friend _CierreCentralizado As Boolean
        Friend _CierreCentralizadoSeteado As Boolean
        ''' <summary>
        ''' Sent as EMPHASH text, unchecked.
        ''' </summary>
        Friend _EmpHash As String
        Friend _EmpHashSeteado As Boolean

#End Region

#Region "ATRIBUTOS DE ALCANCE INTERNO DE LA CLASE"

        ''' <summary>
        ''' The same shared settings instance the facade holds.
        ''' </summary>
        Private _cfg As TarjetasConfiguracion
        ''' <summary>
        ''' Used for the wait and the stamp around both closing commands.
        ''' </summary>
        Private _fachada As TransActAPI_Tarjetas_v400
        Private _Procesado As Boolean

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.Consulta"

        ''' <summary>
        ''' The only switch for closings; SetearCierre decides when it is sent.
        ''' </summary>
        Private Class TarjetasCierreLoteComportamiento
            Implements ITransActAPI_Tarjetas_v400.ICierreLote.IComportamiento

            Private _CierreLote As TarjetasCierreLote

            Friend Sub New(CierreLote As TarjetasCierreLote)
                _CierreLote = CierreLote
            End Sub

            Public WriteOnly Property ModificarProcesadorId As Boolean Implements ITransActAPI_Tarjetas_v400.ICierreLote.IComportamiento.ModificarProcesadorId
                Set(value As Boolean)
                    ' Setting False raises the flag but sends nothing, since SetearCierre sends
                    ' MODIFICARCIERRE only when the value is True.
                    _CierreLote._ModificarProcesadorId = value
                    _CierreLote._ModificarProcesadorIdSeteado = True
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Created once in New. Its setter writes into this object's fields.
        ''' </summary>
        Public Property Comportamiento As ITransActAPI_Tarjetas_v400.ICierreLote.IComportamiento Implements ITransActAPI_Tarjetas_v400.ICierreLote.Comportamiento

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.Cierre"

        ''' <summary>
        ''' Replaced by LimpiarCierre, by each loader and by the error path, and never updated in
        ''' place.
        ''' </summary>
        Public Property Respuesta As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta Implements ITransActAPI_Tarjetas_v400.ICierreLote.Respuesta

        ''' <summary>
        ''' The reply to a closing. Array properties return copies through ToArray, so changing a
        ''' returned array leaves the response unchanged. Voucher is created empty on first read
        ''' when unset.
        ''' </summary>
        Friend Class TarjetasCierreLoteRespuesta
            Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta

            ''' <summary>
            ''' Also True on error responses.
            ''' </summary>
            Friend _RespFinalizado As Boolean
            Friend _RespEstado As String
            ''' <summary>
            ''' Filled only by CargarRespProcesarCierre. Query replies and error responses leave it
            ''' Nothing.
            ''' </summary>
            Friend _RespTokenCierre As String
            ''' <summary>
            ''' Nothing on error responses and after LimpiarCierre. The getter then substitutes an
            ''' empty list.
            ''' </summary>
            Friend _RespVoucher As Generic.List(Of String)
            ''' <summary>
            ''' Created with the object, so DatosCierre is an empty array, not Nothing, on
            ''' ProcesarCierre replies and on error responses.
            ''' </summary>
            Friend _RespLstDatosCierre As New Generic.List(Of ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre)

            Public ReadOnly Property Finalizado As Boolean Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.Finalizado
                Get
                    Return _RespFinalizado
                End Get
            End Property

            Public ReadOnly Property Estado As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.Estado
                Get
                    Return _RespEstado
                End Get
            End Property

            Public ReadOnly Property TokenCierre As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.TokenCierre
                Get
                    Return _RespTokenCierre
                End Get
            End Property

            ''' <summary>
            ''' The array is new on every read, but its elements are the same response objects.
            ''' </summary>
            Public ReadOnly Property DatosCierre As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre() Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.DatosCierre
                Get
                    Return _RespLstDatosCierre.ToArray
                End Get
            End Property

            Public ReadOnly Property Voucher As String() Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.Voucher
                Get
                    If IsNothing(_RespVoucher) Then _RespVoucher = New Generic.List(Of String)
                    Return _RespVoucher.ToArray
                End Get
            End Property

            Friend Class TarjetasCierreLoteRespuestaDatosCierreLote
                Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre

                Friend _RespProcesadorId As Integer
                ''' <summary>
                ''' LOTE read through GetCampo_Long, whole numbers only.
                ''' </summary>
                Friend _RespLote As Double
                Friend _RespAprobado As Boolean
                Friend _RespNroAutorizacion As String
                Friend _RespCodRespuesta As String
                Friend _RespMsgRespuesta As String

                Public Sub New()
                    ' Gives each closing entry an empty Extendida, which
                    ' ObtenerRespCierreDatosCierre replaces.
                    Extendida = New TarjetasCierreLoteRespuestaDatosCierreLoteExtendida
                End Sub

                Public ReadOnly Property ProcesadorId As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.ProcesadorId
                    Get
                        Return _RespProcesadorId
                    End Get
                End Property

                Public ReadOnly Property Lote As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.Lote
                    Get
                        Return _RespLote
                    End Get
                End Property

                Public ReadOnly Property Aprobado As Boolean Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.Aprobado
                    Get
                        Return _RespAprobado
                    End Get
                End Property

                Public ReadOnly Property NroAutorizacion As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.NroAutorizacion
                    Get
                        Return _RespNroAutorizacion
                    End Get
                End Property

                Public ReadOnly Property CodRespuesta As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.CodRespuesta
                    Get
                        Return _RespCodRespuesta
                    End Get
                End Property

                Public ReadOnly Property MsgRespuesta As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.MsgRespuesta
                    Get
                        Return _RespMsgRespuesta
                    End Get
                End Property

                Public Property Extendida As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.Extendida

                Friend Class TarjetasCierreLoteRespuestaDatosCierreLoteExtendida
                    Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida

                    Friend _RespCierreFechaHora As DateTime
                    Friend _RespEmpresaRUT As String
                    Friend _RespEmpresaNombre As String
                    Friend _RespSucursalNombre As String
                    Friend _RespSucursalDireccion As String
                    Friend _RespMerchantID As String
                    Friend _RespTerminalID As String
                    Friend _RespCantVenta As Integer
                    Friend _RespMontoVenta As Double
                    Friend _RespCantReversoVenta As Integer
                    Friend _RespMontoReversoVenta As Double
                    Friend _RespCantAnulacion As Integer
                    Friend _RespMontoAnulacion As Double
                    Friend _RespCantReversoAnulacion As Integer
                    Friend _RespMontoReversoAnulacion As Double
                    Friend _RespCantDevolucion As Integer
                    Friend _RespMontoDevolucion As Double
                    Friend _RespCantReversoDevolucion As Integer
                    Friend _RespMontoReversoDevolucion As Double
                    ''' <summary>
                    ''' Created with the object, so Productos is an empty array when PRODUCTOSCIERRE
                    ''' has no items.
                    ''' </summary>
                    Friend _RespLstProductos As New Generic.List(Of ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto)

                    Public ReadOnly Property CantAnulacion As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.CantAnulacion
                        Get
                            Return _RespCantAnulacion
                        End Get
                    End Property

                    Public ReadOnly Property CantDevolucion As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.CantDevolucion
                        Get
                            Return _RespCantDevolucion
                        End Get
                    End Property

                    Public ReadOnly Property CantReversoAnulacion As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.CantReversoAnulacion
                        Get
                            Return _RespCantReversoAnulacion
                        End Get
                    End Property

                    Public ReadOnly Property CantReversoDevolucion As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.CantReversoDevolucion
                        Get
                            Return _RespCantReversoDevolucion
                        End Get
                    End Property

                    Public ReadOnly Property CantReversoVenta As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.CantReversoVenta
                        Get
                            Return _RespCantReversoVenta
                        End Get
                    End Property

                    Public ReadOnly Property CantVenta As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.CantVenta
                        Get
                            Return _RespCantVenta
                        End Get
                    End Property

                    Public ReadOnly Property CierreFechaHora As DateTime Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.CierreFechaHora
                        Get
                            Return _RespCierreFechaHora
                        End Get
                    End Property

                    Public ReadOnly Property EmpresaNombre As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.EmpresaNombre
                        Get
                            Return _RespEmpresaNombre
                        End Get
                    End Property

                    Public ReadOnly Property EmpresaRUT As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.EmpresaRUT
                        Get
                            Return _RespEmpresaRUT
                        End Get
                    End Property

                    Public ReadOnly Property MerchantID As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.MerchantID
                        Get
                            Return _RespMerchantID
                        End Get
                    End Property

                    Public ReadOnly Property MontoAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.MontoAnulacion
                        Get
                            Return _RespMontoAnulacion
                        End Get
                    End Property

                    Public ReadOnly Property MontoDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.MontoDevolucion
                        Get
                            Return _RespMontoDevolucion
                        End Get
                    End Property

                    Public ReadOnly Property MontoReversoAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.MontoReversoAnulacion
                        Get
                            Return _RespMontoReversoAnulacion
                        End Get
                    End Property

                    Public ReadOnly Property MontoReversoDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.MontoReversoDevolucion
                        Get
                            Return _RespMontoReversoDevolucion
                        End Get
                    End Property

                    Public ReadOnly Property MontoReversoVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.MontoReversoVenta
                        Get
                            Return _RespMontoReversoVenta
                        End Get
                    End Property

                    Public ReadOnly Property MontoVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.MontoVenta
                        Get
                            Return _RespMontoVenta
                        End Get
                    End Property

                    Public ReadOnly Property SucursalDireccion As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.SucursalDireccion
                        Get
                            Return _RespSucursalDireccion
                        End Get
                    End Property

                    Public ReadOnly Property SucursalNombre As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.SucursalNombre
                        Get
                            Return _RespSucursalNombre
                        End Get
                    End Property

                    Public ReadOnly Property TerminalID As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.TerminalID
                        Get
                            Return _RespTerminalID
                        End Get
                    End Property

                    Public ReadOnly Property Productos As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto() Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.Productos
                        Get
                            Return _RespLstProductos.ToArray
                        End Get
                    End Property

                    Friend Class TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProducto
                        Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto

                        Friend _RespTarjetaId As Integer
                        Friend _RespTarjetaNombre As String
                        Friend _RespProductoId As Integer
                        Friend _RespProductoNombre As String
                        Friend _RespTarjetaTipo As String
                        Friend _RespTarjetaPrestaciones As Boolean
                        Friend _RespTarjetaAlimentacion As Boolean
                        ''' <summary>
                        ''' Created with the object, so Monedas is empty rather than Nothing.
                        ''' </summary>
                        Friend _RespLstMonedas As New Generic.List(Of ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda)

                        Public ReadOnly Property ProductoId As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.ProductoId
                            Get
                                Return _RespProductoId
                            End Get
                        End Property

                        Public ReadOnly Property ProductoNombre As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.ProductoNombre
                            Get
                                Return _RespProductoNombre
                            End Get
                        End Property

                        Public ReadOnly Property TarjetaId As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.TarjetaId
                            Get
                                Return _RespTarjetaId
                            End Get
                        End Property

                        Public ReadOnly Property TarjetaNombre As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.TarjetaNombre
                            Get
                                Return _RespTarjetaNombre
                            End Get
                        End Property

                        Public ReadOnly Property TarjetaPrestaciones As Boolean Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.TarjetaPrestaciones
                            Get
                                Return _RespTarjetaPrestaciones
                            End Get
                        End Property

                        Public ReadOnly Property TarjetaAlimentacion As Boolean Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.TarjetaAlimentacion
                            Get
                                Return _RespTarjetaAlimentacion
                            End Get
                        End Property

                        Public ReadOnly Property TarjetaTipo As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.TarjetaTipo
                            Get
                                Return _RespTarjetaTipo
                            End Get
                        End Property

                        Public ReadOnly Property Monedas As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda() Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.Monedas
                            Get
                                Return _RespLstMonedas.ToArray
                            End Get
                        End Property

                        Friend Class TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMoneda
                            Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda

                            Friend _RespMonedaISO As String
                            Friend _RespSubTotalCantMoneda As Integer
                            Friend _RespSubTotalMontoMoneda As Double
                            ''' <summary>
                            ''' Planes follows the same rule.
                            ''' </summary>
                            Friend _RespLstPlanes As New Generic.List(Of ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan)

                            Public ReadOnly Property MonedaISO As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.MonedaISO
                                Get
                                    Return _RespMonedaISO
                                End Get
                            End Property

                            Public ReadOnly Property SubTotalCantMoneda As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.SubTotalCantMoneda
                                Get
                                    Return _RespSubTotalCantMoneda
                                End Get
                            End Property

                            Public ReadOnly Property SubTotalMontoMoneda As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.SubTotalMontoMoneda
                                Get
                                    Return _RespSubTotalMontoMoneda
                                End Get
                            End Property

                            Public ReadOnly Property Planes As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan() Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.Planes
                                Get
                                    Return _RespLstPlanes.ToArray
                                End Get
                            End Property

                            Friend Class TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlan
                                Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan

                                Friend _RespPlanId As Integer
                                Friend _RespPlanNombre As String
                                Friend _RespPlanNroPlan As Integer
                                Friend _RespPlanNroTipoPlan As Integer
                                Friend _RespPlanMerchantID As String
                                Friend _RespSubTotalCantPlan As Integer
                                Friend _RespSubTotalMontoPlan As Double
                                Friend _RespSubTotalDecretoLeyPlan As Double
                                ''' <summary>
                                ''' Nacionales and Extranjeras are separate lists, filled by the
                                ''' same builder from two different collections.
                                ''' </summary>
                                Friend _RespLstNacionales As New Generic.List(Of ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos)
                                Friend _RespLstExtranjeras As New Generic.List(Of ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos)

                                Public ReadOnly Property MerchantID As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.MerchantID
                                    Get
                                        Return _RespPlanMerchantID
                                    End Get
                                End Property

                                Public ReadOnly Property PlanId As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.PlanId
                                    Get
                                        Return _RespPlanId
                                    End Get
                                End Property

                                Public ReadOnly Property PlanNombre As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.PlanNombre
                                    Get
                                        Return _RespPlanNombre
                                    End Get
                                End Property

                                Public ReadOnly Property PlanNroPlan As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.PlanNroPlan
                                    Get
                                        Return _RespPlanNroPlan
                                    End Get
                                End Property

                                Public ReadOnly Property PlanNroTipoPlan As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.PlanNroTipoPlan
                                    Get
                                        Return _RespPlanNroTipoPlan
                                    End Get
                                End Property

                                Public ReadOnly Property SubTotalCantPlan As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.SubTotalCantPlan
                                    Get
                                        Return _RespSubTotalCantPlan
                                    End Get
                                End Property

                                Public ReadOnly Property SubTotalDecretoLeyPlan As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.SubTotalDecretoLeyPlan
                                    Get
                                        Return _RespSubTotalDecretoLeyPlan
                                    End Get
                                End Property

                                Public ReadOnly Property SubTotalMontoPlan As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.SubTotalMontoPlan
                                    Get
                                        Return _RespSubTotalMontoPlan
                                    End Get
                                End Property

                                Public ReadOnly Property Nacionales As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos() Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.Nacionales
                                    Get
                                        Return _RespLstNacionales.ToArray
                                    End Get
                                End Property

                                Public ReadOnly Property Extranjeras As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos() Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.Extranjeras
                                    Get
                                        Return _RespLstExtranjeras.ToArray
                                    End Get
                                End Property

                                Friend Class TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecreto
                                    Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos

                                    Friend _RespDecretoLeyAplicado As Boolean
                                    Friend _RespDecretoLeyNro As String
                                    Friend _RespSubTotalCantDecreto As Integer
                                    Friend _RespSubTotalMontoDecreto As Double

                                    ''' <summary>
                                    ''' Venta, Anulacion and Devolucion exist from construction; the
                                    ''' loader replaces all three.
                                    ''' </summary>
                                    Public Sub New()
                                        Venta = New TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecretoVenta
                                        Anulacion = New TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecretoAnulacion
                                        Devolucion = New TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecretoDevolucion
                                    End Sub

                                    Public ReadOnly Property DecretoLeyAplicado As Boolean Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.DecretoLeyAplicado
                                        Get
                                            Return _RespDecretoLeyAplicado
                                        End Get
                                    End Property

                                    Public ReadOnly Property DecretoLeyNro As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.DecretoLeyNro
                                        Get
                                            Return _RespDecretoLeyNro
                                        End Get
                                    End Property

                                    Public ReadOnly Property SubTotalCantDecreto As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.SubTotalCantDecreto
                                        Get
                                            Return _RespSubTotalCantDecreto
                                        End Get
                                    End Property

                                    Public ReadOnly Property SubTotalMontoDecreto As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.SubTotalMontoDecreto
                                        Get
                                            Return _RespSubTotalMontoDecreto
                                        End Get
                                    End Property

                                    Public Property Venta As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.Venta

                                    Public Property Anulacion As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.Anulacion

                                    Public Property Devolucion As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.Devolucion

                                    Friend Class TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecretoVenta
                                        Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas

                                        Friend _RespPlanCantVenta As Integer
                                        Friend _RespPlanMontoVenta As Double
                                        Friend _RespPlanMontoPropinaVenta As Double
                                        Friend _RespPlanMontoCashbackVenta As Double
                                        Friend _RespPlanMontoDecretoLeyVenta As Double
                                        Friend _RespPlanCantReversoVenta As Integer
                                        Friend _RespPlanMontoReversoVenta As Double
                                        Friend _RespPlanMontoPropinaReversoVenta As Double
                                        Friend _RespPlanMontoCashbackReversoVenta As Double
                                        Friend _RespPlanMontoDecretoLeyReversoVenta As Double

                                        Public ReadOnly Property CantReversoVenta As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.CantReversoVenta
                                            Get
                                                Return _RespPlanCantReversoVenta
                                            End Get
                                        End Property

                                        Public ReadOnly Property CantVenta As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.CantVenta
                                            Get
                                                Return _RespPlanCantVenta
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoCashbackReversoVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.MontoCashbackReversoVenta
                                            Get
                                                Return _RespPlanMontoCashbackReversoVenta
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoCashbackVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.MontoCashbackVenta
                                            Get
                                                Return _RespPlanMontoCashbackVenta
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoDecretoLeyReversoVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.MontoDecretoLeyReversoVenta
                                            Get
                                                Return _RespPlanMontoDecretoLeyReversoVenta
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoDecretoLeyVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.MontoDecretoLeyVenta
                                            Get
                                                Return _RespPlanMontoDecretoLeyVenta
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoPropinaReversoVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.MontoPropinaReversoVenta
                                            Get
                                                Return _RespPlanMontoPropinaReversoVenta
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoPropinaVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.MontoPropinaVenta
                                            Get
                                                Return _RespPlanMontoPropinaVenta
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoReversoVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.MontoReversoVenta
                                            Get
                                                Return _RespPlanMontoReversoVenta
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoVenta As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas.MontoVenta
                                            Get
                                                Return _RespPlanMontoVenta
                                            End Get
                                        End Property
                                    End Class

                                    Friend Class TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecretoAnulacion
                                        Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones

                                        Friend _RespPlanCantAnulacion As Integer
                                        Friend _RespPlanMontoAnulacion As Double
                                        Friend _RespPlanMontoPropinaAnulacion As Double
                                        Friend _RespPlanMontoCashbackAnulacion As Double
                                        Friend _RespPlanMontoDecretoLeyAnulacion As Double
                                        Friend _RespPlanCantReversoAnulacion As Integer
                                        Friend _RespPlanMontoReversoAnulacion As Double
                                        Friend _RespPlanMontoPropinaReversoAnulacion As Double
                                        Friend _RespPlanMontoCashbackReversoAnulacion As Double
                                        Friend _RespPlanMontoDecretoLeyReversoAnulacion As Double

                                        Public ReadOnly Property CantAnulacion As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.CantAnulacion
                                            Get
                                                Return _RespPlanCantAnulacion
                                            End Get
                                        End Property

                                        Public ReadOnly Property CantReversoAnulacion As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.CantReversoAnulacion
                                            Get
                                                Return _RespPlanCantReversoAnulacion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.MontoAnulacion
                                            Get
                                                Return _RespPlanMontoAnulacion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoCashbackAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.MontoCashbackAnulacion
                                            Get
                                                Return _RespPlanMontoCashbackAnulacion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoCashbackReversoAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.MontoCashbackReversoAnulacion
                                            Get
                                                Return _RespPlanMontoCashbackReversoAnulacion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoDecretoLeyAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.MontoDecretoLeyAnulacion
                                            Get
                                                Return _RespPlanMontoDecretoLeyAnulacion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoDecretoLeyReversoAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.MontoDecretoLeyReversoAnulacion
                                            Get
                                                Return _RespPlanMontoDecretoLeyReversoAnulacion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoPropinaAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.MontoPropinaAnulacion
                                            Get
                                                Return _RespPlanMontoPropinaAnulacion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoPropinaReversoAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.MontoPropinaReversoAnulacion
                                            Get
                                                Return _RespPlanMontoPropinaReversoAnulacion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoReversoAnulacion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones.MontoReversoAnulacion
                                            Get
                                                Return _RespPlanMontoReversoAnulacion
                                            End Get
                                        End Property
                                    End Class

                                    Friend Class TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecretoDevolucion
                                        Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones

                                        Friend _RespPlanCantDevolucion As Integer
                                        Friend _RespPlanMontoDevolucion As Double
                                        Friend _RespPlanMontoPropinaDevolucion As Double
                                        Friend _RespPlanMontoCashbackDevolucion As Double
                                        Friend _RespPlanMontoDecretoLeyDevolucion As Double
                                        Friend _RespPlanCantReversoDevolucion As Integer
                                        Friend _RespPlanMontoReversoDevolucion As Double
                                        Friend _RespPlanMontoPropinaReversoDevolucion As Double
                                        Friend _RespPlanMontoCashbackReversoDevolucion As Double
                                        Friend _RespPlanMontoDecretoLeyReversoDevolucion As Double


                                        Public ReadOnly Property CantDevolucion As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.CantDevolucion
                                            Get
                                                Return _RespPlanCantDevolucion
                                            End Get
                                        End Property

                                        Public ReadOnly Property CantReversoDevolucion As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.CantReversoDevolucion
                                            Get
                                                Return _RespPlanCantReversoDevolucion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoCashbackDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.MontoCashbackDevolucion
                                            Get
                                                Return _RespPlanMontoCashbackDevolucion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoCashbackReversoDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.MontoCashbackReversoDevolucion
                                            Get
                                                Return _RespPlanMontoCashbackReversoDevolucion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoDecretoLeyDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.MontoDecretoLeyDevolucion
                                            Get
                                                Return _RespPlanMontoDecretoLeyDevolucion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoDecretoLeyReversoDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.MontoDecretoLeyReversoDevolucion
                                            Get
                                                Return _RespPlanMontoDecretoLeyReversoDevolucion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.MontoDevolucion
                                            Get
                                                Return _RespPlanMontoDevolucion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoPropinaDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.MontoPropinaDevolucion
                                            Get
                                                Return _RespPlanMontoPropinaDevolucion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoPropinaReversoDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.MontoPropinaReversoDevolucion
                                            Get
                                                Return _RespPlanMontoPropinaReversoDevolucion
                                            End Get
                                        End Property

                                        Public ReadOnly Property MontoReversoDevolucion As Double Implements ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones.MontoReversoDevolucion
                                            Get
                                                Return _RespPlanMontoReversoDevolucion
                                            End Get
                                        End Property
                                    End Class

                                End Class

                            End Class

                        End Class

                    End Class

                End Class

            End Class

        End Class

#End Region

#Region "IMPLEMENTACION DE LOS METODOS DE LA INTERFAZ ITarjetas.Cierre"

        Private Sub evtReporteDeAvance(Mensaje As String)
            ' Relays progress from the core object of whichever closing command is running.
            RaiseEvent ReporteDeAvance(Mensaje)
        End Sub

        Public Event ReporteDeAvance(Mensaje As String) Implements ITransActAPI_Tarjetas_v400.ICierreLote.ReporteDeAvance

        '   THIS
        Friend Sub New(ByVal cfg As TarjetasConfiguracion, ByVal fachada As TransActAPI_Tarjetas_v400)
            ' Comportamiento receives Me, so its setter writes straight into this closing's
            ' fields.
            Comportamiento = New TarjetasCierreLoteComportamiento(Me)
            ' Starts with Finalizado False and everything else empty.
            Respuesta = New TarjetasCierreLoteRespuesta
            _cfg = cfg
            _fachada = fachada
        End Sub

        '   ITarjetas.Cierre
        Public WriteOnly Property EmpCod As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.EmpCod
            Set(value As String)
                ' Kept until a status query reports the closing finished.
                _EmpCod = value
                _EmpCodSeteado = True
            End Set
        End Property

        '   ITarjetas.Cierre
        Public WriteOnly Property TermCod As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.TermCod
            Set(value As String)
                _TermCod = value
                _TermCodSeteado = True
            End Set
        End Property

        '   ITarjetas.Cierre
        Public WriteOnly Property PDVId As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.PDVId
            Set(value As String)
                _PDVId = value
                _PDVIdSeteado = True
            End Set
        End Property

        '   ITarjetas.Cierre
        Public WriteOnly Property MultiEmp As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.MultiEmp
            Set(value As Integer)
                ' MULTIEMP goes through SetCampo_Integer.
                _MultiEmp = value
                _MultiEmpSeteado = True
            End Set
        End Property

        '   ITarjetas.Cierre
        Public WriteOnly Property ProcesadorId As Integer Implements ITransActAPI_Tarjetas_v400.ICierreLote.ProcesadorId
            Set(value As Integer)
                ' Any integer, zero included, raises the flag.
                _ProcesadorId = value
                _ProcesadorIdSeteado = True
            End Set
        End Property

        '   ITarjetas.Cierre
        Public WriteOnly Property CierreCentralizado As Boolean Implements ITransActAPI_Tarjetas_v400.ICierreLote.CierreCentralizado
            Set(value As Boolean)
                _CierreCentralizado = value
                _CierreCentralizadoSeteado = True
            End Set
        End Property

        '   ITarjetas.Cierre
        Public WriteOnly Property EmpHash As String Implements ITransActAPI_Tarjetas_v400.ICierreLote.EmpHash
            Set(value As String)
                ' Sent as text, unchecked.
                _EmpHash = value
                _EmpHashSeteado = True
            End Set
        End Property

        '   ITransActAPI_Tarjetas_v400.ICierreLote.ProcesarCierre
        Public Sub ProcesarCierre() Implements ITransActAPI_Tarjetas_v400.ICierreLote.ProcesarCierre
            ' Starts a closing. Errors never escape; they come back as a Respuesta with Finalizado
            ' True and the message in Estado. On success Respuesta carries FINALIZADO, ESTADO,
            ' TOKEN and the voucher, but DatosCierre stays empty; the totals arrive only through
            ' ConsultarEstadoCierre.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVOCADA DESDE -- ITransActAPI_Tarjetas_v400.ICierreLote.ProcesarCierre")
            Dim objCore As ITarjetas = Nothing
            Try

                Try
                    ' Waits before any field is sent.
                    _fachada.EsperarIntervaloMinimoEntreLlamadas()
                    objCore = New WelmeVo.API.NET.Core.Tarjetas()
                    ' Only progress is relayed. Closings have no Esc handler.
                    AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                    ' Respuesta is reset before fields are sent, so while the closing runs it
                    ' shows an empty, unfinished reply. The parameters themselves are not cleared.
                    LimpiarCierre()
                    ' Sends the configuration and the parameters set so far.
                    SetearCierre(objCore)
                    ' Starts the closing on the device.
                    objCore.ProcesarCierre()
                    CargarRespProcesarCierre(objCore)
                Catch ex As Exception
                    CargarRespuestaByException(ex)
                End Try
            Finally
                RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                ' Stamped on every path, so the first status query waits 2 s after this call ends.
                _fachada.ActualizarTmstUltimaLlamada()
            End Try
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ICierreLote.ProcesarCierre")
        End Sub

        '   ITransActAPI_Tarjetas_v400.ICierreLote.ConsultarEstadoCierre
        Public Function ConsultarEstadoCierre(ByVal TokenCierre As String) As Boolean Implements ITransActAPI_Tarjetas_v400.ICierreLote.ConsultarEstadoCierre
            ' Asks for the state of the closing with this token and loads the totals. This reply
            ' has no TokenCierre, so the caller must keep the token from ProcesarCierre for
            ' further queries. It returns False only on an error. A closing that is still running
            ' returns True with Finalizado False.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVOCADA DESDE -- ITransActAPI_Tarjetas_v400.ICierreLote.ConsultarEstadoCierre")
            Dim objCore As ITarjetas = Nothing
            Try
                ' Each poll waits the 2 s gap, so polling faster than that only blocks longer
                ' inside this call.
                _fachada.EsperarIntervaloMinimoEntreLlamadas()
                objCore = New WelmeVo.API.NET.Core.Tarjetas()
                AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                ' Sends the same parameters ProcesarCierre sent, which is why they are kept until
                ' the closing ends.
                SetearCierre(objCore)
                ' The token is passed as an argument, not written as a field.
                objCore.ConsultarEstadoCierre(TokenCierre)
                ' Builds the reply, totals included.
                CargarRespConsultarCierre(objCore)
                ' Parameters are cleared only when a successful query reports the closing
                ' finished. An error response also sets Finalizado but leaves the parameters in
                ' place, so the next closing on this object still sends them.
                If Respuesta.Finalizado Then
                    LimpiarParamsCierre()
                End If
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ICierreLote.ConsultarEstadoCierre True")
                ' True even when Finalizado is False, in which case the caller polls again with
                ' the same token.
                Return True
            Catch ex As Exception
                ' Sets Finalizado True while the method returns False, so the return value tells
                ' an error from a normal end.
                CargarRespuestaByException(ex)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ICierreLote.ConsultarEstadoCierre False")
                Return False
            Finally
                RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                ' Stamped after every poll.
                _fachada.ActualizarTmstUltimaLlamada()
            End Try
        End Function

#Region "PROCESAMIENTO CIERRE"

        ''' <summary>
        ''' MODIFICARCIERRE is sent only when ModificarProcesadorId is True, whereas the transaction
        ''' Modificar flags are sent whenever they were set. PROCID goes through the String setter,
        ''' so the integer is sent as text, with ModificarProcesadorId as its third argument.
        ''' </summary>
        Private Sub SetearCierre(objCore As WelmeVo.API.NET.Core.ICampos)
            _cfg.SetearConfig(objCore)
            ' The value goes through the String setter, so it is sent as the text "True".
            If _ModificarProcesadorId Then objCore.SetCampo_String("MODIFICARCIERRE", _ModificarProcesadorId, False)
            If _EmpCodSeteado Then objCore.SetCampo_String("EMPCOD", _EmpCod, False)
            If _TermCodSeteado Then objCore.SetCampo_String("TERMCOD", _TermCod, False)
            If _PDVIdSeteado Then objCore.SetCampo_String("PDVID", _PDVId, False)
            ' MULTIEMP goes through SetCampo_Integer.
            If _MultiEmpSeteado Then objCore.SetCampo_Integer("MULTIEMP", _MultiEmp, False)
            If _ProcesadorIdSeteado Then objCore.SetCampo_String("PROCID", _ProcesadorId, _ModificarProcesadorId)
            ' Boolean setter with False.
            If _CierreCentralizadoSeteado Then objCore.SetCampo_Boolean("CIERRECENTRALIZADO", _CierreCentralizado, False)
            If _EmpHashSeteado Then objCore.SetCampo_String("EMPHASH", _EmpHash, False)
        End Sub

        Private Sub CargarRespProcesarCierre(objCore As WelmeVo.API.NET.Core.ICampos)
            ' The new response starts with an empty DatosCierre list.
            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta
            Resp._RespFinalizado = objCore.GetCampo_Boolean("FINALIZADO")
            Resp._RespEstado = objCore.GetCampo_String("ESTADO")
            ' TOKEN is read only here.
            Resp._RespTokenCierre = objCore.GetCampo_String("TOKEN")
            Resp._RespVoucher = ObtenerLineasVoucherByString(objCore.GetCampo_String("DISVOUCHER"))
            Me.Respuesta = Resp
        End Sub

        ''' <summary>
        ''' The totals form a tree read depth-first from nested field collections. DATOSCIERRE holds
        ''' one entry per closing, followed by PRODUCTOSCIERRE, MONEDASCIERRE and PLANESCIERRE, and
        ''' under each plan NACIONALESCIERRE and EXTRANJERASCIERRE. List order follows the core's
        ''' collection order. A level with no items gives an empty array, never Nothing, because
        ''' every list is created together with its object.
        ''' </summary>
        Private Sub CargarRespConsultarCierre(objCore As WelmeVo.API.NET.Core.ICampos)
            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta
            Resp._RespFinalizado = objCore.GetCampo_Boolean("FINALIZADO")
            Resp._RespEstado = objCore.GetCampo_String("ESTADO")
            Resp._RespVoucher = ObtenerLineasVoucherByString(objCore.GetCampo_String("DISVOUCHER"))
            ' For Each casts each element of DATOSCIERRE to ICampos and builds one closing entry
            ' from it, in collection order.
            For Each itemDatosCierre As WelmeVo.API.NET.Core.ICampos In objCore.GetCampo_Coleccion("DATOSCIERRE")
                Resp._RespLstDatosCierre.Add(ObtenerRespCierreDatosCierre(itemDatosCierre))
            Next
            ' Published only after the whole tree is built.
            Me.Respuesta = Resp
        End Sub

        ''' <summary>
        ''' Splits the same way as in TarjetasTransaccion: on carriage returns only, with blank
        ''' input giving an empty list. Change both together if the voucher line format changes.
        ''' </summary>
        Private Function ObtenerLineasVoucherByString(Voucher As String) As Generic.List(Of String)
            Dim strLines As String()
            Dim Lines As New Generic.List(Of String)

            ' Trim of Nothing gives "", so Nothing returns an empty list.
            If Trim(Voucher) = "" Then
                Return Lines
            End If
            strLines = Voucher.Split(CChar(vbCr))
            For Each item As String In strLines
                Lines.Add(item)
            Next
            Return Lines

        End Function

        Private Function ObtenerRespCierreDatosCierre(DatosCierre As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta.TarjetasCierreLoteRespuestaDatosCierreLote
            ' The closing reply names the processor PROCESADORID, while SetearCierre sends it as
            ' PROCID.
            Resp._RespProcesadorId = DatosCierre.GetCampo_Integer("PROCESADORID")
            Resp._RespLote = DatosCierre.GetCampo_Long("LOTE")
            ' APROBADO here, APROBADA in transaction replies.
            Resp._RespAprobado = DatosCierre.GetCampo_Boolean("APROBADO")
            Resp._RespNroAutorizacion = DatosCierre.GetCampo_String("NROAUTORIZACION")
            Resp._RespCodRespuesta = DatosCierre.GetCampo_String("CODRESPADQ")
            Resp._RespMsgRespuesta = DatosCierre.GetCampo_String("MSGRESP")
            ' Built from the same record as this entry.
            Resp.Extendida = ObtenerRespCierreDatosCierreExtendida(DatosCierre)

            Return Resp

        End Function

        Private Function ObtenerRespCierreDatosCierreExtendida(DatosCierre As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta.TarjetasCierreLoteRespuestaDatosCierreLote.TarjetasCierreLoteRespuestaDatosCierreLoteExtendida

            ' FCHHORA, the same name transaction replies use.
            Resp._RespCierreFechaHora = DatosCierre.GetCampo_DateTime("FCHHORA")
            Resp._RespEmpresaRUT = DatosCierre.GetCampo_String("EMPRUT")
            Resp._RespEmpresaNombre = DatosCierre.GetCampo_String("EMPNOM")
            Resp._RespSucursalNombre = DatosCierre.GetCampo_String("SUCNOM")
            Resp._RespSucursalDireccion = DatosCierre.GetCampo_String("SUCDIR")
            Resp._RespMerchantID = DatosCierre.GetCampo_String("MID")
            Resp._RespTerminalID = DatosCierre.GetCampo_String("TID")

            Resp._RespCantVenta = DatosCierre.GetCampo_Integer("CANTVENTA")
            ' MONTO fields go through GetCampo_Long into Double.
            Resp._RespMontoVenta = DatosCierre.GetCampo_Long("MONTOVENTA")

            Resp._RespCantReversoVenta = DatosCierre.GetCampo_Integer("CANTREVERSOVENTA")
            Resp._RespMontoReversoVenta = DatosCierre.GetCampo_Long("MONTOREVERSOVENTA")

            Resp._RespCantAnulacion = DatosCierre.GetCampo_Integer("CANTANULACION")
            Resp._RespMontoAnulacion = DatosCierre.GetCampo_Long("MONTOANULACION")

            Resp._RespCantReversoAnulacion = DatosCierre.GetCampo_Integer("CANTREVERSOANULACION")
            Resp._RespMontoReversoAnulacion = DatosCierre.GetCampo_Long("MONTOREVERSOANULACION")

            Resp._RespCantDevolucion = DatosCierre.GetCampo_Integer("CANTDEVOLUCION")
            Resp._RespMontoDevolucion = DatosCierre.GetCampo_Long("MONTODEVOLUCION")

            Resp._RespCantReversoDevolucion = DatosCierre.GetCampo_Integer("CANTREVERSODEVOLUCION")
            Resp._RespMontoReversoDevolucion = DatosCierre.GetCampo_Long("MONTOREVERSODEVOLUCION")

            ' Each product record is built together with its nested currencies.
            For Each itemProductoCierre As WelmeVo.API.NET.Core.ICampos In DatosCierre.GetCampo_Coleccion("PRODUCTOSCIERRE")
                Resp._RespLstProductos.Add(ObtenerRespCierreDatosCierreExtendidaProducto(itemProductoCierre))
            Next

            Return Resp

        End Function

        Private Function ObtenerRespCierreDatosCierreExtendidaProducto(ProductoCierre As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta.TarjetasCierreLoteRespuestaDatosCierreLote.TarjetasCierreLoteRespuestaDatosCierreLoteExtendida.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProducto

            ' ADQID and ADQNOM fill TarjetaId and TarjetaNombre, as in transaction replies.
            Resp._RespTarjetaId = ProductoCierre.GetCampo_Integer("ADQID")
            Resp._RespTarjetaNombre = ProductoCierre.GetCampo_String("ADQNOM")
            ' ADQPRODID and ADQPRODNOM.
            Resp._RespProductoId = ProductoCierre.GetCampo_Integer("ADQPRODID")
            Resp._RespProductoNombre = ProductoCierre.GetCampo_String("ADQPRODNOM")
            Resp._RespTarjetaTipo = ProductoCierre.GetCampo_String("TARJETATIPO")
            Resp._RespTarjetaPrestaciones = ProductoCierre.GetCampo_Boolean("TARJETAPRESTACIONES")
            Resp._RespTarjetaAlimentacion = ProductoCierre.GetCampo_Boolean("TARJETAALIMENTACION")

            For Each itemMonedaCierre As WelmeVo.API.NET.Core.ICampos In ProductoCierre.GetCampo_Coleccion("MONEDASCIERRE")
                Resp._RespLstMonedas.Add(ObtenerRespCierreDatosCierreExtendidaMoneda(itemMonedaCierre))
            Next

            Return Resp

        End Function

        Private Function ObtenerRespCierreDatosCierreExtendidaMoneda(MonedaCierre As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta.TarjetasCierreLoteRespuestaDatosCierreLote.TarjetasCierreLoteRespuestaDatosCierreLoteExtendida.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProducto.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMoneda

            ' MONEDA.
            Resp._RespMonedaISO = MonedaCierre.GetCampo_String("MONEDA")
            Resp._RespSubTotalCantMoneda = MonedaCierre.GetCampo_Integer("SUBTOTALCANTMONEDA")
            ' SUBTOTALMONTOMONEDA goes through GetCampo_Long.
            Resp._RespSubTotalMontoMoneda = MonedaCierre.GetCampo_Long("SUBTOTALMONTOMONEDA")

            ' Each currency holds its plans.
            For Each itemPlanCierre As WelmeVo.API.NET.Core.ICampos In MonedaCierre.GetCampo_Coleccion("PLANESCIERRE")
                Resp._RespLstPlanes.Add(ObtenerRespCierreDatosCierreExtendidaPlan(itemPlanCierre))
            Next

            Return Resp

        End Function

        Private Function ObtenerRespCierreDatosCierreExtendidaPlan(PlanCierre As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta.TarjetasCierreLoteRespuestaDatosCierreLote.TarjetasCierreLoteRespuestaDatosCierreLoteExtendida.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProducto.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMoneda.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlan

            ' PLANID here, PLAN in transaction replies.
            Resp._RespPlanId = PlanCierre.GetCampo_Integer("PLANID")
            ' PLANNOMBRE here, PLANNOM in transaction replies.
            Resp._RespPlanNombre = PlanCierre.GetCampo_String("PLANNOMBRE")
            Resp._RespPlanNroPlan = PlanCierre.GetCampo_Integer("PLANADQPLAN")
            Resp._RespPlanNroTipoPlan = PlanCierre.GetCampo_Integer("PLANADQTIPOPLAN")
            ' MID per plan.
            Resp._RespPlanMerchantID = PlanCierre.GetCampo_String("MID")
            Resp._RespSubTotalCantPlan = PlanCierre.GetCampo_Integer("SUBTOTALCANTPLAN")
            Resp._RespSubTotalMontoPlan = PlanCierre.GetCampo_Long("SUBTOTALMONTOPLAN")
            Resp._RespSubTotalDecretoLeyPlan = PlanCierre.GetCampo_Long("SUBTOTALDECRETOLEYPLAN")
            ' National entries come first.
            For Each itemDecretoCierre As WelmeVo.API.NET.Core.ICampos In PlanCierre.GetCampo_Coleccion("NACIONALESCIERRE")
                Resp._RespLstNacionales.Add(ObtenerRespCierreDatosCierreExtendidaDecretoLey(itemDecretoCierre))
            Next
            ' Foreign entries use the same builder, so both lists have the same shape.
            For Each itemDecretoCierre As WelmeVo.API.NET.Core.ICampos In PlanCierre.GetCampo_Coleccion("EXTRANJERASCIERRE")
                Resp._RespLstExtranjeras.Add(ObtenerRespCierreDatosCierreExtendidaDecretoLey(itemDecretoCierre))
            Next

            Return Resp

        End Function

        ''' <summary>
        ''' The sale, Anulacion and Devolucion totals of one DecretoLey entry are read from the same
        ''' field record as that entry's subtotals.
        ''' </summary>
        Private Function ObtenerRespCierreDatosCierreExtendidaDecretoLey(DecretoLeyCierre As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta.TarjetasCierreLoteRespuestaDatosCierreLote.TarjetasCierreLoteRespuestaDatosCierreLoteExtendida.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProducto.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMoneda.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlan.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecreto
            Resp._RespDecretoLeyAplicado = DecretoLeyCierre.GetCampo_Boolean("DECRETOLEYAPLICADO")
            Resp._RespDecretoLeyNro = DecretoLeyCierre.GetCampo_String("DECRETOLEYNRO")
            Resp._RespSubTotalCantDecreto = DecretoLeyCierre.GetCampo_Integer("SUBTOTALCANTDECRETO")
            Resp._RespSubTotalMontoDecreto = DecretoLeyCierre.GetCampo_Long("SUBTOTALMONTODECRETO")
            Resp.Venta = ObtenerRespCierreDatosCierreExtendidaDecretoLeyVenta(DecretoLeyCierre)
            Resp.Anulacion = ObtenerRespCierreDatosCierreExtendidaDecretoLeyAnulacion(DecretoLeyCierre)
            Resp.Devolucion = ObtenerRespCierreDatosCierreExtendidaDecretoLeyDevolucion(DecretoLeyCierre)

            Return Resp

        End Function

        Private Function ObtenerRespCierreDatosCierreExtendidaDecretoLeyVenta(DecretoLeyCierre As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosVentas


            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta.TarjetasCierreLoteRespuestaDatosCierreLote.TarjetasCierreLoteRespuestaDatosCierreLoteExtendida.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProducto.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMoneda.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlan.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecreto.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecretoVenta
            ' The field names carry a PLAN prefix and a VENTA suffix. The reversal counterparts
            ' add REVERSO.
            Resp._RespPlanCantVenta = DecretoLeyCierre.GetCampo_Integer("PLANCANTVENTA")
            Resp._RespPlanMontoVenta = DecretoLeyCierre.GetCampo_Long("PLANMONTOVENTA")
            Resp._RespPlanMontoPropinaVenta = DecretoLeyCierre.GetCampo_Long("PLANMONTOPROPINAVENTA")
            Resp._RespPlanMontoCashbackVenta = DecretoLeyCierre.GetCampo_Long("PLANMONTOCASHBACKVENTA")
            Resp._RespPlanMontoDecretoLeyVenta = DecretoLeyCierre.GetCampo_Long("PLANMONTODECRETOLEYVENTA")

            Resp._RespPlanCantReversoVenta = DecretoLeyCierre.GetCampo_Integer("PLANCANTREVERSOVENTA")
            Resp._RespPlanMontoReversoVenta = DecretoLeyCierre.GetCampo_Long("PLANMONTOREVERSOVENTA")
            Resp._RespPlanMontoPropinaReversoVenta = DecretoLeyCierre.GetCampo_Long("PLANMONTOPROPINAREVERSOVENTA")
            Resp._RespPlanMontoCashbackReversoVenta = DecretoLeyCierre.GetCampo_Long("PLANMONTOCASHBACKREVERSOVENTA")
            Resp._RespPlanMontoDecretoLeyReversoVenta = DecretoLeyCierre.GetCampo_Long("PLANMONTODECRETOLEYREVERSOVENTA")

            Return Resp

        End Function

        Private Function ObtenerRespCierreDatosCierreExtendidaDecretoLeyAnulacion(DecretoLeyCierre As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosAnulaciones

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta.TarjetasCierreLoteRespuestaDatosCierreLote.TarjetasCierreLoteRespuestaDatosCierreLoteExtendida.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProducto.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMoneda.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlan.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecreto.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecretoAnulacion
            ' Same naming pattern, with ANULACION.
            Resp._RespPlanCantAnulacion = DecretoLeyCierre.GetCampo_Integer("PLANCANTANULACION")
            Resp._RespPlanMontoAnulacion = DecretoLeyCierre.GetCampo_Long("PLANMONTOANULACION")
            Resp._RespPlanMontoPropinaAnulacion = DecretoLeyCierre.GetCampo_Long("PLANMONTOPROPINAANULACION")
            Resp._RespPlanMontoCashbackAnulacion = DecretoLeyCierre.GetCampo_Long("PLANMONTOCASHBACKANULACION")
            Resp._RespPlanMontoDecretoLeyAnulacion = DecretoLeyCierre.GetCampo_Long("PLANMONTODECRETOLEYANULACION")

            Resp._RespPlanCantReversoAnulacion = DecretoLeyCierre.GetCampo_Integer("PLANCANTREVERSOANULACION")
            Resp._RespPlanMontoReversoAnulacion = DecretoLeyCierre.GetCampo_Long("PLANMONTOREVERSOANULACION")
            Resp._RespPlanMontoPropinaReversoAnulacion = DecretoLeyCierre.GetCampo_Long("PLANMONTOPROPINAREVERSOANULACION")
            Resp._RespPlanMontoCashbackReversoAnulacion = DecretoLeyCierre.GetCampo_Long("PLANMONTOCASHBACKREVERSOANULACION")
            Resp._RespPlanMontoDecretoLeyReversoAnulacion = DecretoLeyCierre.GetCampo_Long("PLANMONTODECRETOLEYREVERSOANULACION")

            Return Resp

        End Function

        Private Function ObtenerRespCierreDatosCierreExtendidaDecretoLeyDevolucion(DecretoLeyCierre As WelmeVo.API.NET.Core.ICampos) As ITransActAPI_Tarjetas_v400.ICierreLote.IRespuesta.IDatosCierre.IDatosCierreExtendida.IDatosProducto.IDatosProductoMoneda.IDatosProductoMonedaPlan.IDatosProductoMonedaPlanDecretos.IDatosProductoMonedaPlanDecretosDevoluciones

            Dim Resp As New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta.TarjetasCierreLoteRespuestaDatosCierreLote.TarjetasCierreLoteRespuestaDatosCierreLoteExtendida.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProducto.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMoneda.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlan.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecreto.TarjetasCierreLoteRespuestaDatosCierreLoteExtendidaProductoMonedaPlanDecretoDevolucion

            ' Same naming pattern, with DEVOLUCION.
            Resp._RespPlanCantDevolucion = DecretoLeyCierre.GetCampo_Integer("PLANCANTDEVOLUCION")
            Resp._RespPlanMontoDevolucion = DecretoLeyCierre.GetCampo_Long("PLANMONTODEVOLUCION")
            Resp._RespPlanMontoPropinaDevolucion = DecretoLeyCierre.GetCampo_Long("PLANMONTOPROPINADEVOLUCION")
            Resp._RespPlanMontoCashbackDevolucion = DecretoLeyCierre.GetCampo_Long("PLANMONTOCASHBACKDEVOLUCION")
            Resp._RespPlanMontoDecretoLeyDevolucion = DecretoLeyCierre.GetCampo_Long("PLANMONTODECRETOLEYDEVOLUCION")

            Resp._RespPlanCantReversoDevolucion = DecretoLeyCierre.GetCampo_Integer("PLANCANTREVERSODEVOLUCION")
            Resp._RespPlanMontoReversoDevolucion = DecretoLeyCierre.GetCampo_Long("PLANMONTOREVERSODEVOLUCION")
            Resp._RespPlanMontoPropinaReversoDevolucion = DecretoLeyCierre.GetCampo_Long("PLANMONTOPROPINAREVERSODEVOLUCION")
            Resp._RespPlanMontoCashbackReversoDevolucion = DecretoLeyCierre.GetCampo_Long("PLANMONTOCASHBACKREVERSODEVOLUCION")
            Resp._RespPlanMontoDecretoLeyReversoDevolucion = DecretoLeyCierre.GetCampo_Long("PLANMONTODECRETOLEYREVERSODEVOLUCION")

            Return Resp

        End Function

        Private Sub LimpiarCierre()
            ' Only the response is reset. The parameters stay for the closing about to start.
            Respuesta = New TransActAPI_Tarjetas_v400.TarjetasCierreLote.TarjetasCierreLoteRespuesta
        End Sub

        ''' <summary>
        ''' PDVId is not cleared here, so it carries over to the next closing.
        ''' </summary>
        Private Sub LimpiarParamsCierre()
            ' Strings go back to "" and flags are cleared. After a finished closing, only the
            ' configuration and PDVId are sent until parameters are set again.
            _EmpCod = ""
            _EmpCodSeteado = False
            _TermCod = ""
            _TermCodSeteado = False
            _MultiEmp = 0
            _MultiEmpSeteado = False
            _ProcesadorId = 0
            _ProcesadorIdSeteado = False
            _CierreCentralizado = False
            _CierreCentralizadoSeteado = False
            _EmpHash = ""
            _EmpHashSeteado = False
            ' atributos sin seteo previo
            _ModificarProcesadorId = False
            ' After this, MODIFICARCIERRE is not sent, and PROCID goes back to being unsent.
            _ModificarProcesadorIdSeteado = False
        End Sub

#End Region

        ''' <summary>
        ''' Marks the closing as finished and puts the error text in Estado, so a caller polling
        ''' until Finalizado also stops on errors. The caller must check Estado to tell an error
        ''' from a normal end. TokenCierre stays Nothing.
        ''' </summary>
        Private Sub CargarRespuestaByException(ex As Exception)
            Dim Resp As New TarjetasCierreLoteRespuesta
            Resp._RespFinalizado = True
            ' The innermost message, in capitals.
            Resp._RespEstado = ex.GetBaseException.Message.ToUpper
            Respuesta = Resp
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Reprint command. It sends the configuration, plus EmpCod, TermCod and PDVId when they are
    ''' set on this object.
    ''' </summary>
    Private Class TarjetasImpresion
        Implements ITransActAPI_Tarjetas_v400.IImpresion

        ''' <summary>
        ''' The shared settings object.
        ''' </summary>
        Private _cfg As TarjetasConfiguracion
        Private _fachada As TransActAPI_Tarjetas_v400
        Friend _EmpCod As String
        Friend _EmpCodSeteado As Boolean
        Friend _TermCod As String
        Friend _TermCodSeteado As Boolean
        Friend _PDVId As String
        Friend _PDVIdSeteado As Boolean

        ''' <summary>
        ''' Progress events from a reprint.
        ''' </summary>
        Public Event ReporteDeAvance(Mensaje As String) Implements ITransActAPI_Tarjetas_v400.IImpresion.ReporteDeAvance

        Private Sub evtReporteDeAvance(Mensaje As String)
            RaiseEvent ReporteDeAvance(Mensaje)
        End Sub

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.Impresion.Respuesta"

        ''' <summary>
        ''' The response holds only a message.
        ''' </summary>
        Friend Class TarjetasImpresionRespuesta
            Implements ITransActAPI_Tarjetas_v400.IImpresion.IRespuesta

            Friend _RespMsgRespuesta As String

            Public ReadOnly Property MsgRespuesta As String Implements ITransActAPI_Tarjetas_v400.IImpresion.IRespuesta.MsgRespuesta
                Get
                    Return _RespMsgRespuesta
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Replaced on every call.
        ''' </summary>
        Public Property Respuesta As ITransActAPI_Tarjetas_v400.IImpresion.IRespuesta Implements ITransActAPI_Tarjetas_v400.IImpresion.Respuesta

#End Region

#Region "IMPLEMENTACION DE LOS METODOS DE LA INTERFAZ ITarjetas.Impresion"

        '   THIS
        Friend Sub New(ByVal cfg As TarjetasConfiguracion, ByVal fachada As TransActAPI_Tarjetas_v400)
            ' Starts with MsgRespuesta Nothing, which differs from the "" written on success.
            Respuesta = New TarjetasImpresionRespuesta
            _cfg = cfg
            _fachada = fachada
        End Sub

        '   ITarjetas.Impresion
        Public WriteOnly Property EmpCod As String Implements ITransActAPI_Tarjetas_v400.IImpresion.EmpCod
            Set(value As String)
                ' No guard. The value stays until set again.
                _EmpCod = value
                _EmpCodSeteado = True
            End Set
        End Property

        '   ITarjetas.Impresion
        Public WriteOnly Property TermCod As String Implements ITransActAPI_Tarjetas_v400.IImpresion.TermCod
            Set(value As String)
                _TermCod = value
                _TermCodSeteado = True
            End Set
        End Property

        '   ITarjetas.Impresion
        Public WriteOnly Property PDVId As String Implements ITransActAPI_Tarjetas_v400.IImpresion.PDVId
            Set(value As String)
                _PDVId = value
                _PDVIdSeteado = True
            End Set
        End Property

        '   ITarjetas.Impresion.ReImprimir 
        Public Function ReImprimir() As Boolean Implements ITransActAPI_Tarjetas_v400.IImpresion.ReImprimir
            ' On success Respuesta.MsgRespuesta is empty. On error it holds the innermost
            ' exception message in capitals, and the method returns False.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVOCADA DESDE -- ITransActAPI_Tarjetas_v400.IImpresion.ReImprimir")
            Dim objCore As ITarjetas = Nothing
            Try
                ' Waits before the core object is built.
                _fachada.EsperarIntervaloMinimoEntreLlamadas()
                objCore = New WelmeVo.API.NET.Core.Tarjetas()
                ' Only progress is relayed. A reprint has no Esc handler.
                AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                ' Sends the configuration and the identity fields.
                SetearTransaccion(objCore)
                ' The reprint call. Its reply fields are not read.
                objCore.Reimprimir()
                CargarRespReimpresionOK(objCore)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.IImpresion.ReImprimir True")
                Return True
            Catch ex As Exception
                ' The innermost message goes into MsgRespuesta.
                CargarRespuestaByException(ex)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.IImpresion.ReImprimir False")
                Return False
            Finally
                RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                ' Stamped after success and after failure.
                _fachada.ActualizarTmstUltimaLlamada()
            End Try
        End Function

#End Region

#Region "PROCESAMIENTO DE IMPRESION"

        Private Sub SetearTransaccion(objCore As WelmeVo.API.NET.Core.ICampos)
            ' Configuration first, then only the identity fields. No MULTIEMP is sent, unlike in
            ' LectorTarjeta.
            _cfg.SetearConfig(objCore)
            If _EmpCodSeteado Then objCore.SetCampo_String("EMPCOD", _EmpCod, False)
            If _TermCodSeteado Then objCore.SetCampo_String("TERMCOD", _TermCod, False)
            If _PDVIdSeteado Then objCore.SetCampo_String("PDVID", _PDVId, False)
        End Sub

        ''' <summary>
        ''' The core's reply is not read here; success is shown as an empty message.
        ''' </summary>
        Private Sub CargarRespReimpresionOK(objCore As ICampos)
            Dim Resp As New TarjetasImpresionRespuesta
            ' "" serves as the success marker.
            Resp._RespMsgRespuesta = ""
            Respuesta = Resp
        End Sub

        Private Sub LimpiarTransaccion()
            _EmpCod = ""
            _EmpCodSeteado = False
            _TermCod = ""
            _TermCodSeteado = False
            Respuesta = New TarjetasImpresionRespuesta
        End Sub

        Private Sub CargarRespuestaByException(ex As Exception)
            Dim Resp As New TarjetasImpresionRespuesta
            ' The innermost message, in capitals.
            Resp._RespMsgRespuesta = ex.GetBaseException.Message.ToUpper
            Respuesta = Resp
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Raw card reader. Its fields are separate from those on Transaccion, so EmpCod, TermCod,
    ''' PDVId and MultiEmp must be set on this object as well.
    ''' </summary>
    Private Class TarjetasLector
        Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta

#Region "ATRIBUTOS DE LOS CAMPOS GRABADOS"

        ''' <summary>
        ''' The identity fields. CancelarOperacion also reads them.
        ''' </summary>
        Friend _EmpCod As String
        Friend _EmpCodSeteado As Boolean
        Friend _TermCod As String
        Friend _TermCodSeteado As Boolean
        Friend _PDVId As String
        Friend _PDVIdSeteado As Boolean
        Friend _MultiEmp As Integer
        Friend _MultiEmpSeteado As Boolean

#End Region

#Region "ATRIBUTOS DE ALCANCE INTERNO DE LA CLASE"

        Private _cfg As TarjetasConfiguracion
        Private _fachada As TransActAPI_Tarjetas_v400

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.LectorTarjeta.Respuesta"

        Friend Class TarjetasLectorRespuesta
            Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.IRespuesta

            Friend _RespCodRespuesta As String
            Friend _RespMsgRespuesta As String
            ''' <summary>
            ''' Decoded from hex before it is stored.
            ''' </summary>
            Friend _RespTrack2 As String
            Friend _RespTrack1 As String
            Friend _RespTrack3 As String

            Public ReadOnly Property CodRespuesta As String Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.IRespuesta.CodRespuesta
                Get
                    Return _RespCodRespuesta
                End Get
            End Property

            Public ReadOnly Property MsgRespuesta As String Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.IRespuesta.MsgRespuesta
                Get
                    Return _RespMsgRespuesta
                End Get
            End Property

            Public ReadOnly Property Track2 As String Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.IRespuesta.Track2
                Get
                    Return _RespTrack2
                End Get
            End Property

            Public ReadOnly Property Track1 As String Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.IRespuesta.Track1
                Get
                    Return _RespTrack1
                End Get
            End Property

            Public ReadOnly Property Track3 As String Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.IRespuesta.Track3
                Get
                    Return _RespTrack3
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Replaced on every call.
        ''' </summary>
        Public Property Respuesta As ITransActAPI_Tarjetas_v400.ILectorTarjeta.IRespuesta Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.Respuesta

#End Region

#Region "EVENTOS DE LA INTERFAZ ITarjetas.LectorTarjeta"

        Private Sub evtReporteDeAvance(Mensaje As String)
            ' Relays progress from the reader's core object.
            RaiseEvent ReporteDeAvance(Mensaje)
        End Sub

        Private Sub evtReporteEscPressReportarAvance()
            ' The reader's own CancelarOperacion, which uses this reader's identity fields.
            CancelarOperacion()
        End Sub

        Public Event ReporteDeAvance(Mensaje As String) Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.ReporteDeAvance

#End Region

#Region "IMPLEMENTACION DE LOS METODOS DE LA INTERFAZ ITarjetas.Lector"

        '   THIS
        Friend Sub New(ByVal cfg As TarjetasConfiguracion, ByVal fachada As TransActAPI_Tarjetas_v400)
            ' Starts with an empty response.
            Respuesta = New TarjetasLectorRespuesta
            _cfg = cfg
            _fachada = fachada
        End Sub

        '   ITarjetas.Tarjetas.LeerTarjeta
        Public WriteOnly Property EmpCod As String Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.EmpCod
            Set(value As String)
                ' No guard. Nothing or "" is still sent.
                _EmpCod = value
                _EmpCodSeteado = True
            End Set
        End Property

        '   ITarjetas.Tarjetas.LeerTarjeta
        Public WriteOnly Property TermCod As String Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.TermCod
            Set(value As String)
                _TermCod = value
                _TermCodSeteado = True
            End Set
        End Property

        '   ITarjetas.Tarjetas.LeerTarjeta
        Public WriteOnly Property PDVId As String Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.PDVId
            Set(value As String)
                _PDVId = value
                _PDVIdSeteado = True
            End Set
        End Property

        '   ITarjetas.LectorTarjeta.MultiEmp
        Public WriteOnly Property MultiEmp As Integer Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.MultiEmp
            Set(value As Integer)
                ' MULTIEMP goes through SetCampo_Integer.
                _MultiEmp = value
                _MultiEmpSeteado = True
            End Set
        End Property

        '   ITarjetas.LectorTarjeta.LeerTarjeta
        Public Function LeerTarjeta() As Boolean Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.LeerTarjeta
            ' Reads the card tracks into Respuesta. Unlike the other commands, it creates the core
            ' object and attaches the handlers before the minimum-interval wait, but the wait
            ' still comes before any field is sent. A track that is not valid hex makes the whole
            ' read fail.
            WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API INVOCADA DESDE -- ITransActAPI_Tarjetas_v400.ILectorTarjeta.LeerTarjeta")
            Dim objCore As ITarjetas = Nothing
            Try

                objCore = New WelmeVo.API.NET.Core.Tarjetas()
                AddHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                AddHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                ' Waits before any field is sent.
                _fachada.EsperarIntervaloMinimoEntreLlamadas()
                ' Sends the configuration and the identity fields.
                SetearTransaccion(objCore)
                ' Reads the card.
                objCore.LeerTarjeta()
                ' Decodes the tracks. A FormatException from HexToString falls into the Catch
                ' below.
                CargarRespTransaccion(objCore)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ILectorTarjeta.LeerTarjeta True")
                Return True
            Catch ex As Exception
                ' Code "TS" and the innermost message.
                CargarRespuestaByException(ex)
                WelmeVo.API.NET.Core.Tarjetas.EscribirTraza("API REGRESA DESDE -- ITransActAPI_Tarjetas_v400.ILectorTarjeta.LeerTarjeta False")
                Return False
            Finally
                RemoveHandler objCore.ReporteDeAvance, AddressOf evtReporteDeAvance
                RemoveHandler objCore.ReporteEscPressReportarAvance, AddressOf evtReporteEscPressReportarAvance
                ' Stamped after every read.
                _fachada.ActualizarTmstUltimaLlamada()
            End Try
        End Function

        '   ITarjetas.Tarjetas.CancelarOperacion
        Public Sub CancelarOperacion() Implements ITransActAPI_Tarjetas_v400.ILectorTarjeta.CancelarOperacion
            ' Same as TarjetasTransaccion.CancelarOperacion, but EmpCod, TermCod and PDVId come
            ' from this reader object. All errors are swallowed.
            Try

                ' Reads the settings now.
                Dim POSTipo As Integer = _cfg.POSTipo
                Dim POSTipoCnx As Integer = _cfg.POSTipoCnx
                ' Read from _EmpCod without checking its flag.
                Dim EmpCod As String = _EmpCod
                Dim TermCod As String = _TermCod
                Dim PDVId As String = _PDVId
                Dim POSDireccionIP As String = _cfg.POSDireccionIP
                Dim POSPuerto As Integer = _cfg.POSPuerto
                Dim POSSegsTimeout As Integer = _cfg.POSSegsTimeout
                Dim ModoEmulacion As Boolean = _cfg.ModoEmulacion
                Dim GUIPermiteCancelar As Integer = _cfg.GUI.PermiteCancelar
                ' The same version text as in the transaction's cancel.
                Dim VersionCodigo As String = Trim(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion).Replace(",", ".")

                ' The same constructor call as in the transaction's cancel.
                Dim objOp As New TransActOperaciones(VersionCodigo, POSTipo, POSTipoCnx, EmpCod, TermCod, PDVId, POSDireccionIP, POSPuerto, POSSegsTimeout, ModoEmulacion, GUIPermiteCancelar)
                objOp.CancelarOperacion()

            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "PROCESAMIENTO DE LECTURA TARJETA"

        Private Sub SetearTransaccion(objCore As WelmeVo.API.NET.Core.ICampos)
            ' Configuration first.
            _cfg.SetearConfig(objCore)
            If _EmpCodSeteado Then objCore.SetCampo_String("EMPCOD", _EmpCod, False)
            If _TermCodSeteado Then objCore.SetCampo_String("TERMCOD", _TermCod, False)
            If _PDVIdSeteado Then objCore.SetCampo_String("PDVID", _PDVId, False)
            ' MULTIEMP goes through SetCampo_Integer.
            If _MultiEmpSeteado Then objCore.SetCampo_Integer("MULTIEMP", _MultiEmp, False)
        End Sub

        Private Sub CargarRespTransaccion(objCore As WelmeVo.API.NET.Core.ICampos)
            Dim Resp As New TarjetasLectorRespuesta
            ' The reader's code comes from CODRESP, not from CODRESPADQ as it does for
            ' transactions. Errors raised inside this class use the fixed code "TS".
            Resp._RespCodRespuesta = objCore.GetCampo_String("CODRESP")
            ' MSGRESP.
            Resp._RespMsgRespuesta = objCore.GetCampo_String("MSGRESP")
            ' The tracks arrive as hex text and are decoded to characters here.
            Resp._RespTrack2 = HexToString(objCore.GetCampo_String("TRACK2"))
            ' Track 1 is decoded the same way as track 2.
            Resp._RespTrack1 = HexToString(objCore.GetCampo_String("TRACK1"))
            Resp._RespTrack3 = HexToString(objCore.GetCampo_String("TRACK3"))
            ' Published last.
            Respuesta = Resp
        End Sub

        Private Sub LimpiarTransaccion()
            _EmpCod = ""
            _EmpCodSeteado = False
            _TermCod = ""
            _TermCodSeteado = False
            _MultiEmp = 0
            _MultiEmpSeteado = False
            Respuesta = New TarjetasLectorRespuesta
        End Sub

        Private Sub CargarRespuestaByException(ex As Exception)
            Dim Resp As New TarjetasLectorRespuesta
            ' The fixed "TS" code.
            Resp._RespCodRespuesta = "TS"
            Resp._RespMsgRespuesta = ex.GetBaseException.Message.ToUpper
            Respuesta = Resp
        End Sub

        ''' <summary>
        ''' Turns pairs of hex digits into characters: "4142" gives "AB". An odd trailing digit is
        ''' ignored, so "414" gives "A". Blank or Nothing input gives "". A pair that is not hex
        ''' throws a FormatException, which makes LeerTarjeta fail with that message. Chr maps byte
        ''' values above 127 through the current ANSI code page, so such bytes can decode
        ''' differently under different regional settings.
        ''' </summary>
        Private Function HexToString(ByVal hex As String) As String
            ' Trim of Nothing yields "", so Nothing returns "".
            If Trim(hex) = "" Then
                Return ""
            End If

            ' The capacity is half the input length, the most characters the loop can produce.
            Dim sb As New System.Text.StringBuilder(hex.Length \ 2)

            ' The upper bound hex.Length - 2 stops before a lone last digit. For length 5, i takes
            ' 0 and 2, and digit 4 is ignored. For length 1 the range 0 To -1 is empty, so the
            ' result is "".
            For i As Integer = 0 To hex.Length - 2 Step 2
                ' Convert.ToByte with base 16 accepts upper and lower case digits, so "4a" and
                ' "4A" both give "J". Chr then gives the character for that byte.
                sb.Append(Chr(Convert.ToByte(hex.Substring(i, 2), 16)))
            Next
            ' Returns the decoded characters.
            Return sb.ToString()
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds the settings shared by all commands. SetearConfig sends every property on every
    ''' command, with no Seteado flags, so the -1 and "" defaults reach the core unchanged when the
    ''' caller leaves them unset.
    ''' </summary>
    Private Class TarjetasConfiguracion
        Implements ITransActAPI_Tarjetas_v400.IConfiguracion

#Region "ATRIBUTOS CON SETEO DE VALORES POR DEFAULT"

        'Alcance Publico
        Public Property ModoEmulacion As Boolean Implements ITransActAPI_Tarjetas_v400.IConfiguracion.ModoEmulacion
        ''' <summary>
        ''' Defaults to -1 and is sent as text through SetCampo_String.
        ''' </summary>
        Public Property POSTipo As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.POSTipo
        Public Property POSTipoCnx As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.POSTipoCnx
        ''' <summary>
        ''' Sent as POSDIRECCION.
        ''' </summary>
        Public Property POSDireccionIP As String Implements ITransActAPI_Tarjetas_v400.IConfiguracion.POSDireccionIP
        ''' <summary>
        ''' POSPUERTO, sent as an Integer.
        ''' </summary>
        Public Property POSPuerto As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.POSPuerto
        Public Property POSSegsTimeout As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.POSSegsTimeout
        Public Property GUI As ITransActAPI_Tarjetas_v400.IConfiguracion.IGUI Implements ITransActAPI_Tarjetas_v400.IConfiguracion.GUI
        Public Property Impresion As ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion Implements ITransActAPI_Tarjetas_v400.IConfiguracion.Impresion
        ''' <summary>
        ''' Sent as URLCONCENTRADOR, "" by default.
        ''' </summary>
        Public Property URLConcentrador As String Implements ITransActAPI_Tarjetas_v400.IConfiguracion.URLConcentrador
        ''' <summary>
        ''' Sent as TOLECTTARJFACTURA, -1 by default.
        ''' </summary>
        Public Property SegTimeoutLecturaTarjFactura As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.SegTimeoutLecturaTarjFactura

        '   THIS
        Sub New()
            ' ModoEmulacion is not assigned here, so it starts False, the Boolean default.
            POSTipo = -1
            POSTipoCnx = -1
            POSDireccionIP = ""
            POSPuerto = -1
            POSSegsTimeout = -1
            ' GUI and Impresion are created here, and both have public setters.
            GUI = New TarjetasConfiguracionGUI
            Impresion = New TarjetasConfiguracionImpresion
            URLConcentrador = ""
            SegTimeoutLecturaTarjFactura = -1
        End Sub

        '   IConfiguracion
        Public Sub SetearConfig(objCore As ICampos)
            ' Runs first inside every Setear method of the four command classes, before any
            ' command field is written.
            Dim strVersionCodigo As String = VersionLibreria()
            ' CInt of the digit-only text from VersionLibreria; for example, "10203" is sent as
            ' 10203.
            objCore.SetCampo_Integer("APIVER", CInt(strVersionCodigo), False)
            ' MODOEMULACION goes through SetCampo_Boolean.
            objCore.SetCampo_Boolean("MODOEMULACION", ModoEmulacion, False)
            ' POSTIPO and POSTIPOCNX are Integer properties sent through the String setter, so -1
            ' goes out as "-1".
            objCore.SetCampo_String("POSTIPO", POSTipo, False)
            objCore.SetCampo_String("POSTIPOCNX", POSTipoCnx, False)
            ' POSDIRECCION.
            objCore.SetCampo_String("POSDIRECCION", POSDireccionIP, False)
            ' The port and the timeout go through SetCampo_Integer.
            objCore.SetCampo_Integer("POSPUERTO", POSPuerto, False)
            objCore.SetCampo_Integer("POSSEGSTIMEOUT", POSSegsTimeout, False)
            objCore.SetCampo_String("URLCONCENTRADOR", URLConcentrador, False)
            objCore.SetCampo_Integer("TOLECTTARJFACTURA", SegTimeoutLecturaTarjFactura, False)
            'GUI
            objCore.SetCampo_Integer("GUITIPO", GUI.GUITipo, False)
            objCore.SetCampo_Integer("GUIMODO", GUI.GUIModo, False)
            objCore.SetCampo_Boolean("GUIMOSTRARTOUCHPAD", GUI.GUIMostrarTouchPad, False)
            objCore.SetCampo_Integer("GUIPOSICIONX", GUI.GUIPosicionX, False)
            objCore.SetCampo_Integer("GUIPOSICIONY", GUI.GUIPosicionY, False)
            ' PERMITECANCELAR is also passed to TransActOperaciones when cancelling.
            objCore.SetCampo_Integer("PERMITECANCELAR", GUI.PermiteCancelar, False)
            objCore.SetCampo_Integer("APAGARVENTANAONTOP", GUI.ApagarVentanaOnTop, False)
            'IMPRESION
            objCore.SetCampo_Integer("IMPRESIONTIPO", Impresion.ImpresionTipo, False)
            objCore.SetCampo_Integer("IMPRESIONMODO", Impresion.ImpresionModo, False)
            objCore.SetCampo_Integer("IMPRESIONTIPOIMPRESORA", Impresion.ImpresionTipoImpresora, False)
            ' The printer name, sent as text.
            objCore.SetCampo_String("IMPRESIONNOMBREIMPRESORA", Impresion.ImpresionNombreImpresora, False)
            objCore.SetCampo_Integer("IMPRESIONCOPIAS", Impresion.ImpresionCopias, False)
            ' The printer's address, port and timeout go out as DIRECCION, PUERTO and SEGSTIMEOUT,
            ' without the POS prefix the terminal connection uses.
            objCore.SetCampo_String("DIRECCION", Impresion.ImpresionDireccionIP, False)
            objCore.SetCampo_Integer("PUERTO", Impresion.ImpresionPuerto, False)
            objCore.SetCampo_Integer("SEGSTIMEOUT", Impresion.ImpresionSegsTimeout, False)
        End Sub

        Private Function VersionLibreria() As String
            ' Fallback text, returned if reading the file version throws. It still becomes the
            ' APIVER value.
            Dim strVC As String = "4007"
            Try
                ' Reads the version resource of the running assembly's file.
                Dim fileVersion As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
                ' Concatenates the minor, build and private parts: 1, 2 and 3 give "1" + "02" +
                ' "03" = "10203". The major part is left out. "00" sets only a minimum width, so a
                ' build of 123 gives three digits and a longer string.
                strVC = Format(fileVersion.FileMinorPart, "0") + Format(fileVersion.FileBuildPart, "00") + Format(fileVersion.FilePrivatePart, "00")
            Catch ex As Exception
            End Try
            ' Returns the built text, or the fallback on error.
            Return strVC
        End Function

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.GUI"

        Private Class TarjetasConfiguracionGUI
            Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IGUI

#Region "ATRIBUTOS CON SETEO DE VALORES POR DEFAULT"

            'Alcance Publico
            Public Property GUITipo As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IGUI.GUITipo
            Public Property GUIModo As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IGUI.GUIModo
            Public Property GUIMostrarTouchPad As Boolean Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IGUI.GUIMostrarTouchPad
            Public Property GUIPosicionX As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IGUI.GUIPosicionX
            Public Property GUIPosicionY As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IGUI.GUIPosicionY
            ''' <summary>
            ''' PermiteCancelar is an Integer.
            ''' </summary>
            Public Property PermiteCancelar As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IGUI.PermiteCancelar
            Public Property ApagarVentanaOnTop As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IGUI.ApagarVentanaOnTop

            '   THIS
            Sub New()
                ' Every GUI value defaults to -1 and is still sent by SetearConfig.
                ' GUIMostrarTouchPad defaults to False.
                GUITipo = -1
                GUIModo = -1
                GUIPosicionX = -1
                GUIPosicionY = -1
                PermiteCancelar = -1
                ApagarVentanaOnTop = -1
            End Sub

#End Region

        End Class

#End Region

#Region "IMPLEMENTACION DE LA INTERFAZ ITarjetas.Impresion"

        Private Class TarjetasConfiguracionImpresion
            Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion

#Region "ATRIBUTOS CON SETEO DE VALORES POR DEFAULT"

            ''' <summary>
            ''' A backing field, so that ImpresionModo's setter can reset it.
            ''' </summary>
            Private _ImpresionTipo As Integer
            Private _ImpresionModo As Integer

            Public Property ImpresionTipo As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion.ImpresionTipo
                Get
                    Return _ImpresionTipo
                End Get
                Set(value As Integer)
                    ' Setting Tipo does not touch Modo.
                    _ImpresionTipo = value
                End Set
            End Property

            ''' <summary>
            ''' Setting ImpresionModo resets ImpresionTipo to 0, so set ImpresionModo first and
            ''' ImpresionTipo after it. Tipo 2 followed by Modo 1 leaves Tipo at 0, while Modo 1
            ''' followed by Tipo 2 keeps Tipo at 2.
            ''' </summary>
            Public Property ImpresionModo As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion.ImpresionModo
                Get
                    Return _ImpresionModo
                End Get
                Set(value As Integer)
                    ' Stores the mode.
                    _ImpresionModo = value
                    ' Reset to 0 on every Modo set, even when the value is unchanged.
                    _ImpresionTipo = 0
                End Set
            End Property

            ''' <summary>
            ''' An auto-property: it is set and sent with no side effect.
            ''' </summary>
            Public Property ImpresionTipoImpresora As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion.ImpresionTipoImpresora
            ''' <summary>
            ''' Defaults to "".
            ''' </summary>
            Public Property ImpresionNombreImpresora As String Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion.ImpresionNombreImpresora
            Public Property ImpresionCopias As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion.ImpresionCopias
            Public Property ImpresionDireccionIP As String Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion.ImpresionDireccionIP
            Public Property ImpresionPuerto As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion.ImpresionPuerto
            Public Property ImpresionSegsTimeout As Integer Implements ITransActAPI_Tarjetas_v400.IConfiguracion.IImpresion.ImpresionSegsTimeout

            '   THIS
            Sub New()
                ' The backing fields are set directly so that the -1 default for ImpresionTipo is
                ' not reset to 0 by the ImpresionModo setter.
                _ImpresionTipo = -1
                _ImpresionModo = -1
                ' An auto-property setter with no side effect.
                ImpresionTipoImpresora = -1
                ImpresionNombreImpresora = ""
                ImpresionCopias = -1
                ImpresionDireccionIP = ""
                ImpresionPuerto = -1
                ImpresionSegsTimeout = -1
            End Sub

#End Region

        End Class

#End Region

    End Class

End Class
