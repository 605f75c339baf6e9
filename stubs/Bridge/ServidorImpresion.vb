' STAND-IN: part of the bridge host stand-in (not the product). The print bridge: takes the
' vouchers ImpresionConBridge sends on 127.0.0.1 and prints them into text files.
Imports System.IO
Imports System.Text
Imports WelmeVo.API.NET.ImpresionBridge

''' <summary>
''' Reads the four parts ImpresionConBridge joins with its SEPARADOR_PARTES (TipoImpresora,
''' NomImpresora, Copias, DisVoucher), appends the voucher Copias times to the printer's file in
''' the folder and answers "0" and a message; a message it cannot print gets "1" and the reason.
''' </summary>
Public Class ServidorImpresion
    Private ReadOnly _Servidor As Terminal.ServidorTCP
    Private ReadOnly _Carpeta As String
    Private ReadOnly _Bloqueo As New Object()

    Public Sub New(ByVal Puerto As Integer, ByVal Carpeta As String)
        _Servidor = New Terminal.ServidorTCP(Puerto, AddressOf Imprimir)
        _Carpeta = Carpeta
    End Sub

    Public ReadOnly Property Puerto As Integer
        Get
            Return _Servidor.Puerto
        End Get
    End Property

    Public Sub Iniciar()
        Directory.CreateDirectory(_Carpeta)
        _Servidor.Iniciar()
        Console.Error.WriteLine("IMPRESION STAND-IN ESCUCHANDO EN 127.0.0.1:" & Puerto & ", IMPRIME EN " & _Carpeta)
    End Sub

    Public Sub Detener()
        _Servidor.Detener()
    End Sub

    ''' <summary>
    ''' The printer's text file: its name, with the characters a file name cannot hold replaced.
    ''' </summary>
    Public Function ArchivoDeImpresora(ByVal NomImpresora As String) As String
        Dim Nombre As String = If(Trim(NomImpresora) = "", "PREDETERMINADA", NomImpresora)
        For Each Caracter As Char In Path.GetInvalidFileNameChars()
            Nombre = Nombre.Replace(Caracter, "_"c)
        Next
        Return Path.Combine(_Carpeta, Nombre & ".txt")
    End Function

    Private Function Imprimir(ByVal Mensaje As String) As String
        Try
            Dim Partes() As String = Mensaje.Split({ImpresionConBridge.SEPARADOR_PARTES}, 4, StringSplitOptions.None)
            Dim Copias As Integer = CInt(Partes(2))
            SyncLock _Bloqueo
                For i As Integer = 1 To Copias
                    File.AppendAllText(ArchivoDeImpresora(Partes(1)), Partes(3) & vbCrLf, Encoding.GetEncoding(1252))
                Next
            End SyncLock
            Console.Error.WriteLine("IMPRESORA " & Partes(1) & " (TIPO " & Partes(0) & "): " & Copias & " COPIA(S)")
            Return "0" & ImpresionConBridge.SEPARADOR_PARTES & "IMPRESO"
        Catch ex As Exception
            Return "1" & ImpresionConBridge.SEPARADOR_PARTES & ex.Message
        End Try
    End Function
End Class
