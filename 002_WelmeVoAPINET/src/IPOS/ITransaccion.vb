' A transaction modeled as named fields, each holding an Object value, a modifiable flag and a
' data-type string. Nested items are themselves ITransaccion instances, built with
' ConstruirTransaccionParaColeccion and attached under a field name with AgregarColeccion.
Namespace IPOS
Public Interface ITransaccion

    ReadOnly Property EsCentralizada As Boolean

    Function ObtenerValorCampoSiExiste(ByVal Campo As String) As Object
    Function ObtenerValorCampo(ByVal Campo As String) As Object
    Sub SetearValorCampo(ByVal Campo As String, ByVal Valor As Object, ByVal PermiteModificar As Boolean, ByVal TipoDatos As String)
    Sub EliminarCampo(ByVal Campo As String)
    Function ObtenerListaCampos() As List(Of ITransaccionCampo)
    Sub AgregarColeccion(ByVal Campo As String, ByVal objColeccionItem As ITransaccion)
    Function ConstruirTransaccionParaColeccion() As ITransaccion

End Interface

Public Interface ITransaccionCampo

    Property NombreCampo() As String
    Property ValorCampo() As Object
    Property PermiteModificar() As Boolean
    Property TipoDatos() As String

End Interface
End Namespace
