Namespace IGUIController
''' <summary>
''' What the point of sale shows to its operator: field prompts, progress and messages.
''' </summary>
Public Interface IGUIController
    ''' <summary>
    ''' Configuracion's GUITipo key picks one of these by its number, TIPO_GUI_WINFORMS when the key
    ''' is missing.
    ''' </summary>
    Enum TipoGUI
        TIPO_GUI_WINFORMS = 0
        TIPO_GUI_NINGUNA = 9
    End Enum

    Event ReporteEscPressReportarAvance()

    ''' <summary>
    ''' The request is also the reply: the caller reads Valor, Cancelado and the other settable
    ''' members from the same object afterwards.
    ''' </summary>
    Sub PedirCampo(ByVal objSolicitud As ISolicitudCampoEnAPI)
    Sub ReportarAvance(ByVal objReporte As IReporteAvanceEnAPI)
    Sub ReportarFin()
    ''' <summary>
    ''' Takes its own position, like the X and Y in the request and report objects; Configuracion
    ''' defaults GUIPosicionX and GUIPosicionY to -1.
    ''' </summary>
    Sub ReportarMensaje(ByVal Texto As String, ByVal posicionX As Integer, ByVal posicionY As Integer)
End Interface

''' <summary>
''' A field the terminal asks the point of sale for. The GUI sets Valor and Cancelado.
''' </summary>
Public Interface ISolicitudCampoEnAPI
    ''' <summary>
    ''' One entry of ListaPosiblesValores, pairing a value with its description.
    ''' </summary>
    Structure PosiblesValores
        Public Valor As String
        Public Descripcion As String
    End Structure

    Property WFCampoKey() As String
    Property WFCampoTpoDatos() As String
    Property WFCampoDescripcion() As String
    Property WFCampoMensaje() As String
    Property WFCampoLargoMin() As Integer
    Property WFCampoLargoMax() As Integer
    Property WFCampoValorDesde() As String
    Property WFCampoValorHasta() As String
    Property WFCampoMascara() As String
    Property WFCampoRequerido() As Boolean
    Property WFCampoNoLegible() As Boolean
    Property ListaPosiblesValores() As List(Of PosiblesValores)
    ''' <summary>
    ''' Typed Object, unlike the String limits above, so the reader converts it itself.
    ''' </summary>
    Property ValorPorDefecto() As Object
    Property ValorObligarIngreso() As Boolean
    Property CodResp() As Integer
    Property MsgResp() As String
    Property Valor() As Object
    Property Cancelado() As Boolean
    Property MostrarTouchPad() As Boolean
    Property PosicionX() As Integer
    Property PosicionY() As Integer
    Property SoloLectura() As Boolean
    Property SegundosTimeoutIngreso() As Integer
End Interface

Public Interface IReporteAvanceEnAPI
    Property Descripcion() As String
    Property PosicionX() As Integer
    Property PosicionY() As Integer
    ''' <summary>
    ''' Boolean here, while the connection's PermiteCancelar and Configuracion's PermiteCancelar key
    ''' are Integers.
    ''' </summary>
    Property PermiteCancelar() As Boolean
End Interface
End Namespace
