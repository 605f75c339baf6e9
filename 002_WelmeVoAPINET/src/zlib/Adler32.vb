' Computes the Adler-32 checksum used by zlib, continuing from a previous value over a slice of a
' byte array. The low 16 bits of the value hold s1, the running byte sum. The high 16 bits hold
' s2, the running sum of the s1 values. Both are kept modulo BASE. Because the result can be
' passed back in as adler, data can be checksummed in pieces.
Imports WelmeVo.API.NET
Namespace Global.zlib
    Friend NotInheritable Class Adler32
        ' largest prime smaller than 65536
        Private Const BASE As Integer = 65521
        ' NMAX is the largest n such that 255n(n+1)/2 + (n+1)(BASE-1) <= 2^32-1
        Private Const NMAX As Integer = 5552

        ''' <summary>
        ''' For adler 1 and the single byte 97, s1 becomes 98 and s2 becomes 98. That gives (98
        ''' &lt;&lt; 16) Or 98 = &amp;H620062. No bounds are checked, so index plus len must stay
        ''' within buf.
        ''' </summary>
        Friend Function adler32(ByVal adler As Long, ByVal buf() As Byte, ByVal index As Integer, ByVal len As Integer) As Long
            If buf Is Nothing Then
                ' 1 is the Adler-32 starting value, returned when there is no buffer.
                Return 1L
            End If

            Dim s1 As Long = adler And &HFFFFL
            Dim s2 As Long = (adler >> 16) And &HFFFFL
            Dim k As Integer

            While len > 0
                ' The sums are reduced only after each chunk of at most NMAX bytes. The bound on
                ' NMAX keeps the sums within 32 bits, so no modulo is needed per byte.
                k = If(len < NMAX, len, NMAX)
                len -= k
                ' Sixteen bytes are handled per pass, and each step adds the byte to s1 and then
                ' s1 to s2.
                While k >= 16
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    s1 += buf(index) And &HFF
                    index += 1
                    s2 += s1
                    k -= 16
                End While
                ' Handles the 0 to 15 bytes left over in the chunk.
                If k <> 0 Then
                    Do
                        s1 += buf(index) And &HFF
                        index += 1
                        s2 += s1
                        k -= 1
                    Loop While k <> 0
                End If
                s1 = s1 Mod BASE
                s2 = s2 Mod BASE
            End While
            ' Both sums are below BASE here, so each fits in 16 bits.
            Return (s2 << 16) Or s1
        End Function

    End Class
End Namespace
