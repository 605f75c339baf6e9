Imports System
Imports System.IO
Imports System.Text
Imports System.IO.Compression
Imports zlib

Namespace FPOS
    ''' <summary>
    ''' Holds two separate formats. Compress and Decompress use UTF-16 text, GZip and a 4-byte
    ''' length prefix; the ZLib pair uses code page 1252 and no prefix. Output from one pair cannot
    ''' be read by the other.
    ''' </summary>
    Public Class StringCompressor

        Public Sub New()

        End Sub

        Public Function Compress(ByVal TextoAComprimir As String) As String
            'Pasar el string a array de bytes
            Dim rawData As Byte() = System.Text.Encoding.Unicode.GetBytes(TextoAComprimir)

            'Comprimirlo y guardarlo en el stream de salida
            Dim output As New IO.MemoryStream
            ' leaveOpen True keeps output usable after this block. Disposing the GZipStream writes
            ' its final data, so output is read only after End Using.
            Using gzip As New System.IO.Compression.GZipStream(output, IO.Compression.CompressionMode.Compress, True)
                gzip.Write(rawData, 0, rawData.Length)
            End Using

            'Poner el cursor del stream de salida al inicio del mismo para poder pasarlo a memory stream
            output.Position = 0

            'Pasamos el stream de salida a un memory stream
            Dim data As New MemoryStream

            'Alocamos un array de bytes para poder pasarlo al memory stream a traves de read
            Dim compressedData As Byte() = New Byte(CInt(output.Length - 1)) {}
            output.Read(compressedData, 0, compressedData.Length)

            'Ahora agregamos al principio 4 bytes con la longitud original y generamos el byteArray 
            'que será guardado en la BD del largo original + 4
            Dim gzBuffer As Byte() = New Byte(compressedData.Length + 3) {}
            System.Buffer.BlockCopy(compressedData, 0, gzBuffer, 4, compressedData.Length)
            ' The prefix holds the byte count of the UTF-16 text, not the character count: "abc"
            ' gives 6. It is written in BitConverter's machine byte order.
            System.Buffer.BlockCopy(BitConverter.GetBytes(rawData.Length), 0, gzBuffer, 0, 4)

            'Retornamos a Base64
            Return Convert.ToBase64String(gzBuffer)
        End Function

        ''' <summary>
        ''' Expects the layout Compress produces. Input shorter than 4 bytes makes ToInt32 throw,
        ''' and the prefix alone sets the size of the result buffer.
        ''' </summary>
        Public Function Decompress(ByVal TextoCopmrimido As String) As String
            'Pasamos el texto comprimido, en  base64axi, a un byte arrray
            Dim gzBuffer As Byte() = Convert.FromBase64String(TextoCopmrimido)

            Using data As New MemoryStream()
                'Convertimos en int los 4 bytes al comienzo del array 
                Dim dataLength As Integer = BitConverter.ToInt32(gzBuffer, 0)
                'Escribimos en el MemoryStream el resto del byteArray
                data.Write(gzBuffer, 4, gzBuffer.Length - 4)
                'Creamos el byteArray descomprimido
                Dim buffer As Byte() = New Byte(dataLength - 1) {}
                'Volvemos al inicio del MemorryStream
                data.Position = 0
                'Extraemos el byteArray del MemoryStream
                Using gz As New GZipStream(data, CompressionMode.Decompress)
                    ' One Read may return less than asked, so it reads until the buffer is full or
                    ' the stream ends.
                    Dim leidos As Integer = 0
                    Dim n As Integer
                    Do
                        n = gz.Read(buffer, leidos, buffer.Length - leidos)
                        leidos += n
                    Loop While n > 0 AndAlso leidos < buffer.Length
                End Using
                'Convertimos a String..FieuuuQno!!!!!!! :D
                Return System.Text.Encoding.Unicode.GetString(buffer, 0, buffer.Length)
            End Using
        End Function

        Public Function ComprimirTextoZLib(ByVal TextoAComprimir As String) As String
            'Pasar el string a array de bytes
            Dim rawData As Byte() = System.Text.Encoding.GetEncoding(1252).GetBytes(TextoAComprimir)
            Dim compressedByteArray As Byte() = New Byte() {}

            Me.CompressZlib(rawData, compressedByteArray)

            'Retornamos a Base64
            Return Convert.ToBase64String(compressedByteArray)
        End Function

        Public Function DescomprimirTextoZLib(ByVal TextoCopmrimidoB64 As String) As String
            'Pasamos el texto comprimido, a un byte arrray
            Dim gzBuffer As Byte() = Convert.FromBase64String(TextoCopmrimidoB64)
            Dim compressedByteArray As Byte() = New Byte() {}

            Me.DecompressZLib(gzBuffer, compressedByteArray)

            'Convertimos a String..FieuuuQno!!!!!!! :D
            Return System.Text.Encoding.GetEncoding(1252).GetString(compressedByteArray, 0, compressedByteArray.Length)
        End Function

        Private Sub CompressZlib(ByVal inData As Byte(), ByRef outData As Byte())
            Using outMemoryStream As New MemoryStream()
                ' Level 9 is zlib's highest compression.
                Using outZStream As New ZOutputStream(outMemoryStream, 9)
                    Using tStream As Stream = New MemoryStream(inData)
                        CopyStream(tStream, outZStream)
                        ' finish writes the remaining compressed data; taking ToArray before it
                        ' would miss the tail.
                        outZStream.finish()
                        outData = outMemoryStream.ToArray()
                    End Using
                End Using
            End Using
        End Sub

        Private Sub DecompressZLib(ByVal inData As Byte(), ByRef outData As Byte())
            Using outMemoryStream As New MemoryStream()
                ' Built without a level, so this stream inflates what is written to it instead of
                ' deflating it.
                Using outZStream As New ZOutputStream(outMemoryStream)
                    Using tStream As Stream = New MemoryStream(inData)
                        CopyStream(tStream, outZStream)
                        outZStream.finish()
                        outData = outMemoryStream.ToArray()
                    End Using
                End Using
            End Using
        End Sub

        Private Sub CopyStream(ByVal input As Stream, ByVal output As Stream)
            Dim buffer As Byte() = New Byte(32768) {}
            Dim len As Integer
            len = input.Read(buffer, 0, 32768)

            Do While len > 0
                output.Write(buffer, 0, len)

                len = input.Read(buffer, 0, 32768)
            Loop

            output.Flush()
        End Sub

    End Class
End Namespace
