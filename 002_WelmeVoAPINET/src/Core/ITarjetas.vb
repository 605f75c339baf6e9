Namespace Core
    ''' <summary>
    ''' The card operations of the core, run on the transaction held by the implementer.
    ''' </summary>
    Public Interface ITarjetas
        Event ReporteDeAvance(ByVal Mensaje As String)
        Event ReporteEscPressReportarAvance()

        Function DispositivoReiniciar() As Boolean
        Function DispositivoEstado() As Boolean
        Sub CargarDatosTarjeta()
        Sub ProcesarTransaccion()
        Sub ConfirmarTransaccion(ByVal TrnId As Long)
        Sub ConsultarConfirmacionTransaccion(ByVal TrnId As Long)
        Sub ProcesarCierre()
        Sub ConsultarEstadoCierre(ByVal TokenCierre As String)
        Sub Reimprimir()
        Sub ReversarTransaccion(ByVal TrnId As Long)
        Sub LeerTarjeta()
        Sub GestionarPinRSA()
    End Interface
End Namespace
