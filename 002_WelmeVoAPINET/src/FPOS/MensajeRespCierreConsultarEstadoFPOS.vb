' Wraps a close-status reply from the device and copies it into a transaction. The constructor
' keeps the text in Msg only when GetTipoMensajeFromStr reports RespuestaConsultaEstadoCierre.
' CargarRespuestaEnTransaccion then parses Msg and sets the code, message and finished flag. It
' then expands the compressed DATOSCIERRE span of CCORSPXML before passing that XML to
' CargarTransaccionByXML.
Imports WelmeVo.API.NET.IPOS

Namespace FPOS
	Friend Class MensajeRespCierreConsultarEstadoFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Dim _StringCompressor As StringCompressor

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConsultaEstadoCierre
		Dim Msg As String
		Public Sub New(ByVal strRespuesta As String)
			MyBase.New()
			_StringCompressor = New StringCompressor
			Msg = ""

			If absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConsultaEstadoCierre Then
				Msg = strRespuesta
			Else
				Throw New Exception("Error al crear mensaje del tipo " & absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConsultaEstadoCierre.ToString & " con respuesta: " & strRespuesta)
			End If
		End Sub

		Public Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
			Get
				Return TIPO_MENSAJE
			End Get
		End Property

		Public Sub CargarRespuestaEnTransaccion(ByVal objTrn As ITransaccion)
			Dim Campos As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
			objTrn.SetearValorCampo("CODRESP", ObtenerValorCampo(Campos, "CODRESP"), False, "ALN")
			objTrn.SetearValorCampo("MSGRESP", ObtenerValorCampo(Campos, "MSGRESP"), False, "ALN")
			objTrn.SetearValorCampo("FINALIZADO", CBool(ObtenerValorCampo(Campos, "FINALIZADO")), False, "BLN")

			'Cargar Informacion del Cierre
			Dim strDatosCierre As String = ObtenerValorCampo(Campos, "CCORSPXML")
			' This runs before the XML load, so the loader gets the expanded close data.
			strDatosCierre = DescomprimirDatosCierre(strDatosCierre)
			CargarTransaccionByXML(objTrn, strDatosCierre, "CCORSPXML")
		End Sub

		''' <summary>
		''' Returns the input unchanged if either tag is missing or the tags hold nothing.
		''' </summary>
		Private Function DescomprimirDatosCierre(ByVal datos As String) As String
			' Example: in "<A><DATOSCIERRE>xyz</DATOSCIERRE>" the opening tag starts at 3 and is
			' 13 long, so idx is 16 and idxEnd is 19, which gives the 3-character span "xyz".
			Dim idx As Integer = datos.IndexOf("<DATOSCIERRE>") + Len("<DATOSCIERRE>")
			Dim idxEnd As Integer = datos.LastIndexOf("</DATOSCIERRE>")

			' A missing opening tag makes IndexOf return -1, so idx becomes 12, which is below the
			' tag length of 13.
			If idx < Len("<DATOSCIERRE>") Then Return datos
			If idxEnd <= idx Then Return datos
			Return datos.Replace(datos.Substring(idx, idxEnd - idx), _StringCompressor.Decompress(datos.Substring(idx, idxEnd - idx)))
		End Function
	End Class
End Namespace
