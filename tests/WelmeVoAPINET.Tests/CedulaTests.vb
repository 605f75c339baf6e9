Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' The CED* members of the Operaciones facade against the terminal stand-in, with the sample card
''' (stubs/Terminal/CedulaEjemplo.txt) inserted before each test.
''' </summary>
Public Class CedulaTests
    Implements IClassFixture(Of TerminalTCP)

    Private ReadOnly _Cnx As TerminalTCP
    Private ReadOnly _Cedula As Dictionary(Of String, String)

    ''' <summary>
    ''' xUnit builds this class for each test but shares one fixture, so the card is inserted again
    ''' here; tests that release or clear the card would otherwise break later ones.
    ''' </summary>
    Public Sub New(ByVal Cnx As TerminalTCP)
        _Cnx = Cnx
        _Cnx.Terminal.InsertarCedula(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CedulaEjemplo.txt"))
        _Cedula = _Cnx.Terminal.Cedula
    End Sub

    ''' <summary>
    ''' Matches the CED* readers, which fill a ByRef output, so AddressOf can bind them and Leer can
    ''' pass its local Dato in.
    ''' </summary>
    Private Delegate Function Lectura(ByRef ODato As String) As Boolean

    ''' <summary>
    ''' Runs one CED* read through the facade and returns its ODato.
    ''' </summary>
    Private Function Leer(ByVal Metodo As Lectura) As String
        Dim Dato As String = ""
        Assert.True(Metodo(Dato), _Cnx.Api.MensajeError)
        Return Dato
    End Function

    Private Shared Function DeHex(ByVal Hex As String) As Byte()
        ' Two hex characters per byte, so "0A1F" gives {10, 31}; integer division drops a trailing
        ' odd character.
        Return Enumerable.Range(0, Hex.Length \ 2).Select(Function(i) Convert.ToByte(Hex.Substring(i * 2, 2), 16)).ToArray()
    End Function

    <Fact>
    Public Sub CEDLeerCedulaDevuelveLosDatosBiograficos()
        Assert.Equal(_Cedula("DATOSBIOGRAFICOS"), Leer(AddressOf _Cnx.Api.CEDLeerCedula))
    End Sub

    <Fact>
    Public Sub CEDObtenerMRZDevuelveLaDeLaCedula()
        Assert.Equal(_Cedula("MRZ"), Leer(AddressOf _Cnx.Api.CEDObtenerMRZ))
    End Sub

    <Fact>
    Public Sub CEDObtenerIDDocumentoDevuelveElNumeroDeDocumento()
        Assert.Equal(_Cedula("NRODOC"), Leer(AddressOf _Cnx.Api.CEDObtenerIDDocumento))
    End Sub

    <Fact>
    Public Sub CEDObtenerCertificadoUneTodasLasPartes()
        ' This guard makes the comparison below meaningful, because a certificate longer than one
        ' part must be joined from several.
        Assert.True(_Cedula("CERTIFICADO").Length > _Cnx.Terminal.LargoParteCedula)
        Assert.Equal(_Cedula("CERTIFICADO"), Leer(AddressOf _Cnx.Api.CEDObtenerCertificado))
    End Sub

    <Fact>
    Public Sub CEDObtenerFotoUneMasDeTresPartes()
        Assert.True(_Cedula("FOTO").Length > 3 * _Cnx.Terminal.LargoParteCedula)
        Assert.Equal(_Cedula("FOTO"), Leer(AddressOf _Cnx.Api.CEDObtenerFoto))
    End Sub

    <Fact>
    Public Sub CEDFirmaExternaFirmaElHashConLaClaveDelCertificado()
        Dim Hash() As Byte = SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("Contrato de prueba"))
        Dim Dato As String = ""
        ' The hash goes as uppercase hex without dashes, the form DeHex reads back.
        Assert.True(_Cnx.Api.CEDFirmaExterna("FIRMAR CONTRATO", 5, BitConverter.ToString(Hash).Replace("-", ""), Dato), _Cnx.Api.MensajeError)
        Dim Certificado As New X509Certificate2(DeHex(_Cedula("CERTIFICADO")))
        ' The signature is checked against the public key of the card's own certificate, with
        ' PKCS#1 padding over SHA-256.
        Assert.True(Certificado.GetRSAPublicKey().VerifyHash(Hash, DeHex(Dato), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1))
    End Sub

    <Fact>
    Public Sub CEDMachOnCardAceptaLasMinuciasDelTitularLevementeCorridas()
        ' The card's minutiae, each moved one unit in X as another reading of the same finger.
        Dim Minucias() As Byte = DeHex(_Cedula("MINUCIAS"))
        ' The bytes come in groups of three, and only the first of each group (the X) is raised by
        ' one; a trailing partial group is skipped.
        For i As Integer = 0 To Minucias.Length - 3 Step 3
            Minucias(i) = CByte(Minucias(i) + 1)
        Next
        Dim Dato As String = ""
        Assert.Equal(True, _Cnx.Api.CEDMachOnCard(_Cedula("NRODOC"), BitConverter.ToString(Minucias).Replace("-", ""), Dato))
        ' A Dato of "1" means the terminal accepted the shifted minutiae as the holder's.
        Assert.Equal("1", Dato)
    End Sub

    <Fact>
    Public Sub CEDLiberarCedulaDevuelveLaCedula()
        Assert.True(_Cnx.Api.CEDLiberarCedula(), _Cnx.Api.MensajeError)
        Assert.Null(_Cnx.Terminal.Cedula)
    End Sub

    <Fact>
    Public Sub SinCedulaInformaElErrorDelTerminal()
        _Cnx.Terminal.Cedula = Nothing
        ' Dato starts as "x" to show that a failed read clears it.
        Dim Dato As String = "x"
        Assert.False(_Cnx.Api.CEDLeerCedula(Dato))
        Assert.Equal("", Dato)
        ' ERRRSP code 2 reaches CodigoError as 0.
        Assert.Equal(0, _Cnx.Api.CodigoError())
        Assert.Contains("NO HAY CEDULA INSERTADA", _Cnx.Api.MensajeError())
    End Sub
End Class
