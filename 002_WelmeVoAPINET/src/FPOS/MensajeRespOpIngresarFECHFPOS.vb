' Holds the FPOS device's reply to a date entry request and turns its DATO field into a Date in
' DatoIngresado. New checks the reply's type, as read by the base class, against TIPO_MENSAJE.
' Only then does CargarRespuesta parse the fields and split DATO by position, so a malformed date
' makes construction fail.
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
    Friend Class MensajeRespOpIngresarFECHFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarFech

        Public Property DatoIngresado As Date

        Public Sub New(ByVal strRespuesta As String)
            ' Chequear que el Mensaje recibido se corresponde con la respuesta generada por este objeto
            If Not (absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = MensajeRespOpIngresarFECHFPOS.TIPO_MENSAJE) Then
                Throw New Exception("Error al crear mensaje del tipo " & MensajeRespOpIngresarFECHFPOS.TIPO_MENSAJE.ToString & " con respuesta: " & strRespuesta)
            End If

            'Cargar Respuesta
            Me.CargarRespuesta(strRespuesta)
        End Sub

        Public Overrides ReadOnly Property TipoMensajeRecibido As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarFech
            End Get
        End Property

        Public Sub CargarRespuesta(ByVal Msg As String)
            Dim Parametros As Dictionary(Of String, String) =
                Me.ObtenerCamposMensaje(Msg)

            '*******************************************************************
            'Los campos se reciben en formato: DDMMYYYY
            '*******************************************************************
            Dim Fecha As String = Me.ObtenerValorCampo(Parametros, "DATO")
            ' The positions are fixed: characters 0-1 are the day, 2-3 the month and 4-7 the year.
            ' Text shorter than eight characters makes Substring throw
            ' ArgumentOutOfRangeException, and anything after the eighth character is ignored.
            Dim Dia As String = Fecha.Substring(0, 2)
            Dim Mes As String = Fecha.Substring(2, 2)
            Dim Ano As String = Fecha.Substring(4, 4)
            ' Non-digit parts make CInt throw, and the Date constructor rejects impossible values
            ' such as month 13 with ArgumentOutOfRangeException. The resulting time of day is
            ' midnight.
            Me.DatoIngresado = New Date(CInt(Ano), CInt(Mes), CInt(Dia))
        End Sub

    End Class
End Namespace
