Imports System.Security.Cryptography

''' <summary>
''' ActualizarAplicacion waits at least 60 s after each package it loads, by design, so it has a
''' terminal of its own and runs beside the rest.
''' </summary>
Public Class ActualizacionTests
    <Fact>
    Public Sub ActualizarAplicacionInstalaElPaqueteFirmadoYSaltaElMalFirmado()
        Dim Carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "Actualizacion" & Guid.NewGuid().ToString("N"))
        Dim LlavePublica As String = WelmeVo.API.NET.Core.Configuracion.ObtenerPublicKey()
        IO.Directory.CreateDirectory(Carpeta)
        Using Cnx As New TerminalTCP(), Clave As New RSACryptoServiceProvider(1024)
            Try
                ' A line of text before the BEGIN line, as some tools write.
                IO.File.WriteAllText(LlavePublica, "Clave de las actualizaciones" & vbLf & PEMLlavePublica(Clave.ExportParameters(False)))
                EscribirPaquete(Carpeta, "PAQAPP_000200.zip", "PAQAPP_000200.zip", Clave)
                EscribirPaquete(Carpeta, "PAQAPP_000300.zip", "OTRO.zip", Clave)
                Assert.True(Cnx.Api.ActualizarAplicacion(Carpeta), Cnx.Api.MensajeError)
                Dim Version As String = ""
                Assert.True(Cnx.Api.GetVersion(Version), Cnx.Api.MensajeError)
                Assert.Equal("000200", Version)
            Finally
                IO.File.Delete(LlavePublica)
                IO.Directory.Delete(Carpeta, True)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The package and its .sgn: hex RSA SHA-256 signature of the contents followed by the UTF-8
    ''' name, which is the package's own name only when the signature must be valid.
    ''' </summary>
    Private Shared Sub EscribirPaquete(ByVal Carpeta As String, ByVal Nombre As String, ByVal NombreFirmado As String, ByVal Clave As RSACryptoServiceProvider)
        Dim Archivo As String = IO.Path.Combine(Carpeta, Nombre)
        Dim Contenido() As Byte = Text.Encoding.ASCII.GetBytes("PAQUETE " & Nombre)
        IO.File.WriteAllBytes(Archivo, Contenido)
        Dim Firma() As Byte = Clave.SignData(Contenido.Concat(Text.Encoding.UTF8.GetBytes(NombreFirmado)).ToArray(), "SHA256")
        IO.File.WriteAllText(IO.Path.ChangeExtension(Archivo, ".sgn"), BitConverter.ToString(Firma).Replace("-", ""))
    End Sub

    ''' <summary>
    ''' PKCS#1 RSAPublicKey (a SEQUENCE of modulus and exponent) in PEM, as CertificadoPEM reads it.
    ''' </summary>
    Private Shared Function PEMLlavePublica(ByVal Parametros As RSAParameters) As String
        Dim Der() As Byte = ElementoDER(&H30, ElementoDER(2, EnteroDER(Parametros.Modulus)).Concat(ElementoDER(2, EnteroDER(Parametros.Exponent))).ToArray())
        Return "-----BEGIN RSA PUBLIC KEY-----" & vbLf & Convert.ToBase64String(Der) & vbLf & "-----END RSA PUBLIC KEY-----" & vbLf
    End Function

    Private Shared Function EnteroDER(ByVal Valor() As Byte) As Byte()
        If (Valor(0) And &H80) = 0 Then Return Valor
        Return New Byte() {0}.Concat(Valor).ToArray()
    End Function

    Private Shared Function ElementoDER(ByVal Etiqueta As Byte, ByVal Contenido() As Byte) As Byte()
        Dim Largo() As Byte
        If Contenido.Length < &H80 Then
            Largo = {CByte(Contenido.Length)}
        ElseIf Contenido.Length < &H100 Then
            Largo = {&H81, CByte(Contenido.Length)}
        Else
            Largo = {&H82, CByte(Contenido.Length >> 8), CByte(Contenido.Length And &HFF)}
        End If
        Return New Byte() {Etiqueta}.Concat(Largo).Concat(Contenido).ToArray()
    End Function
End Class
