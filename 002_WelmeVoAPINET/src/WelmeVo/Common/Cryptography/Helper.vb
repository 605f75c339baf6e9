' Conversion helpers for the cryptography classes: hex text to bytes and back, strings to bytes
' through the current culture's ANSI code page, padding, byte-array comparison and splitting a
' password into three 8-character keys. None of the functions keeps state between calls.
Imports WelmeVo.API.NET
Namespace Global.WelmeVo.Common.Cryptography
    Friend Class Helper

        ''' <summary>
        ''' Reads two hex digits per byte, in either case: "0aFF" gives {&amp;H0A, &amp;HFF} and ""
        ''' gives an empty array. An odd length makes the last Substring run past the end and throw.
        ''' </summary>
        Friend Function HexStringToByteArray(ByVal s As String) As Byte()
            Dim index As Integer = 0
            Dim indexB As Integer = 0
            Dim nBytes As Integer = (s.Length \ 2) - 1
            Dim b(nBytes) As Byte

            While (index <= s.Length - 1)
                b(indexB) = Convert.ToByte(s.Substring(index, 2), 16)
                index += 2
                indexB += 1
            End While

            Return b
        End Function

        ''' <summary>
        ''' Writes each byte as two uppercase hex digits, so {&amp;H0A, &amp;HFF} becomes "0AFF"; an
        ''' empty array has upper bound -1 and gives "".
        ''' </summary>
        Friend Function ByteArrayToHexString(ByVal bData As Byte()) As String
            Dim sBuilder As New System.Text.StringBuilder()

            Dim i As Integer
            For i = 0 To bData.GetUpperBound(0)
                sBuilder.AppendFormat("{0:X2}", bData(i))
            Next i
            Dim returnValue As String = sBuilder.ToString()
            sBuilder = Nothing
            Return returnValue
        End Function

        ''' <summary>
        ''' GetStringFromBytes uses the same code page, so text made only of characters in that code
        ''' page round-trips.
        ''' </summary>
        Friend Function GetBytesFromString(ByVal str As String) As Byte()
            Return System.Text.Encoding.GetEncoding(System.Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(str)
        End Function

        Friend Function GetStringFromBytes(ByVal b As Byte()) As String
            Return New String(System.Text.Encoding.GetEncoding(System.Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetChars(b))
        End Function

        ''' <summary>
        ''' Each character becomes its Asc code as hex, with a leading zero added to a single digit:
        ''' "A" gives "41", a tab gives "09". HEXToASCII reverses this two digits at a time.
        ''' </summary>
        Friend Function ASCIIToHEX(ByVal sAsciiData As String) As String

            Dim sTempString As String = ""
            Dim nMaxLen As Integer = Len(sAsciiData)

            For J As Integer = 1 To nMaxLen
                Dim Temp As String = Hex(Asc(Mid$(sAsciiData, J, 1)))
                If Len(Temp) < 2 Then
                    Temp = "0" & Temp
                End If
                sTempString = sTempString + Temp
                Temp = ""
            Next
            Return sTempString

        End Function

        Friend Function HEXToASCII(ByVal sHexData As String) As String

            Dim sTempString As String = ""
            Dim nMaxLen As Integer = Len(sHexData)

            For J As Integer = 1 To nMaxLen Step 2
                Dim Temp As String = Chr("&H" & Mid$(sHexData, J, 2))
                sTempString = sTempString + Temp
                Temp = ""
            Next

            Return sTempString
        End Function

        ''' <summary>
        ''' Appends PadCar until the length is a multiple of PadFact: "ABCDE" with 4 and "*" gives
        ''' "ABCDE***". A length that is already a multiple, including 0, is left unchanged.
        ''' </summary>
        Friend Function PaddString(ByVal Cadena As String, ByVal PadFact As Integer, ByVal PadCar As String) As String
            Dim sTmp As String = ""

            sTmp = Cadena
            Do
                If (Len(sTmp) / PadFact) - Fix(Len(sTmp) / PadFact) = 0 Then
                    Exit Do
                End If
                sTmp = sTmp & PadCar
            Loop

            Return sTmp
        End Function

        ''' <summary>
        ''' Removes the whole trailing run of PadCar, so "AB**" gives "AB", and a PadCar that ended
        ''' the original text is removed too.
        ''' </summary>
        Friend Function UnPaddString(ByVal Cadena As String, ByVal PadCar As String) As String
            Dim sTmp As String = ""

            sTmp = Cadena
            For i As Integer = Len(sTmp) To 1 Step -1
                If Mid(sTmp, i, 1) = PadCar Then
                    sTmp = Mid$(sTmp, 1, i - 1)
                Else
                    Exit For
                End If
            Next

            Return sTmp
        End Function

        ''' <summary>
        ''' Arrays of different length are unequal; otherwise bytes are compared in order up to the
        ''' first difference, and two empty arrays count as equal.
        ''' </summary>
        Friend Function IVsIguales(ByVal IV1 As Byte(), ByVal IV2 As Byte()) As Boolean
            Dim resultado As Boolean = True

            If IV1.Length = IV2.Length Then
                Dim I As Integer = 0
                For Each dato As Byte In IV1
                    If dato <> IV2(I) Then
                        resultado = False
                        Exit For
                    End If
                    I = I + 1
                Next
            Else
                resultado = False
            End If


            Return resultado

        End Function

        ''' <summary>
        ''' A and B are characters 1-8 and 9-16; C is 17-24 only for a 24-character password and
        ''' otherwise repeats A, the A-B-A layout of two-key triple DES. Shorter passwords give
        ''' shorter or empty parts.
        ''' </summary>
        Friend Sub GetTDESKeys(ByVal Password As String, ByRef sKeyA As String, ByRef sKeyB As String, ByRef sKeyC As String)

            sKeyA = Mid$(Password, 1, 8)
            sKeyB = Mid$(Password, 9, 8)

            If Password.Length = 24 Then
                sKeyC = Mid$(Password, 17, 8)
            Else
                sKeyC = Mid$(Password, 1, 8)
            End If

        End Sub

    End Class
End Namespace
