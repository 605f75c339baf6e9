' Exposes the ITarjetasCierre_400 service operations as a typed WCF client that passes every call
' through to the channel supplied by ClientBase. Callers pick endpoint settings through a
' constructor, then call the operations, which send the request and return the service's response
' object.
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace CnxConcentrador.TarjCierre
    
    ''' <summary>
    ''' Holds no state of its own; the channel, its binding and its address all belong to
    ''' ClientBase.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class TarjetasCierre_400Client
        Inherits System.ServiceModel.ClientBase(Of WelmeVo.API.NET.CnxConcentrador.TarjCierre.ITarjetasCierre_400)
        Implements WelmeVo.API.NET.CnxConcentrador.TarjCierre.ITarjetasCierre_400
        
        ''' <summary>
        ''' Takes the endpoint for this contract from the application's configuration, so that
        ''' configuration must define one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the endpoint from code alone, with no configuration file.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Each call blocks until the service replies, and communication errors or faults from the
        ''' service propagate to the caller.
        ''' </summary>
        Public Function PostearCierre(ByVal Cierre As WelmeVo.API.NET.CnxConcentrador.TarjCierre.ITarjetasCierre_400Cierre) As WelmeVo.API.NET.CnxConcentrador.TarjCierre.ITarjetasCierre_400RespuestaPostearCierre Implements ITarjetasCierre_400.PostearCierre
            Return MyBase.Channel.PostearCierre(Cierre)
        End Function
        
        ''' <summary>
        ''' Looks up a close by its token string only.
        ''' </summary>
        Public Function ConsultarCierre(ByVal TokenNro As String) As WelmeVo.API.NET.CnxConcentrador.TarjCierre.ITarjetasCierre_400RespuestaConsultarCierre Implements ITarjetasCierre_400.ConsultarCierre
            Return MyBase.Channel.ConsultarCierre(TokenNro)
        End Function
        
        ''' <summary>
        ''' Cancels the close that matches the given token.
        ''' </summary>
        Public Function CancelarCierre(ByVal TokenNro As String) As WelmeVo.API.NET.CnxConcentrador.TarjCierre.ITarjetasCierre_400RespuestaCancelarCierre Implements ITarjetasCierre_400.CancelarCierre
            Return MyBase.Channel.CancelarCierre(TokenNro)
        End Function
        
        ''' <summary>
        ''' Sends the same Cierre message type and receives the same response type as PostearCierre.
        ''' </summary>
        Public Function PostearConsultaUltimoCierre(ByVal ConsultaUltimoCierre As WelmeVo.API.NET.CnxConcentrador.TarjCierre.ITarjetasCierre_400Cierre) As WelmeVo.API.NET.CnxConcentrador.TarjCierre.ITarjetasCierre_400RespuestaPostearCierre Implements ITarjetasCierre_400.PostearConsultaUltimoCierre
            Return MyBase.Channel.PostearConsultaUltimoCierre(ConsultaUltimoCierre)
        End Function
    End Class
End Namespace
