Namespace IConexionPOS
''' <summary>
''' A link to the terminal: the settings are written before each call, and EnviarDatosAlPOS
''' sends one message and returns the terminal's reply.
''' </summary>
Public Interface IConexionPOS
    Enum TipoCnxPOS
        TIPO_CNXPOS_TCPDIRECTO = 0
        TIPO_CNXPOS_USBBRIGE = 1
        TIPO_CNXPOS_EMULACION = 9
    End Enum

    WriteOnly Property EmpCod() As String
    WriteOnly Property TermCod() As String
    WriteOnly Property IP() As String
    WriteOnly Property Puerto() As Integer
    WriteOnly Property SegundosTimeout() As Integer
    WriteOnly Property PermiteCancelar() As Integer

    Function EnviarDatosAlPOS(ByVal strMensaje As String) As String
    Function TipoConexion() As TipoCnxPOS
End Interface
End Namespace
