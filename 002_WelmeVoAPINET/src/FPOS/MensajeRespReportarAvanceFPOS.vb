' Reads a progress report from the device into a ReporteAvanceEnApiFPOS. The constructor stores
' the text without a type check. ObtenerReporteAvanceEnAPI refills and returns the same objRep on
' each call.
Namespace FPOS
	Friend Class MensajeRespReportarAvanceFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.ReportarAvanceEnAPI
		Dim Msg As String
		Dim objRep As New ReporteAvanceEnApiFPOS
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

		Public Function ObtenerReporteAvanceEnAPI() As ReporteAvanceEnApiFPOS
			Dim Campos As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
			objRep.Descripcion = ObtenerValorCampo(Campos, "DESCRIPCION")
			Dim strPermiteCancelar As String = ObtenerValorCampo(Campos, "PERMITECANCELAR")
			' An empty or absent PERMITECANCELAR means no cancelling; only non-empty text reaches
			' CBool, which throws on empty input.
			If String.IsNullOrEmpty(strPermiteCancelar) Then
				objRep.PermiteCancelar = False
			Else
				objRep.PermiteCancelar = CBool(strPermiteCancelar)
			End If
			Return objRep
		End Function
	End Class
End Namespace
