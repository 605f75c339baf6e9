' Holds the FPOS device's reply to the version query and spreads four fields of the reply over
' four string properties. New throws when the base class reads a type other than TIPO_MENSAJE from
' the reply. Otherwise CargarRespuesta gets the field dictionary from ObtenerCamposMensaje once
' and looks up each key in it.
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
    Friend Class MensajeRespOpObtenerVersionesFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPObtenerVersiones

        ''' <summary>
        ''' Filled from field VSO; VersionApp, NroSerie and Dispositivo come from VAPP, SN and
        ''' DISMOD respectively.
        ''' </summary>
        Public Property VersionSO As String
        Public Property VersionApp As String
        Public Property NroSerie As String
        Public Property Dispositivo As String

        Public Sub New(ByVal strRespuesta As String)
            ' Chequear que el Mensaje recibido se corresponde con la respuesta generada por este objeto
            If Not (absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = MensajeRespOpObtenerVersionesFPOS.TIPO_MENSAJE) Then
                Throw New Exception("Error al crear mensaje del tipo " & MensajeRespOpObtenerVersionesFPOS.TIPO_MENSAJE.ToString & " con respuesta: " & strRespuesta)
            End If

            'Cargar Respuesta
            Me.CargarRespuesta(strRespuesta)
        End Sub

#Region "Metodos requeridos por absMensajeRecibidoDesdeFPOS"
        Public Overrides ReadOnly Property TipoMensajeRecibido As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPObtenerVersiones
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Because it is public, it can reload the four properties from another reply without New's
        ''' type check. The properties are set in the order shown, so if one lookup throws, the
        ''' later properties keep their old values.
        ''' </summary>
        Public Sub CargarRespuesta(ByVal Msg As String)
            Dim Parametros As Dictionary(Of String, String) =
                Me.ObtenerCamposMensaje(Msg)

            '*******************************************************************
            'Cargar De Parámetros
            '*******************************************************************
            Me.VersionSO = Me.ObtenerValorCampo(Parametros, "VSO")
            Me.VersionApp = Me.ObtenerValorCampo(Parametros, "VAPP")
            Me.NroSerie = Me.ObtenerValorCampo(Parametros, "SN")
            Me.Dispositivo = Me.ObtenerValorCampo(Parametros, "DISMOD")
            '*******************************************************************
        End Sub

    End Class
End Namespace
