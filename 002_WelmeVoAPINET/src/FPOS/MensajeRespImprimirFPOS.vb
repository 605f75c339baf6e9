' Reads a print request from the device into a DocumentoImpresionFPOS. The constructor stores the
' text without checking its type. ObtenerImprimirFPOS parses it into the objDocImpr field, so
' every call refills and returns that same instance.
Namespace FPOS
	Friend Class MensajeRespImprimirFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.Imprimir
		Dim Msg As String
		Dim objDocImpr As New DocumentoImpresionFPOS
		Public Sub New(ByVal strRespuesta As String)
			MyBase.New()
			Msg = ""
			Msg = strRespuesta
		End Sub

		Public Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
			Get
				Return TIPO_MENSAJE
			End Get
		End Property

		Public Function ObtenerImprimirFPOS() As DocumentoImpresionFPOS
			Dim Campos As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
			objDocImpr.NroSerie = ObtenerValorCampo(Campos, "NROSERIE")
			' Val reads the leading number and gives 0 for empty or non-numeric text, so a missing
			' numeric field becomes 0 rather than throwing.
			objDocImpr.AppVer = CInt(Val(ObtenerValorCampo(Campos, "APPVER")))
			objDocImpr.TipoImpresora = CInt(Val(ObtenerValorCampo(Campos, "TIPOIMPRESORA")))
			objDocImpr.NomImpresora = ObtenerValorCampo(Campos, "NOMIMPRESORA")
			objDocImpr.Copias = CInt(Val(ObtenerValorCampo(Campos, "COPIAS")))
			objDocImpr.DisVoucher = ObtenerValorCampo(Campos, "DISVOUCHER")
			Return objDocImpr
		End Function
	End Class
End Namespace
