Imports System.Runtime.Serialization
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

    ''' <summary>
    ''' The close a point of sale posts: the transaction fields that the terminal's close request
    ''' (ACRRQC) also carries.
    ''' </summary>
    <DataContract()>
    Public Class ITarjetasCierre_400Cierre
        <DataMember()> Public Property ApiVer As Integer
        <DataMember()> Public Property EmpCod As String
        <DataMember()> Public Property TermCod As String
        <DataMember()> Public Property PdvId As String
        <DataMember()> Public Property MultiEmp As Integer
        <DataMember()> Public Property ProcId As Integer
        <DataMember()> Public Property ModificarCierre As Boolean
        <DataMember()> Public Property EmpHash As String
    End Class

    ''' <summary>
    ''' CodResp 0 means the close was taken; TokenNro is then what ConsultarCierre asks about.
    ''' </summary>
    <DataContract()>
    Public Class ITarjetasCierre_400RespuestaPostearCierre
        <DataMember()> Public Property CodResp As Integer
        <DataMember()> Public Property MsgResp As String
        <DataMember()> Public Property TokenNro As String
    End Class

    ''' <summary>
    ''' DatosCierre is the close data as the terminal's close-status reply holds it inside
    ''' DATOSCIERRE, here not compressed: "&lt;COLECCION&gt;&lt;CIERRE&gt;..." with each field as
    ''' "&lt;NAME&gt;&lt;VALOR&gt;value&lt;/VALOR&gt;&lt;/NAME&gt;" and nested collections.
    ''' </summary>
    <DataContract()>
    Public Class ITarjetasCierre_400RespuestaConsultarCierre
        <DataMember()> Public Property CodResp As Integer
        <DataMember()> Public Property MsgResp As String
        <DataMember()> Public Property Finalizado As Boolean
        <DataMember()> Public Property Estado As String
        <DataMember()> Public Property DisVoucher As String
        <DataMember()> Public Property DatosCierre As String
    End Class

    Public Class ITarjetasCierre_400RespuestaCancelarCierre
    End Class

End Namespace
