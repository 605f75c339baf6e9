' Computes a hash or an HMAC of a string with the algorithm chosen in the constructor and returns
' it as uppercase hex. Strings become bytes in the current culture's ANSI code page, so non-ASCII
' input can hash differently on machines with other cultures. HashData goes through CalcHash and
' turns errors into "", while HMACData builds its HMAC object itself.
Imports WelmeVo.API.NET
Imports System.Security.Cryptography

Namespace Global.WelmeVo.Common.Cryptography
    Public Class Hashing

        ''' <summary>
        ''' Always replaced by the constructor's argument, since the only constructor requires an
        ''' algorithm.
        ''' </summary>
        Private _FuncionHash As FuncionesHash = FuncionesHash.SHA_256

        ''' <summary>
        ''' Values 3 to 5 match those of CifradoRSA.FuncionesHash, but the two enums are separate
        ''' types.
        ''' </summary>
        Public Enum FuncionesHash
            SHA1 = 1
            MD5 = 2
            SHA_256 = 3
            SHA_384 = 4
            SHA_512 = 5
        End Enum

        Public Sub New(ByVal FuncionHash As FuncionesHash)
            _FuncionHash = FuncionHash
        End Sub

        ''' <summary>
        ''' Key and data are encoded in the ANSI code page, as in HashData, and the digest bytes
        ''' are written as hex directly.
        ''' </summary>
        Public Function HMACData(ByVal PlainData As String, ByVal PlainPassword As String) As String

            Dim _Helper As New Helper

            Dim ByteConverter As System.Text.Encoding = System.Text.Encoding.GetEncoding(System.Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)

            Select Case _FuncionHash
                ' Each branch returns twice the digest length in hex characters: 32 for MD5, 40
                ' for SHA1, 64 for SHA-256, 96 for SHA-384 and 128 for SHA-512.
                Case FuncionesHash.MD5
                    Dim hmac As New HMACMD5(ByteConverter.GetBytes(PlainPassword))
                    Dim ByteHash As Byte() = hmac.ComputeHash(ByteConverter.GetBytes(PlainData))
                    Return _Helper.ByteArrayToHexString(ByteHash)

                Case FuncionesHash.SHA1
                    Dim hmac As New HMACSHA1(ByteConverter.GetBytes(PlainPassword))
                    Dim ByteHash As Byte() = hmac.ComputeHash(ByteConverter.GetBytes(PlainData))
                    Return _Helper.ByteArrayToHexString(ByteHash)

                Case FuncionesHash.SHA_256
                    Dim hmac As New HMACSHA256(ByteConverter.GetBytes(PlainPassword))
                    Dim ByteHash As Byte() = hmac.ComputeHash(ByteConverter.GetBytes(PlainData))
                    Return _Helper.ByteArrayToHexString(ByteHash)

                Case FuncionesHash.SHA_384
                    Dim hmac As New HMACSHA384(ByteConverter.GetBytes(PlainPassword))
                    Dim ByteHash As Byte() = hmac.ComputeHash(ByteConverter.GetBytes(PlainData))
                    Return _Helper.ByteArrayToHexString(ByteHash)

                Case FuncionesHash.SHA_512
                    Dim hmac As New HMACSHA512(ByteConverter.GetBytes(PlainPassword))
                    Dim ByteHash As Byte() = hmac.ComputeHash(ByteConverter.GetBytes(PlainData))
                    Return _Helper.ByteArrayToHexString(ByteHash)

                ' Reached only by a value outside the enum, such as CType(9, FuncionesHash), and
                ' returns "".
                Case Else
                    Return ""
            End Select

        End Function

        ''' <summary>
        ''' CalcHash returns Nothing on failure; the hex conversion of Nothing then throws, and the
        ''' catch turns that into "".
        ''' </summary>
        Public Function HashData(ByVal PlainData As String) As String

            Dim _Helper As New Helper
            Dim ByteData As Byte()
            Dim ByteHash As Byte()
            Dim Resultado As String

            Try
                ByteData = _Helper.GetBytesFromString(PlainData)
                ByteHash = CalcHash(ByteData)
                Resultado = _Helper.ByteArrayToHexString(ByteHash)

            Catch ex As Exception
                Resultado = ""
            End Try

            Return Resultado

        End Function

        ''' <summary>
        ''' For a value outside the enum no case matches, so H stays Nothing, ComputeHash throws and
        ''' the method returns Nothing.
        ''' </summary>
        Private Function CalcHash(ByVal Data As Byte()) As Byte()

            Dim sMensaje As String = ""
            Dim ResultadoHash() As Byte

            Try
                ResultadoHash = Nothing
                Dim H As System.Security.Cryptography.HashAlgorithm = Nothing

                Select Case _FuncionHash
                    Case FuncionesHash.SHA1
                        H = New System.Security.Cryptography.SHA1Managed
                    Case FuncionesHash.MD5
                        H = New System.Security.Cryptography.MD5CryptoServiceProvider
                    Case FuncionesHash.SHA_256
                        H = New System.Security.Cryptography.SHA256Managed
                    Case FuncionesHash.SHA_384
                        H = New System.Security.Cryptography.SHA384Managed
                    Case FuncionesHash.SHA_512
                        H = New System.Security.Cryptography.SHA512Managed
                End Select

                Dim BytesHash() As Byte = H.ComputeHash(Data)

                ResultadoHash = BytesHash

            Catch ex As Exception
                ResultadoHash = Nothing
            End Try

            Return ResultadoHash

        End Function

    End Class
End Namespace
