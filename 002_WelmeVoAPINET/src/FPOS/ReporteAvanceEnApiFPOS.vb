' Stores the values of one progress report as the IGUIController.IReporteAvanceEnAPI interface
' exposes them: a description, an X and Y position, and whether cancelling is allowed. Every
' member is plain get/set storage with no checks. A new instance therefore starts with Descripcion
' as Nothing, both positions at 0 and PermiteCancelar False.
Namespace FPOS
    ''' <summary>
    ''' Contiene los datos con los cuales el API de TransAct reporta su avance hacia una aplicación que utilizara el API
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class ReporteAvanceEnApiFPOS
        Implements IGUIController.IReporteAvanceEnAPI

#Region "Properties"
        Dim _Descripcion As String
        Public Property Descripcion() As String Implements IGUIController.IReporteAvanceEnAPI.Descripcion
            Get
                Return _Descripcion
            End Get
            Set(ByVal value As String)
                _Descripcion = value
            End Set
        End Property

        Dim _PosicionX As Integer
        Public Property PosicionX() As Integer Implements IGUIController.IReporteAvanceEnAPI.PosicionX
            Get
                Return _PosicionX
            End Get
            Set(ByVal value As Integer)
                _PosicionX = value
            End Set
        End Property

        Dim _PosicionY As Integer
        Public Property PosicionY() As Integer Implements IGUIController.IReporteAvanceEnAPI.PosicionY
            Get
                Return _PosicionY
            End Get
            Set(ByVal value As Integer)
                _PosicionY = value
            End Set
        End Property

        ''' <summary>
        ''' Auto-implemented, unlike the other three properties, but it behaves the same way: the
        ''' value read is the value last set.
        ''' </summary>
        Public Property PermiteCancelar As Boolean Implements IGUIController.IReporteAvanceEnAPI.PermiteCancelar


#End Region

        Public Sub New()

        End Sub
    End Class
End Namespace
