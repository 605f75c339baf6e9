' Holds the FPOS device's reply to the Num entry request and keeps the DATO field as text in
' DatoIngresado. New throws when the type the base class reads from the reply differs from
' TIPO_MENSAJE; otherwise it calls CargarRespuesta to parse the fields.
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
    Friend Class MensajeRespOpIngresarNumFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarNum

        ''' <summary>
        ''' Stays a String with no numeric conversion, so leading zeros and any non-digit characters
        ''' in DATO are kept as received.
        ''' </summary>
        Public Property DatoIngresado As String

        Public Sub New(ByVal strRespuesta As String)
            ' Chequear que el Mensaje recibido se corresponde con la respuesta generada por este objeto
            If Not (absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = MensajeRespOpIngresarNumFPOS.TIPO_MENSAJE) Then
                Throw New Exception("Error al crear mensaje del tipo " & MensajeRespOpIngresarNumFPOS.TIPO_MENSAJE.ToString & " con respuesta: " & strRespuesta)
            End If

            'Cargar Respuesta
            Me.CargarRespuesta(strRespuesta)
        End Sub

        Public Overrides ReadOnly Property TipoMensajeRecibido As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarNum
            End Get
        End Property

        ''' <summary>
        ''' Unlike the other reply classes here, this is private, so parsing of a reply happens only
        ''' through New, after the type check.
        ''' </summary>
        Private Sub CargarRespuesta(ByVal Msg As String)
            Dim Parametros As Dictionary(Of String, String) =
                Me.ObtenerCamposMensaje(Msg)

            '*******************************************************************
            'Cargar De Parámetros
            '*******************************************************************
            Me.DatoIngresado = Me.ObtenerValorCampo(Parametros, "DATO")
            '*******************************************************************
        End Sub

    End Class
End Namespace
