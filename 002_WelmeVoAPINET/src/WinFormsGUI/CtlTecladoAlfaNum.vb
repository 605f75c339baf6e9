' A user control that declares label and picture box fields in pairs matched by name suffix, plus
' a Boolean flag that starts True. Construction runs InitializeComponent, and disposal releases
' the components container before the base control tears itself down.
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace WinFormsGUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CtlTecladoAlfaNum
    Inherits System.Windows.Forms.UserControl

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each field is declared WithEvents, so any Handles clause binds to whatever control is
    ''' assigned to it. Until assignment it holds Nothing and raises no events.
    ''' </summary>
    Friend WithEvents pbS As System.Windows.Forms.PictureBox
    Friend WithEvents lblA As System.Windows.Forms.Label
    Friend WithEvents pbA As System.Windows.Forms.PictureBox
    Friend WithEvents lblP As System.Windows.Forms.Label
    Friend WithEvents pbP As System.Windows.Forms.PictureBox
    Friend WithEvents lblO As System.Windows.Forms.Label
    Friend WithEvents pbO As System.Windows.Forms.PictureBox
    Friend WithEvents lblGUION As System.Windows.Forms.Label
    Friend WithEvents pbGUION As System.Windows.Forms.PictureBox
    Friend WithEvents lbli As System.Windows.Forms.Label
    Friend WithEvents pbi As System.Windows.Forms.PictureBox
    Friend WithEvents lblU As System.Windows.Forms.Label
    Friend WithEvents pbU As System.Windows.Forms.PictureBox
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents pbY As System.Windows.Forms.PictureBox
    Friend WithEvents lblT As System.Windows.Forms.Label
    Friend WithEvents pbT As System.Windows.Forms.PictureBox
    Friend WithEvents lblR As System.Windows.Forms.Label
    Friend WithEvents pbR As System.Windows.Forms.PictureBox
    Friend WithEvents lblE As System.Windows.Forms.Label
    Friend WithEvents pbE As System.Windows.Forms.PictureBox
    Friend WithEvents lblW As System.Windows.Forms.Label
    Friend WithEvents pbW As System.Windows.Forms.PictureBox
    Friend WithEvents lblQ As System.Windows.Forms.Label
    Friend WithEvents pbQ As System.Windows.Forms.PictureBox
    Friend WithEvents lblNumDEL As System.Windows.Forms.Label
    Friend WithEvents pbNumDEL As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_ As System.Windows.Forms.Label
    Friend WithEvents pb_ As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' The initializer runs for each instance at construction, so every new control begins with
    ''' this flag set to True.
    ''' </summary>
    Private BloqMayus As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the call comes from finalization and the managed components
            ' are left alone. A container that is Nothing is skipped rather than dereferenced.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes the base UserControl dispose even if releasing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
