' Declares the contract of a card-payment API as one root interface whose five properties each
' open one area: transactions, batch close, reprint, configuration and a plain card reader. Four
' of these areas share one shape. Write-only properties take the request, Sub and Boolean Function
' members act on it, a read-only Respuesta tree exposes the result, and a ReporteDeAvance event
' passes text messages. Configuracion differs: its members are read-write and it declares no
' event. An interface holds no code, so these declarations do not enforce any call order.
Imports WelmeVo.API.NET.Core

''' <summary>
''' Root of the contract; a caller holds one object of this type and reaches each area through its
''' properties. The properties are read-write, so each area object can be replaced by any other
''' implementation of the nested interface.
''' </summary>
Public Interface ITransActAPI_Tarjetas_v400
    'Properties
    Property Transaccion As ITransaccion
    ''' <summary>
    ''' Typed by the nested batch-close interface. Its IComportamiento and IRespuesta are its own
    ''' nested types and are distinct from the same-named types under ITransaccion, because VB
    ''' resolves a nested name inside its enclosing interface first.
    ''' </summary>
    Property CierreLote As ICierreLote
    ''' <summary>
    ''' This resolves to the top-level reprint interface, not to the printer-settings interface of
    ''' the same name nested inside IConfiguracion.
    ''' </summary>
    Property Impresion As IImpresion
    Property Configuracion As IConfiguracion
    ''' <summary>
    ''' This card-reader area takes only identity fields, no amount or operation, and its response
    ''' carries a code, a message and three track strings.
    ''' </summary>
    Property LectorTarjeta As ILectorTarjeta

#Region "Transaccion"
    ''' <summary>
    ''' Every request member is write-only, so a caller cannot read back what it set and an
    ''' implementation must keep each value itself. Results come back through Respuesta and
    ''' DatosTarjeta, whose members are all read-only.
    ''' </summary>
    Interface ITransaccion
        'Mandatory
        WriteOnly Property EmpCod As String
        WriteOnly Property TermCod As String
        WriteOnly Property PDVId As String
        WriteOnly Property MultiEmp As Integer
        WriteOnly Property Operacion As String
        WriteOnly Property Medio As String
        WriteOnly Property MonedaISO As String
        ''' <summary>
        ''' Amounts are Double, as are FacturaNro, TransaccionId, Lote and Ticket, so whole numbers
        ''' up to 2^53 survive exactly.
        ''' </summary>
        WriteOnly Property Monto As Double

        'Optional
        WriteOnly Property MontoTAP As Double
        WriteOnly Property MontoTAPOculto As Boolean
        WriteOnly Property MontoPropina As Double
        WriteOnly Property MontoCashBack As Double
        ''' <summary>
        ''' The invoice number is numeric here, while NroVale and T3NroDocOriginal are text.
        ''' </summary>
        WriteOnly Property FacturaNro As Double
        WriteOnly Property FacturaMonto As Double
        WriteOnly Property FacturaMontoGravado As Double
        WriteOnly Property FacturaMontoIVA As Double
        WriteOnly Property FacturaMontoResguardo As Double
        WriteOnly Property FacturaMontoComision As Double
        WriteOnly Property FacturaConsumidorFinal As Boolean

        'Optional - TarjetaData
        WriteOnly Property TarjetaId As Integer
        WriteOnly Property NroVale As String

        'Optional - TarjetaDataExtendida
        WriteOnly Property TarjetaTipo As String
        WriteOnly Property TarjetaAlimentacion As Boolean
        WriteOnly Property EmisorId As Integer
        ''' <summary>
        ''' TicketOriginal is Integer but Respuesta.Ticket is Double, so a ticket copied from a
        ''' response needs a narrowing conversion. CInt throws OverflowException above 2147483647
        ''' and rounds halves to even, so 2.5 becomes 2.
        ''' </summary>
        WriteOnly Property TicketOriginal As Integer
        WriteOnly Property T3NroDocOriginal As String

        'Optional - Procesamiento
        WriteOnly Property MultiTransaccion As Boolean
        WriteOnly Property ApagarCtls As Boolean

        'Sub-interfaces
        Property Extendida As IExtendida
        Property Comportamiento As IComportamiento

        ''' <summary>
        ''' These are declared read-write although every member inside them is read-only, so a
        ''' caller can swap the whole object but cannot change any field.
        ''' </summary>
        Property Respuesta As IRespuesta
        Property DatosTarjeta As IDatosTarjeta

        'Methods
        Function DispositivoReiniciar() As Boolean
        Function DispositivoEstado() As Boolean
        ''' <summary>
        ''' NuevaTransaccion, ProcesarTransaccion and CancelarOperacion are Subs and return nothing.
        ''' In this contract their outcome can only be seen through Respuesta, DatosTarjeta or the
        ''' event.
        ''' </summary>
        Sub NuevaTransaccion()
        Function CargarDatosTarjeta() As Boolean
        Sub ProcesarTransaccion()
        ''' <summary>
        ''' TransaccionId is Double here and in Respuesta.TransaccionId, so a value read from a
        ''' response passes to ConfirmarTransaccion or ReversarTransaccion with no conversion.
        ''' </summary>
        Function ConfirmarTransaccion(ByVal TransaccionId As Double) As Boolean
        Function ReversarTransaccion(ByVal TransaccionId As Double) As Boolean
        Sub CancelarOperacion()

        ''' <summary>
        ''' The PIN functions take no parameters, so any input they use must come from state already
        ''' set on the object.
        ''' </summary>
        Function AsignarPin() As Boolean
        Function CambiarPin() As Boolean

        'Events
        Event ReporteDeAvance(ByVal Mensaje As String)

#Region "Extendida"
        ''' <summary>
        ''' This holds the manually entered card data and the installment, plan, decree and account
        ''' choices, all write-only.
        ''' </summary>
        Interface IExtendida
            WriteOnly Property Cuotas As Integer
            WriteOnly Property CuotasObligarIngreso As Boolean

            ''' <summary>
            ''' Text, as the response reports it, so every digit and leading zero is sent.
            ''' </summary>
            WriteOnly Property TarjetaNro As String
            WriteOnly Property TarjetaTitular As String
            WriteOnly Property TarjetaVencimento As String
            WriteOnly Property TarjetaControl As String
            WriteOnly Property TarjetaCVC As String
            WriteOnly Property TarjetaDocIdentidad As String
            WriteOnly Property TarjetaPedirDocIdentidad As Boolean

            ''' <summary>
            ''' These ids are Integer here and also in the extended response, so they can be copied
            ''' across without conversion.
            ''' </summary>
            WriteOnly Property PlanId As Integer
            WriteOnly Property PlanVentaId As Integer
            WriteOnly Property DecretoLeyId As Integer
            WriteOnly Property TipoCuentaId As Integer

            WriteOnly Property T3NroDoc As String
            ''' <summary>
            ''' Typed by the enum at the end of the file, whose sole member Tarjeta has value 0, the
            ''' default of any unset field of that type.
            ''' </summary>
            WriteOnly Property TarjetaMedioLectura As ITarjetaMedioLectura

        End Interface
#End Region

#Region "Comportamiento"
        ''' <summary>
        ''' Each flag is a write-only Boolean whose name pairs with one group of inputs: currency,
        ''' amounts, installments, invoice, card, plan, decree and account type. The contract
        ''' carries only the flag, not its effect.
        ''' </summary>
        Interface IComportamiento
            WriteOnly Property ModificarMoneda As Boolean
            WriteOnly Property ModificarMontos As Boolean
            WriteOnly Property ModificarCuotas As Boolean
            WriteOnly Property ModificarFactura As Boolean
            WriteOnly Property ModificarTarjeta As Boolean
            WriteOnly Property ModificarPlan As Boolean
            WriteOnly Property ModificarDecretoLey As Boolean
            WriteOnly Property ModificarTipoCuenta As Boolean

        End Interface
#End Region

#Region "Respuesta"
        ''' <summary>
        ''' This is the read-only result of a transaction. Its TransaccionId has the same type that
        ''' ConfirmarTransaccion and ReversarTransaccion take.
        ''' </summary>
        Interface IRespuesta
            ReadOnly Property TransaccionId As Double
            ReadOnly Property Aprobada As Boolean
            ReadOnly Property NroAutorizacion As String
            ReadOnly Property CodRespuesta As String
            ReadOnly Property MsgRespuesta As String
            ReadOnly Property Lote As Double
            ReadOnly Property Ticket As Double
            ReadOnly Property TarjetaId As Integer
            ReadOnly Property ProcesadorId As Integer
            ReadOnly Property TarjetaTipo As String
            ReadOnly Property EsOffline As Boolean
            ''' <summary>
            ''' The contract fixes neither the array's length nor whether it may be Nothing, so a
            ''' reader should handle both an empty array and Nothing.
            ''' </summary>
            ReadOnly Property Voucher As String()

            ''' <summary>
            ''' This is a read-write reference to a read-only record; its own Extendida nests one
            ''' level deeper in the same way.
            ''' </summary>
            Property DatosTransaccion As IDatosTransaccion

            Interface IDatosTransaccion
                ReadOnly Property Operacion As String
                ReadOnly Property MonedaISO As String
                ReadOnly Property Monto As Double
                ReadOnly Property MontoPropina As Double
                ReadOnly Property MontoCashBack As Double
                ReadOnly Property Cuotas As Integer
                ReadOnly Property TarjetaNro As String
                ReadOnly Property TarjetaIIN As String
                ReadOnly Property TarjetaExtranjera As Boolean
                ReadOnly Property TarjetaPrestaciones As Boolean
                ReadOnly Property TarjetaAlimentacion As Boolean
                ReadOnly Property TarjetaAfinidad As String
                ReadOnly Property TarjetaIngPIN As Boolean
                ReadOnly Property EmisorId As Integer
                ReadOnly Property DecretoLeyAplicado As Boolean
                ReadOnly Property DecretoLeyNro As String
                ReadOnly Property DecretoLeyMonto As Double

                Property Extendida As IDatosTransaccionExtendida

                Interface IDatosTransaccionExtendida
                    ReadOnly Property TransaccionFechaHora As Date
                    ReadOnly Property EmpresaRUT As String
                    ReadOnly Property EmpresaNombre As String
                    ReadOnly Property SucursalNombre As String
                    ReadOnly Property SucursalDireccion As String
                    ReadOnly Property MerchantID As String
                    ReadOnly Property TerminalID As String
                    ReadOnly Property EmisorNombre As String
                    ReadOnly Property TarjetaMedio As String
                    ReadOnly Property TarjetaNombre As String
                    ReadOnly Property ProcesadorNombre As String
                    ReadOnly Property TarjetaTitular As String
                    ReadOnly Property TarjetaVencimiento As String
                    ReadOnly Property TarjetaDocIdentidad As String
                    ReadOnly Property FacturaNro As Double
                    ReadOnly Property FacturaMonto As Double
                    ReadOnly Property FacturaMontoGravado As Double
                    ''' <summary>
                    ''' Each Trn field sits beside a field without the suffix; both are Double, and
                    ''' the contract states no relation between them.
                    ''' </summary>
                    ReadOnly Property FacturaMontoGravadoTrn As Double
                    ReadOnly Property FacturaMontoIVA As Double
                    ReadOnly Property FacturaMontoIVATrn As Double
                    ReadOnly Property DecretoLeyId As Integer
                    ReadOnly Property DecretoLeyNom As String
                    ReadOnly Property DecretoLeyAdqId As String
                    ReadOnly Property DecretoLeyVoucher As String
                    ReadOnly Property PlanId As Integer
                    ReadOnly Property PlanVentaId As Integer
                    ReadOnly Property PlanNombre As String
                    ReadOnly Property PlanNroPlan As Integer
                    ReadOnly Property PlanNroTipoPlan As Integer
                    ReadOnly Property TipoCuentaId As Integer
                    ReadOnly Property TipoCuentaNombre As String
                    ReadOnly Property CuentaNro As String
                    ReadOnly Property EmvAppId As String
                    ReadOnly Property EmvAppName As String
                    ReadOnly Property FirmarVoucher As Boolean
                    ReadOnly Property TextoAdicional As String

                End Interface
            End Interface
        End Interface
#End Region

#Region "Datos Tarjeta"
        ''' <summary>
        ''' These read-only card details are kept apart from the transaction response. The card
        ''' number appears in three forms: full TarjetaNro, TarjetaIIN with TarjetaLargo, and
        ''' TarjetaUlt4.
        ''' </summary>
        Interface IDatosTarjeta
            ReadOnly Property EmisorId As Integer
            ReadOnly Property TarjetaId As Integer
            ReadOnly Property TarjetaTipo As String
            ReadOnly Property TarjetaIIN As String
            ReadOnly Property TarjetaLargo As Integer
            ReadOnly Property TarjetaUlt4 As String
            ReadOnly Property TarjetaPrestaciones As Boolean
            ReadOnly Property TarjetaAlimentacion As Boolean
            ReadOnly Property TarjetaPrepaga As Boolean
            ReadOnly Property TarjetaNro As String
            ReadOnly Property TarjetaIngPIN As Boolean
            ReadOnly Property TarjetaAfinidad As String
            ReadOnly Property TarjetaMedio As String

        End Interface
#End Region
    End Interface
#End Region

#Region "Cierre de Lote"
    ''' <summary>
    ''' Follows the transaction pattern: write-only request fields, one Sub to run the close, and a
    ''' read-only Respuesta.
    ''' </summary>
    Interface ICierreLote
        'Mandatory
        WriteOnly Property EmpCod As String
        WriteOnly Property TermCod As String
        WriteOnly Property PDVId As String
        WriteOnly Property MultiEmp As Integer
        ''' <summary>
        ''' ProcesadorId pairs with the ModificarProcesadorId flag in this area's own
        ''' Comportamiento.
        ''' </summary>
        WriteOnly Property ProcesadorId As Integer
        WriteOnly Property CierreCentralizado As Boolean
        WriteOnly Property EmpHash As String

        'Sub-interfaces
        Property Comportamiento As IComportamiento

        Property Respuesta As IRespuesta

        'Methods
        Sub ProcesarCierre()
        ''' <summary>
        ''' The token parameter is a String, the same type as Respuesta.TokenCierre. Because
        ''' Finalizado and Estado sit beside that token, a token from one response can be passed
        ''' back here to ask again.
        ''' </summary>
        Function ConsultarEstadoCierre(ByVal TokenCierre As String) As Boolean

        'Events
        Event ReporteDeAvance(ByVal Mensaje As String)

#Region "Comportamiento"
        Interface IComportamiento
            WriteOnly Property ModificarProcesadorId As Boolean

        End Interface
#End Region

#Region "Respuesta"
        Interface IRespuesta
            ReadOnly Property TokenCierre As String
            ReadOnly Property Finalizado As Boolean
            ReadOnly Property Estado As String
            ReadOnly Property Voucher As String()
            ''' <summary>
            ''' This is an array with one element per entry. Each element carries its own
            ''' ProcesadorId, Lote and approval fields, so one close can report several processors.
            ''' </summary>
            ReadOnly Property DatosCierre As IDatosCierre()

            Interface IDatosCierre
                ReadOnly Property ProcesadorId As Integer
                ReadOnly Property Lote As Double
                ReadOnly Property NroAutorizacion As String
                ReadOnly Property Aprobado As Boolean
                ReadOnly Property CodRespuesta As String
                ReadOnly Property MsgRespuesta As String

                Property Extendida As IDatosCierreExtendida

                ''' <summary>
                ''' Totals come as count and amount pairs for sale, void and refund, each with its
                ''' reversal. Counts are Integer and amounts are Double.
                ''' </summary>
                Interface IDatosCierreExtendida
                    ReadOnly Property CierreFechaHora As Date
                    ReadOnly Property EmpresaRUT As String
                    ReadOnly Property EmpresaNombre As String
                    ReadOnly Property SucursalNombre As String
                    ReadOnly Property SucursalDireccion As String
                    ReadOnly Property MerchantID As String
                    ReadOnly Property TerminalID As String
                    ReadOnly Property CantVenta As Integer
                    ReadOnly Property MontoVenta As Double
                    ReadOnly Property CantReversoVenta As Integer
                    ReadOnly Property MontoReversoVenta As Double
                    ReadOnly Property CantAnulacion As Integer
                    ReadOnly Property MontoAnulacion As Double
                    ReadOnly Property CantReversoAnulacion As Integer
                    ReadOnly Property MontoReversoAnulacion As Double
                    ReadOnly Property CantDevolucion As Integer
                    ReadOnly Property MontoDevolucion As Double
                    ReadOnly Property CantReversoDevolucion As Integer
                    ReadOnly Property MontoReversoDevolucion As Double

                    ''' <summary>
                    ''' This is the start of a drill-down tree: product, then currency, then plan,
                    ''' then national and foreign decree groups, then sale, void and refund blocks.
                    ''' </summary>
                    ReadOnly Property Productos As IDatosProducto()

                    Interface IDatosProducto
                        ReadOnly Property TarjetaId As Integer
                        ReadOnly Property TarjetaNombre As String
                        ReadOnly Property ProductoId As Integer
                        ReadOnly Property ProductoNombre As String
                        ReadOnly Property TarjetaTipo As String
                        ReadOnly Property TarjetaPrestaciones As Boolean
                        ReadOnly Property TarjetaAlimentacion As Boolean

                        ReadOnly Property Monedas As IDatosProductoMoneda()

                        ''' <summary>
                        ''' Each element of Monedas is keyed by MonedaISO and holds its own plans
                        ''' and subtotals.
                        ''' </summary>
                        Interface IDatosProductoMoneda
                            ReadOnly Property MonedaISO As String

                            ReadOnly Property Planes As IDatosProductoMonedaPlan()

                            Interface IDatosProductoMonedaPlan
                                ReadOnly Property PlanId As Integer
                                ReadOnly Property PlanNombre As String
                                ReadOnly Property PlanNroPlan As Integer
                                ReadOnly Property PlanNroTipoPlan As Integer
                                ReadOnly Property MerchantID As String

                                ''' <summary>
                                ''' Nacionales and Extranjeras share one element type, so the
                                ''' national or foreign split is known only from which array an
                                ''' entry sits in.
                                ''' </summary>
                                ReadOnly Property Nacionales As IDatosProductoMonedaPlanDecretos()
                                ReadOnly Property Extranjeras As IDatosProductoMonedaPlanDecretos()

                                Interface IDatosProductoMonedaPlanDecretos
                                    ReadOnly Property DecretoLeyAplicado As Boolean
                                    ReadOnly Property DecretoLeyNro As String

                                    ''' <summary>
                                    ''' These three read-write references hold blocks with the same
                                    ''' layout, each differing only in field names.
                                    ''' </summary>
                                    Property Venta As IDatosProductoMonedaPlanDecretosVentas
                                    Property Anulacion As IDatosProductoMonedaPlanDecretosAnulaciones
                                    Property Devolucion As IDatosProductoMonedaPlanDecretosDevoluciones

                                    ''' <summary>
                                    ''' Each block pairs a normal count with a reversal count, and
                                    ''' each count has four amounts: base, tip, cashback and decree.
                                    ''' </summary>
                                    Interface IDatosProductoMonedaPlanDecretosVentas
                                        ReadOnly Property CantVenta As Integer
                                        ReadOnly Property MontoVenta As Double
                                        ReadOnly Property MontoPropinaVenta As Double
                                        ReadOnly Property MontoCashbackVenta As Double
                                        ReadOnly Property MontoDecretoLeyVenta As Double
                                        ReadOnly Property CantReversoVenta As Integer
                                        ReadOnly Property MontoReversoVenta As Double
                                        ReadOnly Property MontoPropinaReversoVenta As Double
                                        ReadOnly Property MontoCashbackReversoVenta As Double
                                        ReadOnly Property MontoDecretoLeyReversoVenta As Double
                                    End Interface

                                    Interface IDatosProductoMonedaPlanDecretosAnulaciones
                                        ReadOnly Property CantAnulacion As Integer
                                        ReadOnly Property MontoAnulacion As Double
                                        ReadOnly Property MontoPropinaAnulacion As Double
                                        ReadOnly Property MontoCashbackAnulacion As Double
                                        ReadOnly Property MontoDecretoLeyAnulacion As Double
                                        ReadOnly Property CantReversoAnulacion As Integer
                                        ReadOnly Property MontoReversoAnulacion As Double
                                        ReadOnly Property MontoPropinaReversoAnulacion As Double
                                        ReadOnly Property MontoCashbackReversoAnulacion As Double
                                        ReadOnly Property MontoDecretoLeyReversoAnulacion As Double
                                    End Interface

                                    Interface IDatosProductoMonedaPlanDecretosDevoluciones
                                        ReadOnly Property CantDevolucion As Integer
                                        ReadOnly Property MontoDevolucion As Double
                                        ReadOnly Property MontoPropinaDevolucion As Double
                                        ReadOnly Property MontoCashbackDevolucion As Double
                                        ReadOnly Property MontoDecretoLeyDevolucion As Double
                                        ReadOnly Property CantReversoDevolucion As Integer
                                        ReadOnly Property MontoReversoDevolucion As Double
                                        ReadOnly Property MontoPropinaReversoDevolucion As Double
                                        ReadOnly Property MontoCashbackReversoDevolucion As Double
                                        ReadOnly Property MontoDecretoLeyReversoDevolucion As Double
                                    End Interface

                                    ''' <summary>
                                    ''' Subtotals appear at the decree, plan and currency levels as
                                    ''' plain read-only values. The contract does not derive them
                                    ''' from the blocks beneath.
                                    ''' </summary>
                                    ReadOnly Property SubTotalCantDecreto As Integer
                                    ReadOnly Property SubTotalMontoDecreto As Double
                                End Interface

                                ReadOnly Property SubTotalCantPlan As Integer
                                ReadOnly Property SubTotalMontoPlan As Double
                                ReadOnly Property SubTotalDecretoLeyPlan As Double
                            End Interface

                            ReadOnly Property SubTotalCantMoneda As Integer
                            ReadOnly Property SubTotalMontoMoneda As Double
                        End Interface

                    End Interface

                End Interface

            End Interface

        End Interface
#End Region
    End Interface
#End Region

#Region "Impresion"
    ''' <summary>
    ''' Reprint takes only the three identity fields and returns a Boolean; its response holds
    ''' nothing but a message.
    ''' </summary>
    Interface IImpresion
        'Mandatory
        WriteOnly Property EmpCod As String
        WriteOnly Property TermCod As String
        WriteOnly Property PDVId As String

        'Sub-interfaces
        Property Respuesta As IRespuesta

        'Methods
        Function ReImprimir() As Boolean

        'Events
        Event ReporteDeAvance(ByVal Mensaje As String)

#Region "Respuesta"
        Interface IRespuesta
            ReadOnly Property MsgRespuesta As String

        End Interface
#End Region
    End Interface
#End Region

#Region "Configuracion"
    ''' <summary>
    ''' Unlike the other areas, every member here is read-write, so settings can be read back, and
    ''' none is marked mandatory.
    ''' </summary>
    Interface IConfiguracion
        Property ModoEmulacion As Boolean

        ''' <summary>
        ''' Device type and connection mode are Integer codes that the contract does not enumerate.
        ''' </summary>
        Property POSTipo As Integer
        Property POSTipoCnx As Integer
        Property POSDireccionIP As String
        Property POSPuerto As Integer
        Property POSSegsTimeout As Integer

        Property URLConcentrador As String

        Property SegTimeoutLecturaTarjFactura As Integer

        ''' <summary>
        ''' The nested interface is declared before the property that uses it; VB resolves the name
        ''' regardless of declaration order.
        ''' </summary>
        Interface IGUI
            Property GUITipo As Integer
            Property GUIModo As Integer
            Property GUIMostrarTouchPad As Boolean
            Property GUIPosicionX As Integer
            Property GUIPosicionY As Integer

            ''' <summary>
            ''' These two are Integer, unlike the Boolean GUIMostrarTouchPad, and the contract
            ''' places no bounds on them.
            ''' </summary>
            Property PermiteCancelar As Integer
            Property ApagarVentanaOnTop As Integer

        End Interface
        Property GUI As IGUI

        ''' <summary>
        ''' Inside IConfiguracion this name hides the top-level IImpresion, so the Impresion
        ''' property below refers to these printer settings. Outside, it has to be qualified as
        ''' IConfiguracion.IImpresion.
        ''' </summary>
        Interface IImpresion
            Property ImpresionTipo As Integer
            Property ImpresionModo As Integer
            Property ImpresionTipoImpresora As Integer
            Property ImpresionNombreImpresora As String
            Property ImpresionCopias As Integer
            Property ImpresionDireccionIP As String
            Property ImpresionPuerto As Integer
            Property ImpresionSegsTimeout As Integer

        End Interface
        Property Impresion As IImpresion
    End Interface
#End Region

#Region "Lector de Tarjetas"
    ''' <summary>
    ''' Takes only identity fields; LeerTarjeta reports success as a Boolean and the track data
    ''' lands in Respuesta.
    ''' </summary>
    Interface ILectorTarjeta
        'Mandatory
        WriteOnly Property EmpCod As String
        WriteOnly Property TermCod As String
        WriteOnly Property PDVId As String
        WriteOnly Property MultiEmp As Integer

        'Sub-interfaces
        Property Respuesta As IRespuesta

        'Methods
        Function LeerTarjeta() As Boolean
        ''' <summary>
        ''' This member shares its name with ITransaccion.CancelarOperacion but is a separate member
        ''' on a separate object.
        ''' </summary>
        Sub CancelarOperacion()

        'Events
        Event ReporteDeAvance(ByVal Mensaje As String)

#Region "Respuesta"
        Interface IRespuesta
            ReadOnly Property CodRespuesta() As String
            ReadOnly Property MsgRespuesta() As String

            ''' <summary>
            ''' Each track is a String, and the contract does not say whether a missing track is
            ''' Nothing or empty.
            ''' </summary>
            ReadOnly Property Track2() As String
            ReadOnly Property Track1() As String
            ReadOnly Property Track3() As String
        End Interface
#End Region
    End Interface
#End Region

    Enum ITarjetaMedioLectura
        Tarjeta
    End Enum

End Interface
