' Encrypts, decrypts, signs and verifies strings and files with RSA keys read from PEM files,
' loading the key through CertificadoPEM on every call. Helper turns text into bytes in the
' current culture's ANSI code page. Ciphertexts and signatures come back as uppercase hex, or as
' ANSI text when EncryptionInHex is False, and the decrypting or verifying side must use the same
' setting. Each method catches every exception and returns "" or False, so an unreadable key, a
' wrong key or bad input all look like an empty or failed result.
Imports WelmeVo.API.NET
Imports System.Text
Imports System.Security.Cryptography


Namespace Global.WelmeVo.Common.Cryptography

    Public Class CifradoRSA


        ''' <summary>
        ''' True writes output bytes as two hex digits each; False reads the raw bytes as ANSI
        ''' characters. Every public method uses it, both to format output and to parse input.
        ''' </summary>
        Private _EncDecInHex As Boolean = True
        Private _TipoCertificado As TiposCertificado = TiposCertificado.PEM
        Private _FuncionHash As FuncionesHash = FuncionesHash.SHA_256
        Private _Helper As New Helper

        Public WriteOnly Property EncryptionInHex() As Boolean
            Set(ByVal Value As Boolean)
                _EncDecInHex = Value
            End Set
        End Property

        Public WriteOnly Property TipoCertificado() As TiposCertificado
            Set(ByVal Value As TiposCertificado)
                _TipoCertificado = Value
            End Set
        End Property

        Public Enum TiposCertificado
            PEM = 1
        End Enum

        Public Enum FuncionesHash
            SHA_256 = 3
            SHA_384 = 4
            SHA_512 = 5
        End Enum

        ''' <summary>
        ''' The False argument to Encrypt selects PKCS#1 v1.5 padding, so the plaintext bytes can be
        ''' at most the modulus length minus 11, e.g. 245 bytes for a 2048-bit key. The ciphertext
        ''' is as long as the modulus: 256 bytes, or 512 hex characters.
        ''' </summary>
        Public Function EncryptData(ByVal Data As String, ByVal Archivo As String) As String

            Dim CertificadoPEM As New CertificadoPEM
            Dim sCipherText As String = ""

            Try
                Dim pbToEncrypt() As Byte = _Helper.GetBytesFromString(Data)

                Dim RSA = CertificadoPEM.LoadRSAPublicKey(Archivo)

                ' If the key failed to load, RSA is Nothing, this call throws and the method
                ' returns "".
                Dim pbEncrypted As Byte() = RSA.Encrypt(pbToEncrypt, False)

                If _EncDecInHex Then
                    sCipherText = _Helper.ByteArrayToHexString(pbEncrypted)
                Else
                    sCipherText = _Helper.GetStringFromBytes(pbEncrypted)
                End If
            Catch ex As Exception
                sCipherText = ""
            End Try

            Return sCipherText
        End Function

        ''' <summary>
        ''' Reverses EncryptData with the private key of the same pair; it needs the same padding
        ''' and the same EncryptionInHex setting, or decryption throws and "" is returned.
        ''' </summary>
        Public Function DecryptData(ByVal Data As String, ByVal Archivo As String) As String

            Dim CertificadoPEM As New CertificadoPEM
            Dim sPlainText As String = ""

            Try
                Dim pbEncrypted() As Byte

                If _EncDecInHex Then
                    pbEncrypted = _Helper.HexStringToByteArray(Data)
                Else
                    pbEncrypted = _Helper.GetBytesFromString(Data)
                End If

                Dim RSA = CertificadoPEM.LoadRSAPrivateKey(Archivo)


                Dim pbDecrypted As Byte() = RSA.Decrypt(pbEncrypted, False)
                sPlainText = _Helper.GetStringFromBytes(pbDecrypted)

            Catch ex As Exception
                sPlainText = ""
            End Try

            Return sPlainText
        End Function

        ''' <summary>
        ''' RSA.SignData hashes the ANSI bytes of Data with the chosen algorithm and signs the
        ''' digest with PKCS#1 v1.5 padding; a 2048-bit key gives a 256-byte signature.
        ''' </summary>
        Public Function SignData(ByVal Data As String, ByVal ArchivoClavePrivada As String) As String
            Dim CertificadoPEM = New CertificadoPEM
            Dim sCipherText As String = ""

            Try
                Dim pbData() As Byte = _Helper.GetBytesFromString(Data)
                Dim RSA = CertificadoPEM.LoadRSAPrivateKey(ArchivoClavePrivada)


                Dim bFirma() As Byte

                Select Case _FuncionHash
                    Case FuncionesHash.SHA_384
                        bFirma = RSA.SignData(pbData, "SHA384")
                    Case FuncionesHash.SHA_512
                        bFirma = RSA.SignData(pbData, "SHA512")
                    Case Else '256
                        bFirma = RSA.SignData(pbData, "SHA256")
                End Select


                If _EncDecInHex Then
                    sCipherText = _Helper.ByteArrayToHexString(bFirma)
                Else
                    sCipherText = _Helper.GetStringFromBytes(bFirma)
                End If
            Catch ex As Exception
                sCipherText = ""
            End Try

            Return sCipherText
        End Function

        ''' <summary>
        ''' Returns False both for a signature that does not match and for any exception, such as an
        ''' unreadable key file or a hex string of odd length.
        ''' </summary>
        Public Function VerifyData(ByVal Data As String, ByVal Firma As String, ByVal ArchivoClavePublica As String) As Boolean
            Dim CertificadoPEM = New CertificadoPEM
            Dim bResultado As Boolean = False

            Try
                Dim pbData() As Byte = _Helper.GetBytesFromString(Data)

                Dim pbFirma() As Byte

                If _EncDecInHex Then
                    pbFirma = _Helper.HexStringToByteArray(Firma)
                Else
                    pbFirma = _Helper.GetBytesFromString(Firma)
                End If

                Dim RSA = CertificadoPEM.LoadRSAPublicKey(ArchivoClavePublica)

                Select Case _FuncionHash
                    Case FuncionesHash.SHA_384
                        bResultado = RSA.VerifyData(pbData, "SHA384", pbFirma)
                    Case FuncionesHash.SHA_512
                        bResultado = RSA.VerifyData(pbData, "SHA512", pbFirma)
                    Case Else  'SHA_256
                        bResultado = RSA.VerifyData(pbData, "SHA256", pbFirma)
                End Select

            Catch ex As Exception

            End Try

            Return bResultado
        End Function

        ''' <summary>
        ''' Signs the raw file bytes; with incluyeNombre, the UTF-8 bytes of the file name, without
        ''' its folder, are appended after the content, so renaming the file changes what is signed.
        ''' </summary>
        Public Function SignFile(ByVal Archivo As String, ByVal ArchivoClavePrivada As String, Optional incluyeNombre As Boolean = False) As String

            Dim CertificadoPEM = New CertificadoPEM
            Dim sCipherText As String = ""

            Try
                Dim infoArchivo As System.IO.FileInfo = New System.IO.FileInfo(Archivo)
                Dim pbData() As Byte = System.IO.File.ReadAllBytes(Archivo)
                Dim pbNombreArchivo() As Byte

                If incluyeNombre Then
                    pbNombreArchivo = System.Text.Encoding.UTF8.GetBytes(infoArchivo.Name)
                    pbData = pbData.Concat(pbNombreArchivo).ToArray
                End If

                Dim RSA = CertificadoPEM.LoadRSAPrivateKey(ArchivoClavePrivada)

                Dim bFirma() As Byte

                Select Case _FuncionHash
                    Case FuncionesHash.SHA_384
                        bFirma = RSA.SignData(pbData, "SHA384")
                    Case FuncionesHash.SHA_512
                        bFirma = RSA.SignData(pbData, "SHA512")
                    Case Else '256
                        bFirma = RSA.SignData(pbData, "SHA256")
                End Select

                If _EncDecInHex Then
                    sCipherText = _Helper.ByteArrayToHexString(bFirma)
                Else
                    sCipherText = _Helper.GetStringFromBytes(bFirma)
                End If
            Catch ex As Exception
                sCipherText = ""
            End Try

            Return sCipherText
        End Function

        ''' <summary>
        ''' Must be called with the same incluyeNombre value as SignFile, and when that value is
        ''' True the file must keep its name, or the signature will not match.
        ''' </summary>
        Public Function VerifyFile(ByVal Archivo As String, ByVal Firma As String, ByVal ArchivoClavePublica As String, Optional incluyeNombre As Boolean = False) As Boolean

            Dim CertificadoPEM = New CertificadoPEM
            Dim bResultado As Boolean = False

            Try
                Dim infoArchivo As System.IO.FileInfo = New System.IO.FileInfo(Archivo)
                Dim pbData() As Byte = System.IO.File.ReadAllBytes(Archivo)
                Dim pbNombreArchivo() As Byte


                If incluyeNombre Then
                    pbNombreArchivo = System.Text.Encoding.UTF8.GetBytes(infoArchivo.Name)
                    pbData = pbData.Concat(pbNombreArchivo).ToArray
                End If


                Dim pbFirma() As Byte

                If _EncDecInHex Then
                    pbFirma = _Helper.HexStringToByteArray(Firma)
                Else
                    pbFirma = _Helper.GetBytesFromString(Firma)
                End If

                Dim RSA = CertificadoPEM.LoadRSAPublicKey(ArchivoClavePublica)

                Select Case _FuncionHash
                    Case FuncionesHash.SHA_384
                        bResultado = RSA.VerifyData(pbData, "SHA384", pbFirma)
                    Case FuncionesHash.SHA_512
                        bResultado = RSA.VerifyData(pbData, "SHA512", pbFirma)
                    Case Else  'SHA_256
                        bResultado = RSA.VerifyData(pbData, "SHA256", pbFirma)
                End Select

            Catch ex As Exception

            End Try

            Return bResultado
        End Function

    End Class
End Namespace
