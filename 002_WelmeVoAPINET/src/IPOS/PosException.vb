Namespace IPOS
''' <summary>
''' An error the terminal reported, with its code.
''' </summary>
Public Class PosException
    Inherits Exception

    Public ReadOnly Property Codigo As Integer

    Public Sub New(ByVal Mensaje As String, ByVal Codigo As Integer)
        MyBase.New(Mensaje)
        Me.Codigo = Codigo
    End Sub
End Class
End Namespace
