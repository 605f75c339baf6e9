' STAND-IN: part of the terminal stand-in (not the product). The identity card in the terminal's
' reader and the commands that read it (CDB, CMR, CND, CLI, CCT, CLF, CFH, CMC), answered from the
' card's data as ../../shared/terminal-protocol.md describes them.
Imports System.Security.Cryptography

Partial Public Class Terminal
    ''' <summary>
    ''' Characters of the certificate or the photo that one CCTRSP / CLFRSP part carries.
    ''' </summary>
    Public Property LargoParteCedula As Integer = 1024

    ''' <summary>
    ''' The card in the reader, by key (DATOSBIOGRAFICOS, MRZ, NRODOC, CERTIFICADO, FOTO,
    ''' MINUCIAS, CLAVEPRIVADA: see CedulaEjemplo.txt), or Nothing when no card is inserted.
    ''' </summary>
    Public Property Cedula As Dictionary(Of String, String)

    ''' <summary>
    ''' Inserts the card that a file of KEY=VALUE lines describes; lines starting with # are
    ''' comments.
    ''' </summary>
    Public Sub InsertarCedula(ByVal Archivo As String)
        Dim Datos As New Dictionary(Of String, String)
        For Each Linea As String In IO.File.ReadAllLines(Archivo)
            Dim Igual As Integer = Linea.IndexOf("="c)
            If Igual > 0 AndAlso Not Linea.StartsWith("#") Then Datos(Linea.Substring(0, Igual).Trim()) = Linea.Substring(Igual + 1).Trim()
        Next
        Cedula = Datos
    End Sub

    Private Function DatoCedula(ByVal Clave As String) As String
        If Cedula Is Nothing Then Throw New Exception("NO HAY CEDULA INSERTADA")
        Return Cedula(Clave)
    End Function

    ''' <summary>
    ''' CLIRQC: the terminal gives the card back; it answers the released card's document number
    ''' and later card requests find no card.
    ''' </summary>
    Private Function LiberarCedula() As String
        Dim NroDoc As String = DatoCedula("NRODOC")
        Cedula = Nothing
        Return Trama.Armar("CLIRSP", "DATO", NroDoc)
    End Function

    ''' <summary>
    ''' CCTRQC / CLFRQC: part NROPARTE of the value, in parts of LargoParteCedula characters.
    ''' </summary>
    Private Function ParteCedula(ByVal Respuesta As String, ByVal Clave As String, ByVal Solicitud As Trama) As String
        Dim Dato As String = DatoCedula(Clave)
        Dim CantPartes As Integer = Math.Max(1, (Dato.Length + LargoParteCedula - 1) \ LargoParteCedula)
        Dim NroParte As Integer = CInt(Solicitud.Campo("NROPARTE"))
        If NroParte < 1 OrElse NroParte > CantPartes Then Throw New Exception("NROPARTE " & NroParte & " NO EXISTE")
        Dim Inicio As Integer = (NroParte - 1) * LargoParteCedula
        Return Trama.Armar(Respuesta, "DATO", Dato.Substring(Inicio, Math.Min(LargoParteCedula, Dato.Length - Inicio)),
                           "CANTPARTES", CantPartes, "NROPARTE", NroParte)
    End Function

    ''' <summary>
    ''' CFHRQC: the card signs the hash in DATO (hex) with its private key, RSA PKCS#1 v1.5; the
    ''' hash algorithm follows from the hash's length. The signature goes back in hex.
    ''' </summary>
    Private Function FirmarHashCedula(ByVal Solicitud As Trama) As String
        Dim Hash() As Byte = DeHex(Solicitud.Campo("DATO"))
        Dim Algoritmo As HashAlgorithmName
        Select Case Hash.Length
            Case 20 : Algoritmo = HashAlgorithmName.SHA1
            Case 32 : Algoritmo = HashAlgorithmName.SHA256
            Case 48 : Algoritmo = HashAlgorithmName.SHA384
            Case 64 : Algoritmo = HashAlgorithmName.SHA512
            Case Else : Throw New Exception("HASH DE " & Hash.Length & " BYTES NO SOPORTADO")
        End Select
        Using Clave As New RSACryptoServiceProvider()
            Clave.FromXmlString(DatoCedula("CLAVEPRIVADA"))
            Return Trama.Armar("CFHRSP", "DATO", BitConverter.ToString(Clave.SignHash(Hash, Algoritmo, RSASignaturePadding.Pkcs1)).Replace("-", ""))
        End Using
    End Function

    ''' <summary>
    ''' CMCRQC: DATO "1" when CI is the card's document number and at least half of the card's
    ''' minutiae have a given one of the same type within 3 units of X and Y and 2 steps of angle;
    ''' else "0".
    ''' </summary>
    Private Function CompararMinuciasCedula(ByVal Solicitud As Trama) As String
        Dim DeLaCedula() As Byte = DeHex(DatoCedula("MINUCIAS"))
        Dim Dadas() As Byte = DeHex(Solicitud.Campo("MINUCIAS"))
        Dim Coinciden As Integer = 0
        For i As Integer = 0 To DeLaCedula.Length - 3 Step 3
            For j As Integer = 0 To Dadas.Length - 3 Step 3
                Dim DifAngulo As Integer = Math.Abs((DeLaCedula(i + 2) And 63) - (Dadas(j + 2) And 63))
                If Math.Abs(CInt(DeLaCedula(i)) - Dadas(j)) <= 3 AndAlso Math.Abs(CInt(DeLaCedula(i + 1)) - Dadas(j + 1)) <= 3 AndAlso
                   (DeLaCedula(i + 2) >> 6) = (Dadas(j + 2) >> 6) AndAlso Math.Min(DifAngulo, 64 - DifAngulo) <= 2 Then
                    Coinciden += 1
                    Exit For
                End If
            Next
        Next
        Dim Coincide As Boolean = Solicitud.Campo("CI") = DatoCedula("NRODOC") AndAlso Coinciden > 0 AndAlso Coinciden * 2 >= DeLaCedula.Length \ 3
        Return Trama.Armar("CMCRSP", "DATO", If(Coincide, "1", "0"))
    End Function

    Private Shared Function DeHex(ByVal Hex As String) As Byte()
        Return Enumerable.Range(0, Hex.Length \ 2).Select(Function(i) Convert.ToByte(Hex.Substring(i * 2, 2), 16)).ToArray()
    End Function
End Class
