Imports System.IO
Imports System.IO.Compression

Namespace Global.zlib
    ''' <summary>
    ''' Writes zlib data (RFC 1950) to the stream it wraps. Built with a level, it deflates what is
    ''' written to it; built without one, it inflates what is written to it. finish writes the
    ''' rest: the Adler-32 trailer when deflating, the inflated data when inflating.
    ''' </summary>
    Friend Class ZOutputStream
        Inherits Stream

        Private ReadOnly _Salida As Stream
        Private ReadOnly _Comprimir As Boolean
        Private ReadOnly _Nivel As Integer
        Private ReadOnly _Adler As New Adler32()
        ''' <summary>
        ''' Starts at 1, the Adler-32 seed, and takes in only the uncompressed bytes passed to
        ''' Write.
        ''' </summary>
        Private _SumaAdler As Long = 1L
        Private _Deflate As DeflateStream
        Private _Entrada As MemoryStream
        Private _Finalizado As Boolean

        ''' <summary>
        ''' Deflate mode: nothing reaches Salida until the first Write or finish, which writes the
        ''' two header bytes.
        ''' </summary>
        Public Sub New(ByVal Salida As Stream, ByVal Nivel As Integer)
            _Salida = Salida
            _Comprimir = True
            _Nivel = Nivel
        End Sub

        ''' <summary>
        ''' Inflate mode: the written data is only buffered in _Entrada and is inflated all at once
        ''' by finish.
        ''' </summary>
        Public Sub New(ByVal Salida As Stream)
            _Salida = Salida
            _Entrada = New MemoryStream()
        End Sub

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            If _Finalizado Then Throw New InvalidOperationException("ZOutputStream finalizado")
            If Not _Comprimir Then
                _Entrada.Write(buffer, offset, count)
                Return
            End If
            ' The header must go out before the first deflated byte, so this comes before the
            ' checksum and the write.
            IniciarDeflate()
            _SumaAdler = _Adler.adler32(_SumaAdler, buffer, offset, count)
            _Deflate.Write(buffer, offset, count)
        End Sub

        Private Sub IniciarDeflate()
            If _Deflate IsNot Nothing Then Return
            ' CMF 0x78: deflate with a 32K window. FLG: the level hint, plus the bits that make the
            ' pair a multiple of 31.
            Dim Cmf As Integer = &H78
            ' The level becomes the two-bit FLEVEL: 7 or more gives 3, 6 or a negative level gives
            ' 2, 2 to 5 gives 1, and 0 or 1 gives 0.
            Dim Flg As Integer = If(_Nivel >= 7, 3, If(_Nivel >= 6 OrElse _Nivel < 0, 2, If(_Nivel >= 2, 1, 0))) << 6
            ' Level 6 gives Flg 128; 0x7880 is 30848, which leaves 3 mod 31, so Flg becomes 156
            ' and the header is 78 9C. A remainder of 0 adds 31, which still fits in the five
            ' FCHECK bits.
            Flg += 31 - ((Cmf * 256 + Flg) Mod 31)
            _Salida.WriteByte(CByte(Cmf))
            _Salida.WriteByte(CByte(Flg))
            ' leaveOpen is True, so disposing the DeflateStream in finish leaves Salida open for
            ' the trailer. Level 0 stores, 1 to 5 is Fastest, and anything else is Optimal.
            _Deflate = New DeflateStream(_Salida, If(_Nivel = 0, CompressionLevel.NoCompression, If(_Nivel < 6 AndAlso _Nivel > 0, CompressionLevel.Fastest, CompressionLevel.Optimal)), True)
        End Sub

        Public Sub finish()
            ' A second call, such as Dispose after an explicit finish, does nothing.
            If _Finalizado Then Return
            _Finalizado = True
            If _Comprimir Then
                ' Even with nothing written, this puts out the header, so the result is still a
                ' complete zlib stream.
                IniciarDeflate()
                ' Disposing writes the final deflate block, which must come before the trailer.
                _Deflate.Dispose()
                ' The trailer is written big-endian, most significant byte first.
                For Desplazamiento As Integer = 24 To 0 Step -8
                    _Salida.WriteByte(CByte((_SumaAdler >> Desplazamiento) And &HFF))
                Next
            Else
                Inflar(_Entrada.ToArray())
            End If
            _Salida.Flush()
        End Sub

        Private Sub Inflar(ByVal Datos() As Byte)
            ' At least 6 bytes are needed for the 2-byte header and 4-byte trailer. The low nibble
            ' of CMF must be 8, deflate, and CMF*256+FLG must divide by 31.
            If Datos.Length < 6 OrElse (Datos(0) And &HF) <> 8 OrElse ((CInt(Datos(0)) << 8) Or Datos(1)) Mod 31 <> 0 Then
                Throw New InvalidDataException("Cabezal zlib incorrecto")
            End If
            ' FLG bit 0x20 marks a preset dictionary, which this inflater does not take.
            If (Datos(1) And &H20) <> 0 Then Throw New InvalidDataException("Diccionario zlib no soportado")
            Dim Inflado As New MemoryStream()
            ' The deflate body starts after the two header bytes.
            Using Deflate As New DeflateStream(New MemoryStream(Datos, 2, Datos.Length - 2), CompressionMode.Decompress)
                Deflate.CopyTo(Inflado)
            End Using
            Dim Resultado() As Byte = Inflado.ToArray()
            Dim Fin As Integer = Datos.Length - 4
            ' The expected sum is the last four bytes, read big-endian.
            Dim Esperado As Long = (CLng(Datos(Fin)) << 24) Or (CLng(Datos(Fin + 1)) << 16) Or (CLng(Datos(Fin + 2)) << 8) Or Datos(Fin + 3)
            If _Adler.adler32(1L, Resultado, 0, Resultado.Length) <> Esperado Then
                Throw New InvalidDataException("Suma Adler-32 incorrecta")
            End If
            ' Output is written only after the checksum matches, so bad data throws and leaves
            ' Salida untouched.
            _Salida.Write(Resultado, 0, Resultado.Length)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Disposing finishes the stream, so a Using block is enough to complete it; Salida
            ' itself is not disposed here.
            If disposing Then finish()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub Flush()
            _Salida.Flush()
        End Sub

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                ' This turns False after finish, just as Write starts to throw.
                Return Not _Finalizado
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Throw New NotSupportedException()
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Throw New NotSupportedException()
        End Function

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub
    End Class
End Namespace
