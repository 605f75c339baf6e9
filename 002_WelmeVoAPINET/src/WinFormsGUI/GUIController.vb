' Implements the GUI controller interface with WinForms: PedirCampo picks a modal input dialog
' from the request's data-type code, and the reporting methods drive one shared progress form. Any
' dialog or the progress form is centred on the caller's coordinates unless a coordinate is -1.
' PedirCampo hides the progress form before prompting. ReportarAvance or ReportarMensaje shows and
' updates the progress form, and ReportarFin closes it. When cancelling is allowed at
' construction, Escape on the progress form is re-raised as ReporteEscPressReportarAvance.
Imports WelmeVo.API.NET.IGUIController

Namespace WinFormsGUI
    Public Class GUIController
        Implements IGUIController.IGUIController

        Public Event ReporteEscPressReportarAvance() Implements IGUIController.IGUIController.ReporteEscPressReportarAvance
        ''' <summary>
        ''' Created once per controller and never replaced, so after ReportarFin closes it, later
        ''' report calls meet a disposed form.
        ''' </summary>
        Private WithEvents frmReporteAvance As New FrmReporteAvance
        Private _PermiteCancelar As Boolean = False
        Private _ApagarVentanaOnTop As Boolean = False

        Public Sub New(PermiteCancelar As Boolean, ApagarVentanaOnTop As Boolean)
            _PermiteCancelar = PermiteCancelar
            _ApagarVentanaOnTop = ApagarVentanaOnTop
            ' The handler is attached only when cancelling is allowed, so without that flag Escape
            ' is never forwarded. ReportarFin detaches it under the same condition.
            If _PermiteCancelar Then AddHandler frmReporteAvance.EvtEscPress, AddressOf EvtReportarAvance
        End Sub

        Private Sub EvtReportarAvance()
            RaiseEvent ReporteEscPressReportarAvance()
        End Sub

        Public Sub PedirCampo(objSolicitud As ISolicitudCampoEnAPI) Implements IGUIController.IGUIController.PedirCampo 'USADO PARA MSG PidiendoCampo Al imprimir /Pedir campos
            'antes de mostrar un campo, cerramos la de reporte avance (abierta con permite cancelar)
            Dim PosicionX As Integer = objSolicitud.PosicionX
            Dim PosicionY As Integer = objSolicitud.PosicionY

            ' Hide keeps the form alive, so a later ReportarAvance can show it again.
            frmReporteAvance.Hide()
            Select Case objSolicitud.WFCampoTpoDatos
                Case "MNT"
                    Dim frm As New FrmCampoMonto(objSolicitud)
                    ' Subtracting half the size centres the form on the point, e.g. PosicionX 500
                    ' with Width 300 gives Left 350.
                    If PosicionX <> -1 Then frm.Left = PosicionX - frm.Width / 2
                    If PosicionY <> -1 Then frm.Top = PosicionY - frm.Height / 2
                    ' Manual start position stops the form's default placement from overriding the
                    ' coordinates. An axis left at -1 keeps the form's current value.
                    If PosicionX <> -1 Or PosicionY <> -1 Then frm.StartPosition = FormStartPosition.Manual
                    frm.ShowDialog()
                    ' ShowDialog blocks until the dialog closes. A form shown modally is not
                    ' disposed on close, so it is disposed here.
                    frm.Dispose()
                Case "NUM", "LON", "NU0"
                    ' NU0 shares the numeric dialog with NUM and LON and differs only by this
                    ' flag.
                    Dim Forzar0 As Boolean = objSolicitud.WFCampoTpoDatos = "NU0"
                    Dim frm As New FrmCampoNumerico(objSolicitud, Forzar0)
                    If PosicionX <> -1 Then frm.Left = PosicionX - frm.Width / 2
                    If PosicionY <> -1 Then frm.Top = PosicionY - frm.Height / 2
                    If PosicionX <> -1 Or PosicionY <> -1 Then frm.StartPosition = FormStartPosition.Manual
                    frm.ShowDialog()
                    frm.Dispose()
                Case "ALN"
                    Dim frm As New FrmCampoAlfaNumerico(objSolicitud)
                    If PosicionX <> -1 Then frm.Left = PosicionX - frm.Width / 2
                    If PosicionY <> -1 Then frm.Top = PosicionY - frm.Height / 2
                    If PosicionX <> -1 Or PosicionY <> -1 Then frm.StartPosition = FormStartPosition.Manual
                    frm.ShowDialog()
                    frm.Dispose()
                Case "FCH"
                    Dim frm As New FrmCampoFecha(objSolicitud)
                    If PosicionX <> -1 Then frm.Left = PosicionX - frm.Width / 2
                    If PosicionY <> -1 Then frm.Top = PosicionY - frm.Height / 2
                    If PosicionX <> -1 Or PosicionY <> -1 Then frm.StartPosition = FormStartPosition.Manual
                    frm.ShowDialog()
                    frm.Dispose()
                Case "BLN"
                    Dim frm As New FrmCampoBoolean(objSolicitud)
                    If PosicionX <> -1 Then frm.Left = PosicionX - frm.Width / 2
                    If PosicionY <> -1 Then frm.Top = PosicionY - frm.Height / 2
                    If PosicionX <> -1 Or PosicionY <> -1 Then frm.StartPosition = FormStartPosition.Manual
                    frm.ShowDialog()
                    frm.Dispose()
                Case "MUL"
                    ' When there is exactly one option and the field is editable, no dialog is
                    ' shown and that option is taken as chosen. A read-only single option still
                    ' opens the dialog.
                    If objSolicitud.ListaPosiblesValores.Count = 1 And Not objSolicitud.SoloLectura Then ' si solo uno hago de cuenta que fue el elegido
                        System.Threading.Thread.Sleep(250) ' 05/10/2015: este sleep algo permite, capaz que un kbhit que arma el frm
                        ' The result goes on the request itself, the same object each dialog
                        ' receives, with surrounding spaces trimmed.
                        objSolicitud.Valor = Trim(objSolicitud.ListaPosiblesValores(0).Valor)
                        objSolicitud.Cancelado = False ' 25/04/2019 llamada por API, no habia ningun tratamiento del supuesto
                    Else
                        Dim frm As New FrmCampoMultiSelect(objSolicitud)
                        If PosicionX <> -1 Then frm.Left = PosicionX - frm.Width / 2
                        If PosicionY <> -1 Then frm.Top = PosicionY - frm.Height / 2
                        If PosicionX <> -1 Or PosicionY <> -1 Then frm.StartPosition = FormStartPosition.Manual
                        'no necesito data set; en servicio GUI solo necesito lo que sale del campo, no armo tablas
                        frm.ShowDialog()
                        frm.Dispose() 'este dispose permite volver a reutilizar este servicio GUI no esta recolectando 65.000 frmsCampo
                    End If
                Case Else
                    ' An unknown type code throws, naming the type and the field key.
                    Throw New Exception("Tipo de Datos " & objSolicitud.WFCampoTpoDatos & " del Campo " & objSolicitud.WFCampoKey & " no soportado para pedir en API")
            End Select
        End Sub

        Public Sub ReportarAvance(objReporte As IReporteAvanceEnAPI) Implements IGUIController.IGUIController.ReportarAvance 'USADO PARA MSG ProcesFull (se llama desde su reportar)
            Dim PosicionX As Integer = objReporte.PosicionX
            Dim PosicionY As Integer = objReporte.PosicionY

            If PosicionX <> -1 Then frmReporteAvance.Left = PosicionX - frmReporteAvance.Width / 2
            If PosicionY <> -1 Then frmReporteAvance.Top = PosicionY - frmReporteAvance.Height / 2
            If PosicionX <> -1 Or PosicionY <> -1 Then frmReporteAvance.StartPosition = FormStartPosition.Manual
            Try
                ' Show on a form already closed by ReportarFin, or closed by the user, throws
                ' ObjectDisposedException. That exception is turned into a cancellation message.
                frmReporteAvance.Show()
                frmReporteAvance.Descripcion = objReporte.Descripcion
                ' Cancelling is offered only when both the controller and this report allow it.
                frmReporteAvance.PermiteCancelar = _PermiteCancelar And objReporte.PermiteCancelar
                frmReporteAvance.ApagarVentanaOnTop = _ApagarVentanaOnTop
            Catch ex As ObjectDisposedException
                Throw New Exception("OPERACION CANCELADA DESDE PC")
            End Try
        End Sub

        Public Sub ReportarFin() Implements IGUIController.IGUIController.ReportarFin 'cierra el msg de reporte avance
            ' Removing the same delegate that the constructor added keeps the form from re-raising
            ' Escape after the run ends.
            If _PermiteCancelar Then RemoveHandler frmReporteAvance.EvtEscPress, AddressOf EvtReportarAvance
            ' Closing a modeless form disposes it, so this controller's progress form cannot be
            ' shown again afterwards.
            frmReporteAvance.Close()
        End Sub

        ''' <summary>
        ''' The same progress form is reused with the same centring rule. PermiteCancelar and
        ''' ApagarVentanaOnTop keep whatever the last ReportarAvance set. There is no
        ''' ObjectDisposedException handling here, so a call after ReportarFin fails with that
        ''' exception directly.
        ''' </summary>
        Public Sub ReportarMensaje(Texto As String, posicionX As Integer, posicionY As Integer) Implements IGUIController.IGUIController.ReportarMensaje
            If posicionX <> -1 Then frmReporteAvance.Left = posicionX - frmReporteAvance.Width / 2
            If posicionY <> -1 Then frmReporteAvance.Top = posicionY - frmReporteAvance.Height / 2
            If posicionX <> -1 Or posicionY <> -1 Then frmReporteAvance.StartPosition = FormStartPosition.Manual
            frmReporteAvance.Show()
            frmReporteAvance.Descripcion = Texto
        End Sub
    End Class
End Namespace
