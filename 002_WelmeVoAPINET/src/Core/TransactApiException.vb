Namespace Core
    ''' <summary>
    ''' A terminal error as the facades receive it, with the terminal's code.
    ''' </summary>
    Public Class TransactApiException
        Inherits Exception

        Public ReadOnly Property Codigo As Integer

        Public Sub New(ByVal Mensaje As String, ByVal Codigo As Integer)
            MyBase.New(Mensaje)
            Me.Codigo = Codigo
        End Sub
    End Class
End Namespace
