' TCP client contract with a primary and a secondary address and port, encryption ranging from
' plain text to TLSv12, and message framing chosen through the metadata setters. Incoming
' messages, state changes and errors arrive as events, while EnviarMensajeAlServidor reports only
' a Boolean send status. The address and port settings are write-only; EstadoConexion,
' ConexionDireccionIP and ConexionPuerto expose the current connection.
Imports WelmeVo.API.NET
Namespace Global.WelmeVo.Common.TCP.Client
Public Interface ITransActTCPClient
    Enum EstadoClienteConectado
        IniciandoConexion = 0
        ConexionEstablecida = 1
        ConexionDetenidaPorUsuario = 2
        ConexionCerrada = 3
    End Enum
    Enum TipoEncriptacion
        TextoPlano = 0
        SSLv2 = 1
        SSLv3 = 2
        TLSv1 = 3
        TLSv11 = 4
        TLSv12 = 5
    End Enum
    ''' <summary>
    ''' Framing modes are none, start and end separators, or a start separator followed by a length
    ''' field of fixed character count.
    ''' </summary>
    Enum TipoMetaDataMensajes
        SinMetaData = 0
        SeparadorInicio_SeparadorFin = 1
        SeparadorInicio_Largo = 2
    End Enum
    WriteOnly Property DireccionIP() As String
    WriteOnly Property DireccionIP2() As String
    WriteOnly Property Puerto As Integer
    WriteOnly Property Puerto2 As Integer
    ReadOnly Property EstadoConexion As EstadoClienteConectado
    ReadOnly Property ConexionDireccionIP() As String
    ReadOnly Property ConexionPuerto() As Integer
    ''' Inicia conexión TCP con servidor.
    Sub Conectar()
    ''' Detiene conexión.
    Sub Desconectar()
    ''' Envia un mensaje al servidor.
    Function EnviarMensajeAlServidor(ByVal Mensaje As String) As Boolean
    Sub SetCertificadoFromHex(ByVal HexCertificado As String)
    Sub SetCertificadoFromFilePFX(ByVal Path As String)
    Sub SetMetaDataSeparadorInicioYFin(ByVal SeparadorInicioMensaje As String, ByVal SeparadorFinMensaje As String)
    Sub SetMetaDataSeparadorInicioYLargo(ByVal SeparadorInicioMensaje As String, ByVal CantCaracteresLargo As Integer)
    Sub SetMsgInicio(ByVal MsgInicio As String)
    Event evtCambioEstadoConexion(ByVal Estado As EstadoClienteConectado)
    ''' <summary>
    ''' Extended state event that also carries the connection address, port and a message.
    ''' </summary>
    Event evtCambioEstadoConexion_v001(ByVal ConexionIP As String, ByVal ConexionPuerto As String, ByVal Estado As EstadoClienteConectado, ByVal Mensaje As String)
    Event evtLlegoMensajeDeServidor(ByVal Mensaje As String)
    Event evtOcurrioError(ByVal MensajeDeError As String)
End Interface
End Namespace
