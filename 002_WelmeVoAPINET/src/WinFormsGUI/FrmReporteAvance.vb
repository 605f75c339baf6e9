Namespace WinFormsGUI
Public Class FrmReporteAvance

    Private LARGO_MAX_PERMITIDO As Integer = 200
    Private WithEvents tmrFocus As New Timer
    Private _PermiteCancelar As Boolean = False
    Private _ApagarVentanaOnTop As Boolean = False

    ''' <summary>
    ''' Evento que se desencadena en el momento del "Activated" del formulario (o Ventana)
    ''' </summary>
    ''' <remarks>Se usa para detectar este evento ante diálogos Modales iniciados en el "Load"</remarks>
    ''' <history>
    '''     10/12/2005  Creado
    '''     18/07/2007  Incorporación de la opción para que no se active (FORZADAMENTE) la ventana
    ''' </history>
    Private Sub FrmCampoTemplate_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Con la intención de que los Formularios Modales siempre estén en el frente
        'y del frente dada la intención de que la oprima el usuario en la idea de que
        'sea evidente que el mismo usuario por el sólo hecho de tener que Oprimir algo (para que el Formulario Modal desaparezca)
        'tenga que constatar detenidamente el mensaje y en sí está bien su "Visibilidad Obligatoria"
        Me.tmrFocus.Interval = 100
        ' Activate inside the tick raises Activated again, which only re-enables the timer. The
        ' form therefore keeps reclaiming focus every 100 ms, so KeyPreview can catch Escape.
        Me.tmrFocus.Enabled = True
    End Sub

    ''' <summary>
    ''' Timer para robarle el Focus :) y permanecer a la fuerza en el frente
    ''' </summary>
    ''' <remarks>Al mantener el formulario activo se pueden capturar las teclas &lt;Esc&gt;</remarks>
    ''' <history>
    '''     09/08/2006  Creado
    '''     19/07/2007  Incorporación de la opción para que no se active (FORZADAMENTE) la ventana
    ''' </history>
    Private Sub tmrFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFocus.Tick
        ' Any error from Activate is discarded so a tick never raises an exception.
        Try
            'Si no se quiere activar FORZOSAMENTE la ventana, no se envía al frente
            If Not Me._ApagarVentanaOnTop Then Me.Activate()
        Catch exc As Exception
            'No se atiende el error
        End Try
    End Sub

    ''' <summary>
    ''' The timer is not one of the form's components, so it is released here; otherwise it would
    ''' keep ticking on the closed form.
    ''' </summary>
    Private Sub FrmReporteAvance_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        tmrFocus.Dispose()
    End Sub

    ''' <summary>Evento disparado al presionar &lt;ESC&gt; en caso de deber cancelar lo que se está realizando.
    ''' </summary>
    ''' <history>    18/07/2007  Creado
    ''' </history>
    Public Event EvtEscPress()

    ''' <summary>
    ''' Captura el KeyPress para cancelar la Transacción o lo que esté pasando
    ''' en curso
    ''' </summary>
    ''' <history>
    '''    18/07/2007  Creado
    ''' </history>
    Private Sub FrmCampoTemplate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Escape (character 27) is honoured only while PermiteCancelar is True. The form is closed
        ' before EvtEscPress is raised, so handlers run once the window is already closing.
        Dim strMensajeAnterior As String = Me.lblMensaje.Text

        'Si presiono <Esc> y el Formulario admite Cancelar
        If Asc(e.KeyChar) = 27 AndAlso Me._PermiteCancelar Then
            'Cierro el Formulario
            Me.Close()

            'Y le digo a los factores externos que se cancele la operación
            RaiseEvent EvtEscPress()
        End If

    End Sub

    Public WriteOnly Property Descripcion() As String
        Set(ByVal Value As String)
            ' VB Trim turns Nothing into an empty string, so Nothing blanks the message instead of
            ' failing.
            Me.lblMensaje.Text = Trim(Value).ToUpper()
            ' DoEvents repaints the new text while the caller keeps the UI thread busy. It also
            ' processes pending input, so EvtEscPress can fire during this call.
            Application.DoEvents()
        End Set
    End Property

    ''' <summary>
    ''' Ya tenía esta propiedad pero dentro del Panel1, por lo que no se
    ''' actualizaba para poder cerrar el Formulario; ahora que está
    ''' fuera del Panel1 y con una etiqueta visible, ya se puede usar
    ''' el &lt;esc&gt;
    ''' 
    ''' Sólo cambia la Visibilidad de la etiqueta
    ''' 
    ''' </summary>
    ''' <history>
    '''   08/06/2008  Modificado
    ''' </history>
    Public WriteOnly Property PermiteCancelar() As Boolean
        Set(ByVal Value As Boolean)
            Me._PermiteCancelar = Value
            Me.lblEscSalir.Visible = Value
            Application.DoEvents()
        End Set
    End Property

    Public WriteOnly Property ApagarVentanaOnTop() As Boolean
        Set(ByVal Value As Boolean)
            Me._ApagarVentanaOnTop = Value

            ' True turns off both TopMost and the timer's forced activation. False restores both.
            If Value Then
                Me.TopMost = False
            Else
                Me.TopMost = True
            End If

            Application.DoEvents()
        End Set
    End Property

End Class
End Namespace
