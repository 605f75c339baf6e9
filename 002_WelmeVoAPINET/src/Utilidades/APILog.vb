Imports System.IO

Namespace Utilidades
    ''' <summary>
    ''' Writes the API's trace (GrabarLogProc) and its errors (GrabarEventLog) to dated files in
    ''' the WelmeVoAPINET folder under the user's temporary folder.
    ''' </summary>
    Friend NotInheritable Class APILog
        Private Shared ReadOnly _Instancia As New APILog()
        Private ReadOnly _Bloqueo As New Object()

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instancia As APILog
            Get
                Return _Instancia
            End Get
        End Property

        Public Shared ReadOnly Property Carpeta As String
            Get
                Return Path.Combine(Path.GetTempPath(), "WelmeVoAPINET")
            End Get
        End Property

        Public Sub GrabarLogProc(ByVal Texto As String)
            Grabar("Traza", Texto)
        End Sub

        Public Sub GrabarEventLog(ByVal Texto As String, ByVal ex As Exception)
            Grabar("Errores", Texto & If(ex Is Nothing, "", Environment.NewLine & ex.ToString()))
        End Sub

        Private Sub Grabar(ByVal Tipo As String, ByVal Texto As String)
            Try
                SyncLock _Bloqueo
                    Directory.CreateDirectory(Carpeta)
                    File.AppendAllText(Path.Combine(Carpeta, Tipo & "_" & DateTime.Now.ToString("yyyyMMdd") & ".log"), _
                                       DateTime.Now.ToString("HH:mm:ss.fff") & " " & Texto & Environment.NewLine)
                End SyncLock
            Catch
                ' A log that cannot be written must not stop the operation.
            End Try
        End Sub
    End Class
End Namespace
