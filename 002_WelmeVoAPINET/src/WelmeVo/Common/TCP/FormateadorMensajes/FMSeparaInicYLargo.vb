Imports WelmeVo.API.NET
Imports System.Collections.Generic

Namespace Global.WelmeVo.Common.TCP.FormateadorMensajes
    Public Class FMSeparaInicYLargo
        Inherits absFormateadorMensajes

        ''' <summary>
        ''' Start separator text, set only by the constructor and checked there.
        ''' </summary>
        Private _SeparadorInicioMensaje As String
        Private _CantCaracteresLargo As Integer

        ''' <summary>
        ''' The start separator must be non-empty and the length count positive, or construction
        ''' throws. Both parsing methods always throw InvalidOperationException.
        ''' </summary>
        Public Sub New(ByVal SeparadorInicioMensaje As String, ByVal CantCaracteresLargo As Integer)
            _SeparadorInicioMensaje = SeparadorInicioMensaje
            _CantCaracteresLargo = CantCaracteresLargo

            ' Runs after both fields are set, since the check reads the fields, not the
            ' parameters; if it throws, the remainder below is never reset.
            ValidarSeparadorYLargo()
            _RestoDeMensajePartido = ""
        End Sub

        Private Sub ValidarSeparadorYLargo()
            ' VB's = on strings treats Nothing as equal to "", so a Nothing separator is rejected
            ' here too.
            If _SeparadorInicioMensaje = "" Then Throw New Exception("DEBE ESPECIFICAR UN SEPARADOR DE INICIO!")
            ' Zero and negatives both fail, for example 0 or -3; the exception is a plain
            ' Exception, not an ArgumentException.
            If _CantCaracteresLargo <= 0 Then Throw New Exception("DEBE ESPECIFICARSE LA CANTIDAD DE CARACTERES DEL LARGO!")
        End Sub

        Public Overrides Function ParsingDatosAEnviar(ByVal strDatos As String) As String
            Throw New InvalidOperationException
        End Function

        Public Overrides Function UnParsingDatosRecibidos(ByVal strDatos As String) As List(Of String)
            Throw New InvalidOperationException
        End Function

    End Class

End Namespace
