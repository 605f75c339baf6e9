' Frames outgoing text between a start and an end separator, and splits incoming stream text back
' into messages. The constructor fixes the two separators, which must be non-empty and different.
' ParsingDatosAEnviar rejects text that contains either separator, so each framed message splits
' cleanly when received. UnParsingDatosRecibidos keeps the trailing unfinished message of one read
' in the inherited remainder field and prefixes it to the next read. It also counts consecutive
' reads that end unfinished, and throws once that count has reached three.
Imports WelmeVo.API.NET
Imports System.Collections.Generic
Imports System.Linq

Namespace Global.WelmeVo.Common.TCP.FormateadorMensajes
    Public Class FMSeparaInicYSeparaFin
        Inherits absFormateadorMensajes

        Private _SeparadorInicioMensaje As String
        Private _SeparadorFinMensaje As String

        Public Sub New(ByVal SeparadorInicioMensaje As String, ByVal SeparadorFinMensaje As String)
            _SeparadorInicioMensaje = SeparadorInicioMensaje
            _SeparadorFinMensaje = SeparadorFinMensaje

            ValidarSeparadores()
            ' Starts with no carried-over text, so the first read must begin with the start
            ' separator.
            _RestoDeMensajePartido = ""
        End Sub

        Private Sub ValidarSeparadores()
            ' Equal separators would make the end-plus-start pattern used for splitting ambiguous.
            If _SeparadorInicioMensaje = "" Or _SeparadorFinMensaje = "" Then Throw New Exception("DEBEN ESPECIFICARSE LOS DOS SEPARADORES")
            If _SeparadorInicioMensaje = _SeparadorFinMensaje Then Throw New Exception("LOS SEPARADORES DE INICIO Y FIN DEBEN SER DISTINTOS")
        End Sub

        Public Overrides Function ParsingDatosAEnviar(ByVal strDatos As String) As String
            ControlarQueNoContegaCaracteresSeparadores(strDatos)
            ' With "<" and ">", the text "ab" is sent as "<ab>".
            Return _SeparadorInicioMensaje & strDatos & _SeparadorFinMensaje
        End Function

        Private Sub ControlarQueNoContegaCaracteresSeparadores(ByVal strDatos As String)
            If Not strDatos.IndexOf(_SeparadorInicioMensaje) = -1 Then
                Throw New Exception("MENSAJE NO PUEDE CONTENER EL SEPARADOR DE INICIO EN SU CONTENIDO")
            End If
            If Not strDatos.IndexOf(_SeparadorFinMensaje) = -1 Then
                Throw New Exception("MENSAJE NO PUEDE CONTENER EL SEPARADOR DE FIN EN SU CONTENIDO")
            End If
        End Sub

        Public Overrides Function UnParsingDatosRecibidos(ByVal strDatos As String) As List(Of String)
            Dim SeparadasPorInicio As New List(Of String)
            Dim hayQueAcumularParaTratarComoRestoParaProximaVez As Boolean = False

            strDatos = _RestoDeMensajePartido & strDatos
            _RestoDeMensajePartido = ""

            ' Data out of step with the framing fails here. The remainder was already cleared
            ' above, so any carried text is dropped.
            If Not Left(strDatos, Len(_SeparadorInicioMensaje)) = _SeparadorInicioMensaje Then Throw New Exception("MENSAJE INCOMPLETO")

            ' Putting the end separator in front, and the start separator at the back when the
            ' data ends complete, leaves every message between end+start pairs. With start "<" and
            ' end ">", "<a><b>" becomes "><a><b><" and splits into "a" and "b". Empty pieces are
            ' kept so that a read ending in "><" carries an empty last piece, not the complete
            ' message before it.
            strDatos = _SeparadorFinMensaje & strDatos
            If Right(strDatos, Len(_SeparadorFinMensaje)) = _SeparadorFinMensaje Then
                strDatos += _SeparadorInicioMensaje
                ' A read that ends on a full message resets the count of consecutive unfinished
                ' reads.
                _CantPartesAcumuladasHastaAhora = 0
            Else
                ' The last split piece is then an unfinished message, which is kept for the next
                ' call instead of being returned.
                hayQueAcumularParaTratarComoRestoParaProximaVez = True
            End If

            Dim separadores() As String = {(_SeparadorFinMensaje & _SeparadorInicioMensaje)}
            Dim partes() As String = strDatos.Split(separadores, StringSplitOptions.None)

            Dim contador As Integer = 1
            For Each parte In partes
                If contador = partes.Count And hayQueAcumularParaTratarComoRestoParaProximaVez Then
                    ' With "<" and ">", the read "<a><b" becomes "><a><b" and splits into "", "a"
                    ' and "b". "a" is returned and "<b" is stored. If three such reads come in a
                    ' row, the next one throws here.
                    If _CantPartesAcumuladasHastaAhora = 3 Then
                        Throw New Exception("LLEGARON (" & _CantPartesAcumuladasHastaAhora & ") MENSAJES SIN CARACTER DE FIN, SE DESCARTARAN PORQUE SUPERA EL MAXIMO (" & 3 & " PARTES) DE PARTES PERMITIDAS")
                    End If
                    _CantPartesAcumuladasHastaAhora += 1
                    ' The start separator is put back so the next call's combined data passes the
                    ' start check.
                    _RestoDeMensajePartido = _SeparadorInicioMensaje & parte
                    Exit For
                End If
                ' The leading piece created by the prepended end separator is empty and is skipped
                ' here.
                If parte <> "" Then SeparadasPorInicio.Add(parte)
                contador += 1
            Next

            Return SeparadasPorInicio

        End Function

    End Class
End Namespace
