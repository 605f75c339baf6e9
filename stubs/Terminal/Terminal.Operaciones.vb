' STAND-IN: part of the terminal stand-in (not the product). The device jobs of the Operaciones
' facade: restart, package install, image download and the bridge commands.
Imports System.Text

Partial Public Class Terminal
    ''' <summary>
    ''' How long a restart keeps the terminal from answering; the API waits 40 s and then pings.
    ''' </summary>
    Public Property SegundosReinicio As Integer = 30
    Public Property VersionBridge As String = "BRIDGE-STANDIN-1.0"
    Public Property BridgeActivo As Boolean

    ''' <summary>
    ''' The images downloaded so far, by name, and the parts of the one being received.
    ''' </summary>
    Public ReadOnly Property Imagenes As New Dictionary(Of String, Byte())
    Private ReadOnly _PartesImagen As New Dictionary(Of String, StringBuilder)
    Private _FinReinicio As DateTime = DateTime.MinValue

    Public ReadOnly Property Reiniciando As Boolean
        Get
            Return DateTime.Now < _FinReinicio
        End Get
    End Property

    ''' <summary>
    ''' REBRQC: answers, then does not serve requests for SegundosReinicio seconds.
    ''' </summary>
    Private Function Reiniciar() As String
        _FinReinicio = DateTime.Now.AddSeconds(SegundosReinicio)
        Return Trama.Armar("REBRSP")
    End Function

    ''' <summary>
    ''' UPFRQC: installs the package at FILEDIR, named XXXXXX_999999.zip (or XXXXXX_999999_XX.zip
    ''' for a patch); its six-digit version becomes the application version.
    ''' </summary>
    Private Function InstalarPaquete(ByVal Solicitud As Trama) As String
        Dim Archivo As String = Solicitud.Campo("FILEDIR")
        If Not IO.File.Exists(Archivo) Then Return Trama.ArmarError(2, "PAQUETE " & Archivo & " NO EXISTE")
        VersionApp = IO.Path.GetFileName(Archivo).Substring(7, 6)
        Return Trama.Armar("UPFRSP")
    End Function

    ''' <summary>
    ''' DWIRQC: one base64 part of an image. Each part must match HASHPARTE; the last one joins
    ''' them, checks the whole against CANTBYTES and HASHTOTAL and keeps the decoded image.
    ''' </summary>
    Private Function RecibirParteImagen(ByVal Solicitud As Trama) As String
        Dim Nombre As String = Solicitud.Campo("NOMBRE")
        Dim NroParte As Integer = CInt(Solicitud.Campo("NROPARTE"))
        Dim Dato As String = Solicitud.Campo("DATO")
        If Not HashSHA1(Dato).Equals(Solicitud.Campo("HASHPARTE"), StringComparison.OrdinalIgnoreCase) Then
            Return Trama.ArmarError(2, "HASH DE LA PARTE " & NroParte & " DE " & Nombre & " NO COINCIDE")
        End If
        If NroParte = 1 Then _PartesImagen(Nombre) = New StringBuilder()
        _PartesImagen(Nombre).Append(Dato)
        If NroParte < CInt(Solicitud.Campo("CANTPART")) Then Return Trama.Armar("DWIRSP")

        Dim Imagen As String = _PartesImagen(Nombre).ToString()
        _PartesImagen.Remove(Nombre)
        If Imagen.Length <> CInt(Solicitud.Campo("CANTBYTES")) OrElse
           Not HashSHA1(Imagen).Equals(Solicitud.Campo("HASHTOTAL"), StringComparison.OrdinalIgnoreCase) Then
            Return Trama.ArmarError(2, "HASH DE LA IMAGEN " & Nombre & " NO COINCIDE")
        End If
        Try
            Imagenes(Nombre) = Convert.FromBase64String(Imagen)
        Catch ex As FormatException
            Return Trama.ArmarError(2, "IMAGEN " & Nombre & " NO ES BASE64 VALIDO")
        End Try
        Return Trama.Armar("DWIRSP")
    End Function

    ''' <summary>
    ''' Upper-case hex SHA-1 of the text's code page 1252 bytes.
    ''' </summary>
    Private Shared Function HashSHA1(ByVal Texto As String) As String
        Using Sha As Security.Cryptography.SHA1 = Security.Cryptography.SHA1.Create()
            Return BitConverter.ToString(Sha.ComputeHash(Encoding.GetEncoding(1252).GetBytes(Texto))).Replace("-", "")
        End Using
    End Function

    ''' <summary>
    ''' BRGRQC: turns the terminal's bridge on.
    ''' </summary>
    Private Function ActivarBridge() As String
        BridgeActivo = True
        Return Trama.Armar("BRGRSP")
    End Function

    Private Function InformarVersionBridge() As String
        Return Trama.Armar("BVERSP", "BRIDGEVERSION", VersionBridge)
    End Function
End Class
