' Turns the device's request for user input into a SolicitudCampoEnApiFPOS. The constructor stores
' the text without a type check. ObtenerSolicitudCampoEnAPI parses it and copies the key, data
' type, texts, length and value limits and mask into the objSol field. It sets the flags and
' timeout only when they are present and builds the allowed-value list from MULTISELECTOPCION.
' Each call refills and returns the same objSol instance.
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
	Friend Class MensajeRespPedirCampoFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.PedirCampoEnAPI
		Dim Msg As String
		Dim objSol As SolicitudCampoEnApiFPOS = New SolicitudCampoEnApiFPOS
		''' <summary>
		''' Options are separated by "|", and within each option "@" splits the value from its
		''' description.
		''' </summary>
		Private Const SEPARADOR_OPCIONES_CAMPO_MULTISELECTOPCION = "|"
		Private Const SEPARADOR_VALOR_DESCRIPCION_CAMPO_MULTISELECTOPCION = "@"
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

		Public Function ObtenerSolicitudCampoEnAPI() As SolicitudCampoEnApiFPOS
			Dim Campos As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
			objSol.WFCampoKey = ObtenerValorCampo(Campos, "KEY")
			objSol.WFCampoTpoDatos = ObtenerValorCampo(Campos, "TIPODATOS")
			objSol.WFCampoDescripcion = ObtenerValorCampo(Campos, "DESCRIPCION")
			objSol.WFCampoMensaje = ObtenerValorCampo(Campos, "MENSAJE")
			objSol.ValorPorDefecto = ObtenerValorCampo(Campos, "VALORPORDEFECTO")
			objSol.WFCampoLargoMin = CInt(Val(ObtenerValorCampo(Campos, "LARGOMIN")))
			objSol.WFCampoLargoMax = CInt(Val(ObtenerValorCampo(Campos, "LARGOMAX")))
			objSol.WFCampoValorDesde = ObtenerValorCampo(Campos, "VALORDESDE")
			objSol.WFCampoValorHasta = ObtenerValorCampo(Campos, "VALORHASTA")
			' The blank check guards CBool, which throws on empty text; a missing flag leaves
			' objSol's current value in place.
			If Trim(ObtenerValorCampo(Campos, "NOLEGIBLE")) <> "" Then objSol.WFCampoNoLegible = CBool(Trim(ObtenerValorCampo(Campos, "NOLEGIBLE")))
			objSol.WFCampoMascara = ObtenerValorCampo(Campos, "MASCARA")
			If Trim(ObtenerValorCampo(Campos, "REQUERIDO")) <> "" Then objSol.WFCampoRequerido = CBool(Trim(ObtenerValorCampo(Campos, "REQUERIDO")))
			If Trim(ObtenerValorCampo(Campos, "SOLOLECTURA")) <> "" Then objSol.SoloLectura = CBool(Trim(ObtenerValorCampo(Campos, "SOLOLECTURA")))
			' A zero, missing or non-numeric timeout leaves SegundosTimeoutIngreso as it was.
			If Val(ObtenerValorCampo(Campos, "SEGUNDOSTIMEOUT")) <> 0 Then objSol.SegundosTimeoutIngreso = CInt(Val(ObtenerValorCampo(Campos, "SEGUNDOSTIMEOUT")))

			Dim strOpciones As String = ObtenerValorCampo(Campos, "MULTISELECTOPCION")
			If Trim(strOpciones) <> "" Then
				' Example: "1@Credit|2@Debit|" splits into "1@Credit", "2@Debit" and a trailing
				' empty entry, which the next check skips.
				Dim arrLista() As String = strOpciones.Split(SEPARADOR_OPCIONES_CAMPO_MULTISELECTOPCION)
				For Each Opcion As String In arrLista
					If Opcion <> "" Then
						Dim valor As ISolicitudCampoEnAPI.PosiblesValores = Nothing
						valor.Valor = Opcion.Split(SEPARADOR_VALOR_DESCRIPCION_CAMPO_MULTISELECTOPCION)(0)
						' Each option needs an "@"; without one, index (1) is out of range and the
						' call throws.
						valor.Descripcion = Opcion.Split(SEPARADOR_VALOR_DESCRIPCION_CAMPO_MULTISELECTOPCION)(1)
						objSol.ListaPosiblesValores.Add(valor)
					End If
				Next
			End If

			Return objSol
		End Function
	End Class
End Namespace
