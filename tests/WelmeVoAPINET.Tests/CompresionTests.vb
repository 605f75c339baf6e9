Imports WelmeVo.API.NET.FPOS

Public Class CompresionTests

    ''' <summary>
    ''' The accented letters and ñ mean the text must come back unchanged even where it is not plain
    ''' ASCII.
    ''' </summary>
    Private Const Trama As String = "<INICMD>ATRRQC<CAMPO>MSGRESP<VALOR>Compra aprobada, número ñandú<FS><FINCMD><LRC>00057"

    <Fact>
    Public Sub ZLibComprimeYDevuelveLaMismaTrama()
        Dim Compresor As New StringCompressor()
        Dim Comprimido As String = Compresor.ComprimirTextoZLib(Trama)
        Dim Bytes() As Byte = Convert.FromBase64String(Comprimido)
        ' zlib header of level 9, a multiple of 31
        Assert.Equal(&H78, CInt(Bytes(0)))
        ' The first two bytes, read as one big-endian number, must divide by 31, as the zlib
        ' header check requires: for 0x78 0xDA that is 120 × 256 + 218 = 30938 = 31 × 998.
        Assert.Equal(0, (Bytes(0) * 256 + Bytes(1)) Mod 31)
        Assert.Equal(Trama, Compresor.DescomprimirTextoZLib(Comprimido))
    End Sub

    <Fact>
    Public Sub ZLibRechazaUnaSumaAdlerAlterada()
        Dim Compresor As New StringCompressor()
        Dim Bytes() As Byte = Convert.FromBase64String(Compresor.ComprimirTextoZLib(Trama))
        ' The stream ends with the four-byte Adler-32 of the text, so flipping the low bit of the
        ' last byte must make decompression throw.
        Bytes(Bytes.Length - 1) = Bytes(Bytes.Length - 1) Xor CByte(1)
        Assert.ThrowsAny(Of Exception)(Function() Compresor.DescomprimirTextoZLib(Convert.ToBase64String(Bytes)))
    End Sub

    <Fact>
    Public Sub ZLibLeeLoQueComprimeOtraImplementacion()
        ' zlib.compress(b"hola", 9) as Python's zlib writes it
        Dim Compresor As New StringCompressor()
        Assert.Equal("hola", Compresor.DescomprimirTextoZLib("eNrLyM9JBAAEKgGl"))
    End Sub
End Class
