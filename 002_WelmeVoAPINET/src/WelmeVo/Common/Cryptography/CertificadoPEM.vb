' Loads an RSA key from a PEM file and builds an RSACryptoServiceProvider by walking its DER bytes
' by hand. LoadRSAPrivateKey and LoadRSAPublicKey read the file through LoadArrayKeyFile, and
' GetPem cuts out and base64-decodes the block with the matching label. DecodeRSAPrivateKey or
' DecodeRSAPublicKey then read the SEQUENCE header and each INTEGER in turn, with GetIntegerSize
' giving each value's length after its leading zero bytes. Any failure ends in Nothing; errors
' from reading the file or decoding base64 are also printed to the console.
Imports WelmeVo.API.NET
Imports System.Security.Cryptography

Namespace Global.WelmeVo.Common.Cryptography
    Friend Class CertificadoPEM

        ''' <summary>
        ''' Needs a PKCS#1 "RSA PRIVATE KEY" block; the result is Nothing when the file can't be
        ''' read or parsed, so callers must check it before use.
        ''' </summary>
        Public Function LoadRSAPrivateKey(ByVal fileName As String) As RSACryptoServiceProvider
            Dim privkey() As Byte

            Dim RSA As RSACryptoServiceProvider = Nothing

            Try
                privkey = LoadArrayKeyFile(fileName, True)
                RSA = DecodeRSAPrivateKey(privkey)
            Catch ex As Exception
                Console.WriteLine("Error - " + ex.Message)
            End Try

            Return (RSA)
        End Function

        ''' <summary>
        ''' Needs a PKCS#1 "RSA PUBLIC KEY" block, holding only the modulus and exponent; on failure
        ''' the result is Nothing.
        ''' </summary>
        Public Function LoadRSAPublicKey(ByVal fileName As String) As RSACryptoServiceProvider
            Dim publickey() As Byte
            Dim RSA As RSACryptoServiceProvider = Nothing

            Try
                publickey = LoadArrayKeyFile(fileName, False)
                RSA = DecodeRSAPublicKey(publickey)
            Catch ex As Exception
                Console.WriteLine("Error - " + ex.Message)
            End Try

            Return (RSA)
        End Function

        Private Function DecodeRSAPrivateKey(ByVal privkey() As Byte) As RSACryptoServiceProvider

            Dim MemoryStream As New System.IO.MemoryStream(privkey)
            Dim BinaryReader As New System.IO.BinaryReader(MemoryStream) 'wrap Memory Stream with BinaryReader for easy reading
            Dim bt As Byte = 0
            Dim twobytes As UInt16 = 0
            Dim elems As Integer = 0

            Try
                ' ReadUInt16 is little-endian, so the bytes 30 81 read as &H8130: a SEQUENCE tag
                ' followed by a long-form length of one byte (81) or two bytes (82), which is
                ' skipped unread. A short-form length, as in 30 7F, falls to Else.
                twobytes = BinaryReader.ReadUInt16()
                If twobytes = &H8130 Then
                    BinaryReader.ReadByte() 'advance 1 byte
                ElseIf twobytes = &H8230 Then
                    BinaryReader.ReadInt16()    'advance 2 bytes 
                Else
                    Return Nothing
                End If

                ' The version is encoded as 02 01 00, an INTEGER of length 1; its first two bytes
                ' read as &H102, and the next check requires the value 0.
                twobytes = BinaryReader.ReadUInt16()
                If twobytes <> &H102 Then 'version number 
                    Return Nothing
                End If

                bt = BinaryReader.ReadByte()
                If bt <> &H0S Then
                    Return Nothing
                End If

                'all private key components are Integer sequences
                elems = GetIntegerSize(BinaryReader)
                ' The eight INTEGERs come in RSAPrivateKey order (modulus, public exponent,
                ' private exponent, prime1, prime2, exponent1, exponent2, coefficient), so these
                ' reads must keep this order.
                Dim MODULUS As Byte() = BinaryReader.ReadBytes(elems)

                elems = GetIntegerSize(BinaryReader)
                Dim E() As Byte = BinaryReader.ReadBytes(elems)

                elems = GetIntegerSize(BinaryReader)
                Dim D() As Byte = BinaryReader.ReadBytes(elems)

                elems = GetIntegerSize(BinaryReader)
                Dim P() As Byte = BinaryReader.ReadBytes(elems)

                elems = GetIntegerSize(BinaryReader)
                Dim Q() As Byte = BinaryReader.ReadBytes(elems)

                elems = GetIntegerSize(BinaryReader)
                Dim DP() As Byte = BinaryReader.ReadBytes(elems)

                elems = GetIntegerSize(BinaryReader)
                Dim DQ() As Byte = BinaryReader.ReadBytes(elems)

                elems = GetIntegerSize(BinaryReader)
                Dim IQ() As Byte = BinaryReader.ReadBytes(elems)


                Dim RSA As New RSACryptoServiceProvider
                Dim RSAparams As New RSAParameters()
                RSAparams.Modulus = MODULUS
                RSAparams.Exponent = E
                ' The provider wants D as long as the modulus and the other parts half as long,
                ' so a component that lost its leading zero bytes is padded back.
                RSAparams.D = RellenarConCeros(D, MODULUS.Length)
                ' Example: a 2048-bit modulus gives 256 bytes, so P needs 128; a P of 127 bytes
                ' after its leading zeros were stripped becomes 128 with one zero in front.
                RSAparams.P = RellenarConCeros(P, MODULUS.Length \ 2)
                RSAparams.Q = RellenarConCeros(Q, MODULUS.Length \ 2)
                RSAparams.DP = RellenarConCeros(DP, MODULUS.Length \ 2)
                RSAparams.DQ = RellenarConCeros(DQ, MODULUS.Length \ 2)
                RSAparams.InverseQ = RellenarConCeros(IQ, MODULUS.Length \ 2)
                RSA.ImportParameters(RSAparams)
                Return RSA
            Catch ex As Exception
                ' A truncated key makes a read hit the end of the stream, and ImportParameters
                ' throws on inconsistent parts; both end here.
                Return Nothing
            Finally
                BinaryReader.Close()
            End Try


        End Function

        ''' <summary>
        ''' Left-pads a big-endian number with zeros to Largo bytes, e.g. {&amp;H12, &amp;H34} with
        ''' Largo 4 gives {0, 0, &amp;H12, &amp;H34}; an array that is already that long or longer
        ''' is returned as it is.
        ''' </summary>
        Private Shared Function RellenarConCeros(ByVal Dato As Byte(), ByVal Largo As Integer) As Byte()
            If Dato.Length >= Largo Then Return Dato
            Dim Relleno(Largo - 1) As Byte
            Array.Copy(Dato, 0, Relleno, Largo - Dato.Length, Dato.Length)
            Return Relleno
        End Function

        ''' <summary>
        ''' The public key has no version field, so right after the SEQUENCE header the modulus and
        ''' exponent are read and passed on without padding.
        ''' </summary>
        Private Function DecodeRSAPublicKey(ByVal pubkey() As Byte) As RSACryptoServiceProvider

            Dim MemoryStream As New System.IO.MemoryStream(pubkey)
            Dim BinaryReader As New System.IO.BinaryReader(MemoryStream) 'wrap Memory Stream with BinaryReader for easy reading

            Dim twobytes As UInt16 = 0
            Dim elems As Integer = 0

            Try
                twobytes = BinaryReader.ReadUInt16()
                If twobytes = &H8130 Then
                    BinaryReader.ReadByte() 'advance 1 byte
                ElseIf twobytes = &H8230 Then
                    BinaryReader.ReadInt16()    'advance 2 bytes 
                Else
                    Return Nothing
                End If

                elems = GetIntegerSize(BinaryReader)
                Dim MODULUS As Byte() = BinaryReader.ReadBytes(elems)

                elems = GetIntegerSize(BinaryReader)
                Dim E As Byte() = BinaryReader.ReadBytes(elems)

                Dim RSA As New RSACryptoServiceProvider
                Dim RSAparams As New RSAParameters()
                RSAparams.Modulus = MODULUS
                RSAparams.Exponent = E
                RSA.ImportParameters(RSAparams)
                Return RSA
            Catch ex As Exception
                Return Nothing
            Finally
                BinaryReader.Close()
            End Try


        End Function

        ''' <summary>
        ''' Reads one DER INTEGER header and returns the count of value bytes after leading zeros,
        ''' leaving the reader on the first of them. If the tag isn't 02, it returns 0 with the tag
        ''' already consumed, and the caller's ReadBytes(0) yields an empty array.
        ''' </summary>
        Private Shared Function GetIntegerSize(ByVal binr As System.IO.BinaryReader) As Integer

            Dim bt As Byte = 0
            Dim lowbyte As Byte = &H0S
            Dim highbyte As Byte = &H0S
            Dim count As Integer = 0

            bt = binr.ReadByte()
            If bt <> &H2S Then 'expect integer
                Return 0
            End If
            bt = binr.ReadByte()

            If bt = &H81S Then
                count = binr.ReadByte()
                'data size in next byte
            ElseIf bt = &H82S Then
                highbyte = binr.ReadByte()
                'data size in next 2 bytes
                lowbyte = binr.ReadByte()
                ' The two length bytes are put in little-endian order for ToInt32, so bytes 01 01
                ' give {1, 1, 0, 0}, i.e. 257.
                Dim modint As Byte() = {lowbyte, highbyte, &H0S, &H0S}
                count = BitConverter.ToInt32(modint, 0)
            Else
                count = bt
                'we already have the data size
            End If


            ' A 2048-bit modulus is stored as 257 bytes with a leading 00 so that it reads as
            ' positive; this loop eats that byte and returns 256.
            While binr.ReadByte() = &H0S
                'remove high order zeros in data
                count -= 1
            End While
            ' The loop reads one byte past the last zero, so stepping back keeps that first
            ' significant byte for the caller's ReadBytes.
            binr.BaseStream.Seek(-1, System.IO.SeekOrigin.Current)
            'last ReadByte wasn't a removed zero, so back up a byte

            Return count
        End Function

        Private Function LoadArrayKeyFile(ByVal fileName As String, ByVal keyPrivate As Boolean) As Byte()

            Dim keyFileStream As New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
            Dim long1 As Integer
            long1 = keyFileStream.Length  'total bytes of the file
            Dim arrayKey() As Byte = New Byte(long1 - 1) {}
            long1 = keyFileStream.Read(arrayKey, 0, long1)
            keyFileStream.Close()

            If keyPrivate Then
                Return GetPem("RSA PRIVATE KEY", arrayKey)
            Else
                Return GetPem("RSA PUBLIC KEY", arrayKey)
            End If
        End Function

        ''' <summary>
        ''' The file is read as UTF-8 text, and only the part between header and footer is decoded.
        ''' </summary>
        Private Function GetPem(ByVal type As String, ByVal data As Byte()) As Byte()
            Dim pem As String = System.Text.Encoding.UTF8.GetString(data)
            Dim beginHeader As String = String.Format("-----BEGIN {0}-----", type)
            Dim endFooter As String = String.Format("-----END {0}-----", type)
            Dim beginIdx As Integer = pem.IndexOf(beginHeader) + beginHeader.Length
            Dim endIdx As Integer = pem.IndexOf(endFooter, beginIdx)
            Dim base64 As String = pem.Substring(beginIdx, endIdx - beginIdx)

            Dim base64Clear As String = base64.Replace(vbLf, "").Trim
            ' Replace the \n 
            'to avoid this Message : 'System.FormatException : The input is not a valid Base-64 
            Return Convert.FromBase64String(base64Clear)
        End Function

    End Class
End Namespace
