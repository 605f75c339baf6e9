Imports System.ServiceModel

Namespace CnxConcentrador

    ''' <summary>
    ''' Takes a centralized batch close (CIERRECENTRALIZADO) and its status query to the close
    ''' concentrator at URLConcentrador (WCF, BasicHttpBinding) instead of the terminal, and writes
    ''' the answers into the transaction under the names the terminal's close replies use: CODRESP
    ''' and MSGRESP as text and TOKEN; on the status query FINALIZADO, ESTADO, DISVOUCHER and the
    ''' DATOSCIERRE collection. In ModoEmulacion no server is called: the product's terminal
    ''' emulator answers, as it answers a local close.
    ''' </summary>
    Public Class Concentrador

        Private ReadOnly _URLConcentrador As String
        Private ReadOnly _ModoEmulacion As Boolean

        Public Sub New(ByVal URLConcentrador As String, ByVal ModoEmulacion As Boolean)
            _URLConcentrador = URLConcentrador
            _ModoEmulacion = ModoEmulacion
        End Sub

        Public Sub ProcesarCierreCentralizado(ByVal objTrn As IPOS.ITransaccion)
            If _ModoEmulacion Then
                ConstruirPOSEmulado(objTrn).TarjetasProcesarCierre(objTrn)
                Return
            End If

            Dim objCierre As New TarjCierre.ITarjetasCierre_400Cierre With {
                .ApiVer = objTrn.ObtenerValorCampo("APIVER"),
                .EmpCod = objTrn.ObtenerValorCampo("EMPCOD"),
                .TermCod = objTrn.ObtenerValorCampoSiExiste("TERMCOD"),
                .PdvId = objTrn.ObtenerValorCampoSiExiste("PDVID"),
                .MultiEmp = objTrn.ObtenerValorCampoSiExiste("MULTIEMP"),
                .ProcId = objTrn.ObtenerValorCampoSiExiste("PROCID"),
                .ModificarCierre = objTrn.ObtenerValorCampoSiExiste("MODIFICARCIERRE"),
                .EmpHash = objTrn.ObtenerValorCampoSiExiste("EMPHASH")}
            Dim objResp = LlamarConcentrador(Function(objCliente) objCliente.PostearCierre(objCierre))

            objTrn.SetearValorCampo("CODRESP", CStr(objResp.CodResp), False, "ALN")
            objTrn.SetearValorCampo("MSGRESP", objResp.MsgResp, False, "ALN")
            objTrn.SetearValorCampo("TOKEN", objResp.TokenNro, False, "ALN")
        End Sub

        ''' <summary>
        ''' Asks about the TOKEN of the transaction. TransAct passes NroIntento 0; one query is made
        ''' whatever its value.
        ''' </summary>
        Public Sub ConsultarEstadoCierreCentralizado(ByVal objTrn As IPOS.ITransaccion, ByVal NroIntento As Integer)
            If _ModoEmulacion Then
                ConstruirPOSEmulado(objTrn).TarjetasConsultarEstadoCierre(objTrn)
                Return
            End If

            Dim TokenNro As String = objTrn.ObtenerValorCampo("TOKEN")
            Dim objResp = LlamarConcentrador(Function(objCliente) objCliente.ConsultarCierre(TokenNro))

            objTrn.SetearValorCampo("CODRESP", CStr(objResp.CodResp), False, "ALN")
            objTrn.SetearValorCampo("MSGRESP", objResp.MsgResp, False, "ALN")
            objTrn.SetearValorCampo("FINALIZADO", objResp.Finalizado, False, "BLN")
            objTrn.SetearValorCampo("ESTADO", objResp.Estado, False, "ALN")
            objTrn.SetearValorCampo("DISVOUCHER", objResp.DisVoucher, False, "ALN")
            ' Loaded the way the terminal's reply loads it, so the facade reads the same tree.
            If Trim(objResp.DatosCierre) <> "" Then
                FPOS.absMensajeRecibidoDesdeFPOS.CargarTransaccionByXML(objTrn, "<DATOSCIERRE>" & objResp.DatosCierre & "</DATOSCIERRE>", "DATOSCIERRE")
            End If
        End Sub

        ''' <summary>
        ''' One client a call: a faulted channel cannot be reused, so it is aborted, and the
        ''' exception goes on to the caller.
        ''' </summary>
        Private Function LlamarConcentrador(Of T)(ByVal Llamada As Func(Of TarjCierre.TarjetasCierre_400Client, T)) As T
            Dim objCliente As New TarjCierre.TarjetasCierre_400Client(New BasicHttpBinding(), New EndpointAddress(_URLConcentrador))
            Try
                Dim objResp As T = Llamada(objCliente)
                objCliente.Close()
                Return objResp
            Catch
                objCliente.Abort()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The terminal emulator behind FPOS, with no print request: the close voucher of a
        ''' centralized close comes back in DISVOUCHER, not through the terminal.
        ''' </summary>
        Private Function ConstruirPOSEmulado(ByVal objTrn As IPOS.ITransaccion) As IPOS.IPOS
            Dim objCnx As New CnxPOSEmulacion.CnxModoEmulacion(IImpresion.IImpresion.TipoImpresion.TIPO_IMPRESION_NOIMPRIMIR, 0)
            Return New FPOS.FPOS(objCnx, objTrn.ObtenerValorCampo("EMPCOD"), objTrn.ObtenerValorCampoSiExiste("TERMCOD"), "", 0, 0, False, 0)
        End Function

    End Class

End Namespace
