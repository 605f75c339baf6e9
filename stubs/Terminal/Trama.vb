' STAND-IN: part of the terminal stand-in (not the product). Reads and writes the terminal's
' message frames as ../../shared/terminal-protocol.md describes them.

''' <summary>
''' A frame is "&lt;INICMD&gt;" + BODY + "&lt;FINCMD&gt;&lt;LRC&gt;" + the length of BODY in 5 digits;
''' BODY is the 6-letter command and its fields "&lt;CAMPO&gt;NAME&lt;VALOR&gt;value&lt;FS&gt;".
''' </summary>
Public Class Trama
    Public ReadOnly Property Comando As String
    Public ReadOnly Property Campos As New Dictionary(Of String, String)

    Public Sub New(ByVal Texto As String)
        Dim Inicio As Integer = Texto.IndexOf("<INICMD>") + Len("<INICMD>")
        Dim Fin As Integer = Texto.LastIndexOf("<FINCMD>")
        Dim Cuerpo As String = Texto.Substring(Inicio, Fin - Inicio)
        Comando = Cuerpo.Substring(0, 6)
        For Each Elemento As String In Cuerpo.Substring(6).Split({"<FS>"}, StringSplitOptions.RemoveEmptyEntries)
            Dim Partes() As String = Elemento.Split({"<VALOR>"}, 2, StringSplitOptions.None)
            Campos(Partes(0).Replace("<CAMPO>", "")) = If(Partes.Length > 1, Partes(1), "")
        Next
    End Sub

    ''' <summary>
    ''' The value of a field, or "" when the request does not carry it.
    ''' </summary>
    Public Function Campo(ByVal Nombre As String) As String
        Dim Valor As String = Nothing
        Return If(Campos.TryGetValue(Nombre, Valor), Valor, "")
    End Function

    ''' <summary>
    ''' Builds a frame from the command and name/value pairs.
    ''' </summary>
    Public Shared Function Armar(ByVal Comando As String, ParamArray NombresYValores() As Object) As String
        Dim Cuerpo As New Text.StringBuilder(Comando)
        For i As Integer = 0 To NombresYValores.Length - 2 Step 2
            Cuerpo.Append("<CAMPO>").Append(NombresYValores(i)).Append("<VALOR>").Append(NombresYValores(i + 1)).Append("<FS>")
        Next
        Return "<INICMD>" & Cuerpo.ToString() & "<FINCMD><LRC>" & Cuerpo.Length.ToString().PadLeft(5, "0"c)
    End Function

    Public Shared Function ArmarError(ByVal Codigo As Integer, ByVal Mensaje As String) As String
        Return Armar("ERRRSP", "CODRESP", Codigo, "MSGRESP", Mensaje)
    End Function
End Class
