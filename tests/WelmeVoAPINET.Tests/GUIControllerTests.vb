Imports System.Reflection
Imports System.Windows.Forms
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.WinFormsGUI

' Shows forms: in the collection of the tests that do (see TarjetasEmulacionTests).
<Collection("Tarjetas")>
Public Class GUIControllerTests

    ''' <summary>
    ''' The request as the program builds it from the terminal's ACARQC ("NAME=value" per field),
    ''' plus the touch pad and position that TransAct sets before asking.
    ''' </summary>
    Private Shared Function Solicitud(ParamArray Campos() As String) As SolicitudCampoEnApiFPOS
        ' Each field becomes <CAMPO>name<VALOR>value<FS> after the ACARQC command, the layout the
        ' terminal's message uses.
        Dim Cuerpo As String = "ACARQC"
        For Each Campo As String In Campos
            ' The split stops at the first "=", so a value that holds "=" or "@" and "|" stays
            ' whole. A field written without "=" has no second part and throws here.
            Dim Partes() As String = Campo.Split(New Char() {"="c}, 2)
            Cuerpo &= "<CAMPO>" & Partes(0) & "<VALOR>" & Partes(1) & "<FS>"
        Next
        ' The slot after <LRC> gets the body's length as five digits. For a body of only "ACARQC"
        ' it would be "00006".
        Dim Resultado As SolicitudCampoEnApiFPOS = New MensajeRespPedirCampoFPOS("<INICMD>" & Cuerpo & "<FINCMD><LRC>" & Len(Cuerpo).ToString("00000")).ObtenerSolicitudCampoEnAPI()
        Resultado.MostrarTouchPad = True
        Resultado.PosicionX = -1
        Resultado.PosicionY = -1
        Return Resultado
    End Function

    ''' <summary>
    ''' Keys reach the form as KeyPress events. SendKeys sends to the active window that a window
    ''' manager names, and Xvfb alone has none.
    ''' </summary>
    Friend Shared Sub Teclear(Destino As Control, Texto As String)
        ' OnKeyPress is protected, so it is reached by reflection with NonPublic and Instance.
        ' Calling it raises the control's KeyPress handlers directly, with no window manager
        ' involved.
        Dim OnKeyPress As MethodInfo = GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each Tecla As Char In Texto
            ' One event per character, in order, so "12345" arrives as five presses and Chr(27) as
            ' an Esc press.
            OnKeyPress.Invoke(Destino, New Object() {New KeyPressEventArgs(Tecla)})
        Next
    End Sub

    ''' <summary>
    ''' Runs Trabajo on this thread. Each field dialog it opens blocks in ShowDialog, whose message
    ''' loop runs this timer: the next of Respuestas answers it. Returns the dialogs answered, in
    ''' order. A dialog still open five seconds after its answer is closed, so the test fails
    ''' instead of hanging, and that failure is thrown once Trabajo returns.
    ''' </summary>
    Friend Shared Function Contestar(Trabajo As Action, ParamArray Respuestas() As Action(Of Form)) As List(Of Form)
        ' The dialogs answered so far, in order. Its count is also the index of the next answer in
        ' Respuestas.
        Dim Contestados As New List(Of Form)
        Dim Abandonado As Form = Nothing
        ' A Windows Forms timer ticks only through the message loop of this thread, which
        ' ShowDialog keeps pumping. At 50 ms a tick, 100 ticks are about five seconds.
        Using Reloj As New Timer With {.Interval = 50}
            Dim Vueltas As Integer = 0
            AddHandler Reloj.Tick,
                Sub()
                    Vueltas += 1
                    ' Takes only a modal, visible form owned by this thread, so forms that belong
                    ' to other threads are left alone.
                    Dim Dialogo As Form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not f.InvokeRequired)
                    If Dialogo Is Nothing Then Return
                    ' Each dialog is answered once, and only while answers remain. A dialog that
                    ' is already answered, or one beyond the last answer, falls through to the
                    ' count below.
                    If Not Contestados.Contains(Dialogo) AndAlso Contestados.Count < Respuestas.Length Then
                        Contestados.Add(Dialogo)
                        ' Restarting the count makes the five seconds run from the latest answer,
                        ' not from the start.
                        Vueltas = 0
                        Respuestas(Contestados.Count - 1)(Dialogo)
                    ElseIf Vueltas > 100 Then
                        Abandonado = Dialogo
                        ' Closing ends the ShowDialog call, so Trabajo can return. The form is
                        ' kept to be reported once Trabajo has returned.
                        Dialogo.Close()
                    End If
                End Sub
            Reloj.Start()
            ' Runs synchronously. The timer is disposed only after Trabajo returns, so it keeps
            ' answering every dialog Trabajo opens.
            Trabajo()
        End Using
        If Abandonado IsNot Nothing Then Throw New Exception(Abandonado.GetType().Name & " quedó abierto sin respuesta")
        Return Contestados
    End Function

    Private Shared Sub Pedir(Of T As Form)(Pedido As SolicitudCampoEnApiFPOS, Accion As Action(Of T))
        ' Call is needed to use a method of a New expression as a statement. Each dialog is cast
        ' to the form type the test expects before its answer runs.
        Contestar(Sub() Call New GUIController(False, False).PedirCampo(Pedido), Sub(f) Accion(DirectCast(f, T)))
    End Sub

    <Fact>
    Public Sub MontoTecleadoVuelveEnCentesimos()
        ' The default 89050 is replaced by what is typed. The typed digits 12345 come back as the
        ' whole number 12345, in hundredths.
        Dim Pedido = Solicitud("KEY=MONTO", "TIPODATOS=MNT", "DESCRIPCION=MONTO", "MENSAJE=Ingrese el monto", "VALORPORDEFECTO=89050",
                               "LARGOMIN=0", "LARGOMAX=0", "VALORDESDE=0", "VALORHASTA=1000", "MASCARA=999999.99", "REQUERIDO=TRUE", "SOLOLECTURA=FALSE")
        Pedir(Of FrmCampoMonto)(Pedido, Sub(f)
                                            Teclear(f, "12345")
                                            f.btnSiguiente.PerformClick()
                                        End Sub)
        Assert.False(Pedido.Cancelado)
        Assert.Equal(12345L, Pedido.Valor)
    End Sub

    <Fact>
    Public Sub MontoRequeridoRechazaCeroYUnoOpcionalSinMinimoLoAcepta()
        Dim Requerido = Solicitud("KEY=MONTO", "TIPODATOS=MNT", "DESCRIPCION=MONTO", "MENSAJE=Ingrese el monto", "VALORPORDEFECTO=0",
                                  "LARGOMIN=0", "LARGOMAX=0", "VALORDESDE=0", "VALORHASTA=0", "MASCARA=999999.99", "REQUERIDO=TRUE")
        Dim Aviso As String = ""
        ' The first click has nothing typed, with a default of 0 on a required field, so the error
        ' label is read before typing. The second click, after typing 5, is accepted, all within
        ' the one dialog.
        Pedir(Of FrmCampoMonto)(Requerido, Sub(f)
                                               f.btnSiguiente.PerformClick()
                                               Aviso = f.lblError.Text
                                               Teclear(f, "5")
                                               f.btnSiguiente.PerformClick()
                                           End Sub)
        Assert.Equal("¡Este campo es obligatorio!", Aviso)
        Assert.Equal(5L, Requerido.Valor)
        ' VALORDESDE is empty and REQUERIDO is FALSE, so pressing next with the default 0 must be
        ' accepted rather than rejected as for the required amount.
        Dim Opcional = Solicitud("KEY=PROPINA", "TIPODATOS=MNT", "DESCRIPCION=PROPINA", "MENSAJE=Ingrese la propina", "VALORPORDEFECTO=0",
                                 "LARGOMIN=0", "LARGOMAX=0", "VALORDESDE=", "VALORHASTA=0", "MASCARA=999999.99", "REQUERIDO=FALSE")
        Pedir(Of FrmCampoMonto)(Opcional, Sub(f) f.btnSiguiente.PerformClick())
        Assert.False(Opcional.Cancelado)
        Assert.Equal(0L, Opcional.Valor)
    End Sub

    <Fact>
    Public Sub NumeroTecleadoReemplazaAlDeDefecto()
        ' LARGOMIN and LARGOMAX are both 8, so the typed value has exactly the length allowed. It
        ' comes back as a string.
        Dim Pedido = Solicitud("KEY=NROCELULAR", "TIPODATOS=NUM", "DESCRIPCION=CELULAR", "MENSAJE=Ingrese el celular", "VALORPORDEFECTO=99123456",
                               "LARGOMIN=8", "LARGOMAX=8", "VALORDESDE=1", "VALORHASTA=99999999", "MASCARA=999999999", "REQUERIDO=TRUE")
        Pedir(Of FrmCampoNumerico)(Pedido, Sub(f)
                                               Teclear(f, "91234567")
                                               f.btnSiguiente.PerformClick()
                                           End Sub)
        Assert.False(Pedido.Cancelado)
        Assert.Equal("91234567", Pedido.Valor)
    End Sub

    <Fact>
    Public Sub TextoTecleadoReemplazaAlDeDefecto()
        Dim Pedido = Solicitud("KEY=TITULAR", "TIPODATOS=ALN", "DESCRIPCION=TITULAR", "MENSAJE=Ingrese el nombre del titular", "VALORPORDEFECTO=Juan Perez",
                               "LARGOMIN=1", "LARGOMAX=40", "MASCARA=XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX", "REQUERIDO=TRUE")
        Pedir(Of FrmCampoAlfaNumerico)(Pedido, Sub(f)
                                                   Teclear(f, "ANA LOPEZ")
                                                   f.btnSiguiente.PerformClick()
                                               End Sub)
        Assert.False(Pedido.Cancelado)
        Assert.Equal("ANA LOPEZ", Pedido.Valor)
    End Sub

    <Fact>
    Public Sub FechaTecleadaSegunLaMascara()
        ' With the mask mm/yy, the typed "1230" is month 12 of year 30. It lies inside 01/16 to
        ' 12/30 and comes back as the first day of that month.
        Dim Pedido = Solicitud("KEY=VENCIMIENTO", "TIPODATOS=FCH", "DESCRIPCION=VENCIMIENTO", "MENSAJE=Ingrese el vencimiento", "VALORPORDEFECTO=01/16",
                               "LARGOMIN=4", "LARGOMAX=4", "VALORDESDE=01/16", "VALORHASTA=12/30", "MASCARA=mm/yy", "REQUERIDO=TRUE")
        Pedir(Of FrmCampoFecha)(Pedido, Sub(f)
                                            Teclear(f, "1230")
                                            f.btnSiguiente.PerformClick()
                                        End Sub)
        Assert.False(Pedido.Cancelado)
        Assert.Equal(New Date(2030, 12, 1), Pedido.Valor)
    End Sub

    <Fact>
    Public Sub BooleanoVuelveComoSuValorPorDefecto()
        Dim Pedido = Solicitud("KEY=CONSFINAL", "TIPODATOS=BLN", "DESCRIPCION=CONS. FINAL", "MENSAJE=Especifique si es consumidor final", "VALORPORDEFECTO=0", "REQUERIDO=TRUE")
        ' Typing "S" and advancing is asserted to give the string "1", starting from a default of
        ' 0.
        Pedir(Of FrmCampoBoolean)(Pedido, Sub(f)
                                              Teclear(f, "S")
                                              f.btnSiguiente.PerformClick()
                                          End Sub)
        Assert.False(Pedido.Cancelado)
        Assert.Equal("1", Pedido.Valor)
    End Sub

    <Fact>
    Public Sub OpcionElegidaEnLaLista()
        ' Options are code@label pairs separated by "|". Row 2 is the third pair, "3@3", so the
        ' code "3" is expected.
        Dim Pedido = Solicitud("KEY=CUOTAS", "TIPODATOS=MUL", "DESCRIPCION=CANT. CUOTAS", "MENSAJE=Ingrese la cantidad de cuotas", "VALORPORDEFECTO=1",
                               "MULTISELECTOPCION=1@1|2@2|3@3|6@6|12@12")
        Pedir(Of FrmCampoMultiSelect)(Pedido, Sub(f)
                                                  Dim Lista = f.panCampo.Controls.OfType(Of ctlSpinner)().Single().dgvMultiSelectAbajo
                                                  Lista.CurrentCell = Lista.Rows(2).Cells(1)
                                                  f.btnSiguiente.PerformClick()
                                              End Sub)
        Assert.False(Pedido.Cancelado)
        Assert.Equal("3", Pedido.Valor)
    End Sub

    <Fact>
    Public Sub UnaSolaOpcionVuelveSinMostrarLaLista()
        ' A single option "1 @UNA CUOTA". Its code, "1 " before the "@", is asserted to come back
        ' as "1".
        Dim Pedido = Solicitud("KEY=CUOTAS", "TIPODATOS=MUL", "DESCRIPCION=CANT. CUOTAS", "MENSAJE=Ingrese la cantidad de cuotas", "MULTISELECTOPCION=1 @UNA CUOTA")
        ' A list shown would be closed unanswered, leaving no value.
        Pedir(Of FrmCampoMultiSelect)(Pedido, Sub(f) f.Close())
        Assert.False(Pedido.Cancelado)
        Assert.Equal("1", Pedido.Valor)
    End Sub

    <Fact>
    Public Sub EscCancelaElCampo()
        Dim Pedido = Solicitud("KEY=TITULAR", "TIPODATOS=ALN", "DESCRIPCION=TITULAR", "MENSAJE=Ingrese el nombre del titular", "LARGOMAX=40", "REQUERIDO=TRUE")
        ' Esc after two typed letters cancels the field, and Valor is asserted to be 0, not the
        ' typed text.
        Pedir(Of FrmCampoAlfaNumerico)(Pedido, Sub(f) Teclear(f, "AB" & Chr(27)))
        Assert.True(Pedido.Cancelado)
        Assert.Equal(0, Pedido.Valor)
    End Sub

    <Fact>
    Public Sub ElAvanceSeMuestraYSeCierraAlFinal()
        Dim GUI As New GUIController(False, False)
        ' ReportarAvance shows a non-modal form and returns, so the test reads the form right
        ' after without Contestar.
        GUI.ReportarAvance(New ReporteAvanceEnApiFPOS With {.Descripcion = "Procesando", .PosicionX = -1, .PosicionY = -1})
        ' Single fails if a progress form left open by another test is still visible on this
        ' thread.
        Dim Avance As FrmReporteAvance = Application.OpenForms.OfType(Of FrmReporteAvance)().Single(Function(f) f.Visible AndAlso Not f.InvokeRequired)
        ' The description "Procesando" is shown upper-cased.
        Assert.Equal("PROCESANDO", Avance.lblMensaje.Text)
        GUI.ReportarMensaje("Procesando cierre", -1, -1)
        ' ReportarMensaje changes the text of the same progress form rather than opening a new
        ' one.
        Assert.Equal("PROCESANDO CIERRE", Avance.lblMensaje.Text)
        GUI.ReportarFin()
        Assert.DoesNotContain(Avance, Application.OpenForms.OfType(Of FrmReporteAvance)())
    End Sub

    <Fact>
    Public Sub EscEnElAvanceAvisaLaCancelacion()
        ' This controller differs from the other tests' only in its first argument.
        Dim GUI As New GUIController(True, False)
        Dim Cancelada As Boolean = False
        AddHandler GUI.ReporteEscPressReportarAvance, Sub() Cancelada = True
        GUI.ReportarAvance(New ReporteAvanceEnApiFPOS With {.Descripcion = "Procesando", .PosicionX = -1, .PosicionY = -1, .PermiteCancelar = True})
        Dim Avance As FrmReporteAvance = Application.OpenForms.OfType(Of FrmReporteAvance)().Single(Function(f) f.Visible AndAlso Not f.InvokeRequired)
        ' The Esc press is handled synchronously, so the event has fired and the form is closed by
        ' the time the asserts run.
        Teclear(Avance, Chr(27))
        Assert.True(Cancelada)
        Assert.DoesNotContain(Avance, Application.OpenForms.OfType(Of FrmReporteAvance)())
        ' ReportarFin is still called after the form has closed.
        GUI.ReportarFin()
    End Sub
End Class
