' Stores the definition of one field to be requested from a person, together with the answer,
' behind the IGUIController.ISolicitudCampoEnAPI interface. Every property is a private backing
' field with a plain getter and setter, and nothing is validated, converted or compared. Limits
' such as the length bounds, the range bounds and the mask are only carried for whoever reads
' them. A new instance starts with strings and objects at Nothing, integers at 0 and booleans
' False, except ListaPosiblesValores, which starts as an empty list.
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
    ''' <summary>
    ''' Contiene los datos que definen un Campo que la WF thia que solicitar para poder continuar. 
    ''' La aplicación debe obtener esta definición e invocar a la interface correspondiente para solicitar a la persona señalada el dato. 
    ''' Luego debe poblar las propiedades Cancelado y Valor con la respuesta de la interface, y avisar al API que ya hay una respuesta
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class SolicitudCampoEnApiFPOS
        Implements IGUIController.ISolicitudCampoEnAPI

#Region "Properties"
        ''' <summary>
        ''' Stored as given; no uniqueness or format is enforced here.
        ''' </summary>
        Dim _WFCampoKey As String
        Public Property WFCampoKey() As String Implements IGUIController.ISolicitudCampoEnAPI.WFCampoKey
            Get
                Return _WFCampoKey
            End Get
            Set(ByVal value As String)
                _WFCampoKey = value
            End Set
        End Property

        ''' <summary>
        ''' The data type is kept as free text, and nothing ties it to the runtime type of Valor or
        ''' ValorPorDefecto, both of which are typed Object.
        ''' </summary>
        Dim _WFCampoTpoDatos As String
        Public Property WFCampoTpoDatos() As String Implements IGUIController.ISolicitudCampoEnAPI.WFCampoTpoDatos
            Get
                Return _WFCampoTpoDatos
            End Get
            Set(ByVal value As String)
                _WFCampoTpoDatos = value
            End Set
        End Property

        Dim _WFCampoDescripcion As String
        Public Property WFCampoDescripcion() As String Implements IGUIController.ISolicitudCampoEnAPI.WFCampoDescripcion
            Get
                Return _WFCampoDescripcion
            End Get
            Set(ByVal value As String)
                _WFCampoDescripcion = value
            End Set
        End Property

        Dim _WFCampoMensaje As String
        Public Property WFCampoMensaje() As String Implements IGUIController.ISolicitudCampoEnAPI.WFCampoMensaje
            Get
                Return _WFCampoMensaje
            End Get
            Set(ByVal value As String)
                _WFCampoMensaje = value
            End Set
        End Property

        ''' <summary>
        ''' The minimum and maximum lengths are stored independently, so nothing prevents a minimum
        ''' above the maximum. An unset bound reads as 0.
        ''' </summary>
        Dim _WFCampoLargoMin As Integer
        Public Property WFCampoLargoMin() As Integer Implements IGUIController.ISolicitudCampoEnAPI.WFCampoLargoMin
            Get
                Return _WFCampoLargoMin
            End Get
            Set(ByVal value As Integer)
                _WFCampoLargoMin = value
            End Set
        End Property

        Dim _WFCampoLargoMax As Integer
        Public Property WFCampoLargoMax() As Integer Implements IGUIController.ISolicitudCampoEnAPI.WFCampoLargoMax
            Get
                Return _WFCampoLargoMax
            End Get
            Set(ByVal value As Integer)
                _WFCampoLargoMax = value
            End Set
        End Property

        ''' <summary>
        ''' The lower and upper bounds of the range are kept as strings, so any numeric or date
        ''' comparison against Valor is left to the reader, and no ordering between the two bounds
        ''' is checked.
        ''' </summary>
        Dim _WFCampoValorDesde As String
        Public Property WFCampoValorDesde() As String Implements IGUIController.ISolicitudCampoEnAPI.WFCampoValorDesde
            Get
                Return _WFCampoValorDesde
            End Get
            Set(ByVal value As String)
                _WFCampoValorDesde = value
            End Set
        End Property

        Dim _WFCampoValorHasta As String
        Public Property WFCampoValorHasta() As String Implements IGUIController.ISolicitudCampoEnAPI.WFCampoValorHasta
            Get
                Return _WFCampoValorHasta
            End Get
            Set(ByVal value As String)
                _WFCampoValorHasta = value
            End Set
        End Property

        ''' <summary>
        ''' The mask text is stored as given; this class neither applies nor validates it.
        ''' </summary>
        Dim _WFCampoMascara As String
        Public Property WFCampoMascara() As String Implements IGUIController.ISolicitudCampoEnAPI.WFCampoMascara
            Get
                Return _WFCampoMascara
            End Get
            Set(ByVal value As String)
                _WFCampoMascara = value
            End Set
        End Property

        ''' <summary>
        ''' WFCampoRequerido and ValorObligarIngreso are separate flags with no interplay here, and
        ''' neither one affects Valor.
        ''' </summary>
        Dim _WFCampoRequerido As Boolean
        Public Property WFCampoRequerido() As Boolean Implements IGUIController.ISolicitudCampoEnAPI.WFCampoRequerido
            Get
                Return _WFCampoRequerido
            End Get
            Set(ByVal value As Boolean)
                _WFCampoRequerido = value
            End Set
        End Property

        Dim _WFCampoNoLegible As Boolean
        Public Property WFCampoNoLegible() As Boolean Implements IGUIController.ISolicitudCampoEnAPI.WFCampoNoLegible
            Get
                Return _WFCampoNoLegible
            End Get
            Set(ByVal value As Boolean)
                _WFCampoNoLegible = value
            End Set
        End Property

        ''' <summary>
        ''' Initialized when the object is created, so the getter returns an empty list rather than
        ''' Nothing until a caller assigns Nothing through the setter.
        ''' </summary>
        Dim _ListaPosiblesValores As New List(Of IGUIController.ISolicitudCampoEnAPI.PosiblesValores)
        Public Property ListaPosiblesValores() As List(Of IGUIController.ISolicitudCampoEnAPI.PosiblesValores) Implements IGUIController.ISolicitudCampoEnAPI.ListaPosiblesValores
            Get
                ' Returns the stored list itself, so items a caller adds are seen by every other
                ' holder of this object.
                Return _ListaPosiblesValores
            End Get
            Set(ByVal value As List(Of IGUIController.ISolicitudCampoEnAPI.PosiblesValores))
                ' Replaces the list reference outright; the previous list is neither copied nor
                ' cleared.
                _ListaPosiblesValores = value
            End Set
        End Property

        ''' <summary>
        ''' Typed Object, so any value can be stored; a default that is never set reads as Nothing.
        ''' </summary>
        Dim _ValorPorDefecto As Object
        Public Property ValorPorDefecto() As Object Implements IGUIController.ISolicitudCampoEnAPI.ValorPorDefecto
            Get
                Return _ValorPorDefecto
            End Get
            Set(ByVal value As Object)
                _ValorPorDefecto = value
            End Set
        End Property

        Dim _ValorObligarIngreso As Boolean
        Public Property ValorObligarIngreso() As Boolean Implements IGUIController.ISolicitudCampoEnAPI.ValorObligarIngreso
            Get
                Return _ValorObligarIngreso
            End Get
            Set(ByVal value As Boolean)
                _ValorObligarIngreso = value
            End Set
        End Property

        ''' <summary>
        ''' CodResp and MsgResp are independent fields, and nothing here keeps them consistent with
        ''' Cancelado or Valor.
        ''' </summary>
        Dim _CodResp As Integer
        Public Property CodResp() As Integer Implements IGUIController.ISolicitudCampoEnAPI.CodResp
            Get
                Return _CodResp
            End Get
            Set(ByVal value As Integer)
                _CodResp = value
            End Set
        End Property

        Dim _MsgResp As String
        Public Property MsgResp() As String Implements IGUIController.ISolicitudCampoEnAPI.MsgResp
            Get
                Return _MsgResp
            End Get
            Set(ByVal value As String)
                _MsgResp = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the answer as Object with no cast, so readers must convert it themselves; it stays
        ''' Nothing until set.
        ''' </summary>
        Dim _Valor As Object
        Public Property Valor() As Object Implements IGUIController.ISolicitudCampoEnAPI.Valor
            Get
                Return _Valor
            End Get
            Set(ByVal value As Object)
                _Valor = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False, so a request that was never answered reads as not cancelled.
        ''' </summary>
        Dim _Cancelado As Boolean
        Public Property Cancelado() As Boolean Implements IGUIController.ISolicitudCampoEnAPI.Cancelado
            Get
                Return _Cancelado
            End Get
            Set(ByVal value As Boolean)
                _Cancelado = value
            End Set
        End Property


        Dim _MostrarTouchPad As Boolean
        Public Property MostrarTouchPad() As Boolean Implements IGUIController.ISolicitudCampoEnAPI.MostrarTouchPad
            Get
                Return _MostrarTouchPad
            End Get
            Set(ByVal value As Boolean)
                _MostrarTouchPad = value
            End Set
        End Property

        ''' <summary>
        ''' The position values are stored with no range check; if unset, both read as 0.
        ''' </summary>
        Dim _PosicionX As Integer
        Public Property PosicionX() As Integer Implements IGUIController.ISolicitudCampoEnAPI.PosicionX
            Get
                Return _PosicionX
            End Get
            Set(ByVal value As Integer)
                _PosicionX = value
            End Set
        End Property

        Dim _PosicionY As Integer
        Public Property PosicionY() As Integer Implements IGUIController.ISolicitudCampoEnAPI.PosicionY
            Get
                Return _PosicionY
            End Get
            Set(ByVal value As Integer)
                _PosicionY = value
            End Set
        End Property

        Dim _SoloLectura As Boolean
        Public Property SoloLectura() As Boolean Implements IGUIController.ISolicitudCampoEnAPI.SoloLectura
            Get
                Return _SoloLectura
            End Get
            Set(ByVal value As Boolean)
                _SoloLectura = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given; this class starts no timer, and an unset value reads as 0.
        ''' </summary>
        Dim _SegundosTimeoutIngreso As Integer
        Public Property SegundosTimeoutIngreso() As Integer Implements IGUIController.ISolicitudCampoEnAPI.SegundosTimeoutIngreso
            Get
                Return _SegundosTimeoutIngreso
            End Get
            Set(ByVal value As Integer)
                _SegundosTimeoutIngreso = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The constructor is empty, so all state comes from field initializers and later property
        ''' assignments.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class
End Namespace
