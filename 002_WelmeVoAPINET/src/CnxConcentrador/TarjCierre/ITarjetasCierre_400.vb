Imports System.ServiceModel

Namespace CnxConcentrador.TarjCierre

    ''' <summary>
    ''' The close concentrator's service: a close is posted and answered with a token, which is
    ''' then queried or cancelled.
    ''' </summary>
    <ServiceContract()>
    Public Interface ITarjetasCierre_400
        <OperationContract()>
        Function PostearCierre(ByVal Cierre As ITarjetasCierre_400Cierre) As ITarjetasCierre_400RespuestaPostearCierre
        <OperationContract()>
        Function ConsultarCierre(ByVal TokenNro As String) As ITarjetasCierre_400RespuestaConsultarCierre
        <OperationContract()>
        Function CancelarCierre(ByVal TokenNro As String) As ITarjetasCierre_400RespuestaCancelarCierre
        <OperationContract()>
        Function PostearConsultaUltimoCierre(ByVal ConsultaUltimoCierre As ITarjetasCierre_400Cierre) As ITarjetasCierre_400RespuestaPostearCierre
    End Interface

    Public Class ITarjetasCierre_400Cierre
    End Class

    Public Class ITarjetasCierre_400RespuestaPostearCierre
    End Class

    Public Class ITarjetasCierre_400RespuestaConsultarCierre
    End Class

    Public Class ITarjetasCierre_400RespuestaCancelarCierre
    End Class

End Namespace
