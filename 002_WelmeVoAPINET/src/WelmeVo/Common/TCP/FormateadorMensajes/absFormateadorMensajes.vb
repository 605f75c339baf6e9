Namespace Global.WelmeVo.Common.TCP.FormateadorMensajes
    ''' <summary>
    ''' Frames messages for a stream: ParsingDatosAEnviar wraps one message, and
    ''' UnParsingDatosRecibidos returns the whole messages read so far, keeping a partial one in
    ''' _RestoDeMensajePartido for the next read.
    ''' </summary>
    Public MustInherit Class absFormateadorMensajes
        Protected _RestoDeMensajePartido As String
        Protected _CantPartesAcumuladasHastaAhora As Integer

        Public MustOverride Function ParsingDatosAEnviar(ByVal strDatos As String) As String
        Public MustOverride Function UnParsingDatosRecibidos(ByVal strDatos As String) As List(Of String)
    End Class
End Namespace
