Namespace Core
    ''' <summary>
    ''' Typed access to the fields of a transaction.
    ''' </summary>
    Public Interface ICampos
        ''' <summary>
        ''' Every setter takes the field name, the typed value and PermiteModificar; the matching
        ''' getter reads the value back by the same name.
        ''' </summary>
        Sub SetCampo_Boolean(ByVal Campo As String, ByVal Valor As Boolean, ByVal PermiteModificar As Boolean)
        Sub SetCampo_DateTime(ByVal Campo As String, ByVal Valor As Date, ByVal PermiteModificar As Boolean)
        Sub SetCampo_Integer(ByVal Campo As String, ByVal Valor As Integer, ByVal PermiteModificar As Boolean)
        Sub SetCampo_Long(ByVal Campo As String, ByVal Valor As Long, ByVal PermiteModificar As Boolean)
        Sub SetCampo_String(ByVal Campo As String, ByVal Valor As String, ByVal PermiteModificar As Boolean)
        ''' <summary>
        ''' A collection field comes back as a list of ICampos, so each item is read with these same
        ''' typed getters, down to any nested collection.
        ''' </summary>
        Function GetCampo_Coleccion(ByVal Campo As String) As List(Of ICampos)
        Function GetCampo_Boolean(ByVal Campo As String) As Boolean
        Function GetCampo_DateTime(ByVal Campo As String) As Date
        Function GetCampo_Integer(ByVal Campo As String) As Integer
        Function GetCampo_Long(ByVal Campo As String) As Long
        Function GetCampo_String(ByVal Campo As String) As String
    End Interface
End Namespace
