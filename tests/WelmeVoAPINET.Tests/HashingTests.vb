Imports System.Security.Cryptography
Imports WelmeVo.Common.Cryptography

Public Class HashingTests
    <Fact>
    Public Sub HMACDistingueLosAcentosYDaElDigestoEnHexConCualquierCodigoDePagina()
        Dim Hash As New Hashing(Hashing.FuncionesHash.MD5)
        ' Two inputs that differ only in one accented letter must give different digests.
        Assert.NotEqual(Hash.HMACData("año", "clave"), Hash.HMACData("aéo", "clave"))
        Dim Cultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Japanese: a double-byte ANSI code page.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")
        Try
            Using Hmac As New HMACMD5(Text.Encoding.ASCII.GetBytes("clave"))
                ' The expected value is HMAC-MD5 of the ASCII bytes as upper-case hex.
                ' BitConverter writes pairs such as 3A-F0, and the dashes are removed.
                Assert.Equal(BitConverter.ToString(Hmac.ComputeHash(Text.Encoding.ASCII.GetBytes("dato"))).Replace("-", ""), Hash.HMACData("dato", "clave"))
            End Using
        Finally
            ' The culture is restored in Finally, so the later tests run under the culture they
            ' started with.
            Threading.Thread.CurrentThread.CurrentCulture = Cultura
        End Try
    End Sub
End Class
