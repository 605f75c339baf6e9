' Holds the FPOS device's reply to an alphanumeric entry request, with the text of the DATO field
' in DatoIngresado. New rejects replies whose message type, as read by the base class, is not
' TIPO_MENSAJE. CargarRespuesta then reads the field dictionary from ObtenerCamposMensaje and
' copies DATO without converting it.
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
    Friend Class MensajeRespOpIngresarAlfaFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarAlfa

        ''' <summary>
        ''' Kept as the String that ObtenerValorCampo returns; no trimming or length check is done
        ''' here.
        ''' </summary>
        Public Property DatoIngresado As String

        Public Sub New(ByVal strRespuesta As String)
            ' Chequear que el Mensaje recibido se corresponde con la respuesta generada por este objeto
            If Not (absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = MensajeRespOpIngresarAlfaFPOS.TIPO_MENSAJE) Then
                Throw New Exception("Error al crear mensaje del tipo " & MensajeRespOpIngresarAlfaFPOS.TIPO_MENSAJE.ToString & " con respuesta: " & strRespuesta)
            End If

            'Cargar Respuesta
            Me.CargarRespuesta(strRespuesta)
        End Sub

        Public Overrides ReadOnly Property TipoMensajeRecibido As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarAlfa
            End Get
        End Property

        ''' <summary>
        ''' Because it is public, it can be called again to replace DatoIngresado, without the type
        ''' check that New applies first.
        ''' </summary>
        Public Sub CargarRespuesta(ByVal Msg As String)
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
