' STAND-IN: part of the terminal stand-in (not the product). Plays the terminal's electronic-money
' module, which the DS* members of the Operaciones facade drive with STMRQC: its state (started,
' session, the card on the contactless antenna, the transaction awaiting confirmation) is kept
' here between requests.

''' <summary>
''' Packets to and from the host are "NAME=value;NAME=value". The module's packets carry OP, SAM,
''' SEC or SESION and the card (TARJETA, SALDO, TITULAR, TRNID); the host's carry TRNID and, as
''' the event needs, MONTO, SALDO or DOC. Amounts are whole units of the minor currency.
''' </summary>
Partial Public Class Terminal
    ''' <summary>
    ''' The card on the antenna: its number ("" when none is presented), balance and holder.
    ''' </summary>
    Public Property TarjetaNro As String = ""
    Public Property TarjetaSaldo As Long
    Public Property TarjetaTitular As String = ""
    Public Property NroSAM As String = "SAM-STANDIN-0001"
    Public Property VersionFirmwareSTM As String = "STM-FW-1.0"
    Public Property IdSTM As String = "STM-STANDIN-0001"

    ' RESPCOD: 0 or a session, transaction or confirmation number on success; an error is negative.
    Public Const STM_NO_INICIADO As Integer = -1
    Public Const STM_SESION As Integer = -2 ' no session open, or one already open or asked for
    Public Const STM_SIN_TARJETA As Integer = -3
    Public Const STM_FUERA_DE_ORDEN As Integer = -4
    Public Const STM_SALDO_INSUFICIENTE As Integer = -5
    Public Const STM_PAQUETE_INVALIDO As Integer = -6

    ''' <summary>
    ''' Each query prepares the event that follows it: query sub-command -> event sub-command.
    ''' </summary>
    Private Shared ReadOnly ConsultasSTM As New Dictionary(Of String, String) From {
        {"STMORT", "STMREC"}, {"STMCCT", "STMREC"}, {"STMCAR", "STMART"}, {"STMCTS", "STMTST"},
        {"STMCRT", "STMREP"}, {"STMCET", "STMHET"}, {"STMCAP", "STMHAP"}}

    Private ReadOnly _BloqueoSTM As New Object
    Private _STMIniciado As Boolean
    Private _SecPedida As Integer ' SEC of the session asked for by STMASI, 0 when none
    Private _Secuencia As Integer
    Private _Sesion As Integer ' the open session, 0 when none
    Private _UltimaSesion As Integer
    Private _TransaccionesSesion As Integer
    Private _EventoPreparado As String = ""
    Private _PorConfirmar As Integer ' TRNID of the event awaiting STMCTX
    Private _Confirmaciones As Integer
    Private _UltimaRecarga As Integer ' TRNID of the recharge that STMART can cancel
    Private _UltimaRecargaMonto As Long
    Private _UltimoError As Integer

    Private Function ResponderSTM(ByVal Solicitud As Trama) As String
        Dim SubComando As String = Solicitud.Campo("COMANDO")
        Dim Dato As String = ""
        Dim Codigo As Integer
        SyncLock _BloqueoSTM
            Codigo = EjecutarSTM(SubComando, LeerPaqueteSTM(Solicitud.Campo("DATO")), Dato)
            If Codigo < 0 Then
                _UltimoError = Codigo
                Dato = ""
            End If
        End SyncLock
        Return Trama.Armar("STMRSP", "COMANDO", SubComando, "RESPCOD", Codigo, "DATO", Dato)
    End Function

    Private Function EjecutarSTM(ByVal SubComando As String, ByVal Paquete As Dictionary(Of String, String), ByRef Dato As String) As Integer
        Select Case SubComando
            Case "STMINI"
                _STMIniciado = True
                Return 0
            Case "STMHSA"
                Dato = (_Sesion <> 0).ToString()
                Return 0
            Case "STMCUE"
                Return _UltimoError
        End Select
        If Not _STMIniciado Then Return STM_NO_INICIADO

        Select Case SubComando
            Case "STMFIN"
                _STMIniciado = False
                _Sesion = 0
                _SecPedida = 0
            Case "STMONS"
                Dato = NroSAM
            Case "STMOVF"
                Dato = VersionFirmwareSTM
            Case "STMOID"
                Dato = IdSTM
            Case "STMMFO"
                ' The antenna goes off; the stand-in has no field to switch, the card stays readable.
            Case "STMHTI"
                If TarjetaNro = "" Then Return STM_SIN_TARJETA
                Dato = TarjetaNro
            Case "STMASI"
                If _Sesion <> 0 OrElse _SecPedida <> 0 Then Return STM_SESION
                _Secuencia += 1
                _SecPedida = _Secuencia
                Dato = ArmarPaqueteSTM("OP", "ASI", "SAM", NroSAM, "SEC", _SecPedida)
            Case "STMCAS"
                If _SecPedida = 0 Then Return STM_FUERA_DE_ORDEN
                If ValorPaquete(Paquete, "SEC") <> _SecPedida.ToString() Then Return STM_PAQUETE_INVALIDO
                _SecPedida = 0
                _UltimaSesion += 1
                _Sesion = _UltimaSesion
                _TransaccionesSesion = 0
                Return _Sesion
            Case "STMCER"
                If _Sesion = 0 Then Return STM_SESION
                Dato = ArmarPaqueteSTM("OP", "CER", "SAM", NroSAM, "SESION", _Sesion, "TRANSACCIONES", _TransaccionesSesion)
                _Sesion = 0
            Case "STMCTX"
                If _PorConfirmar = 0 Then Return STM_FUERA_DE_ORDEN
                If ValorPaquete(Paquete, "TRNID") <> _PorConfirmar.ToString() Then Return STM_PAQUETE_INVALIDO
                _PorConfirmar = 0
                _Confirmaciones += 1
                Return _Confirmaciones
            Case Else
                Return OperarTarjetaSTM(SubComando, Paquete, Dato)
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' A query reads the card into a packet for the host and prepares its event; the event applies
    ''' the host's answer to the card and leaves the transaction awaiting STMCTX.
    ''' </summary>
    Private Function OperarTarjetaSTM(ByVal SubComando As String, ByVal Paquete As Dictionary(Of String, String), ByRef Dato As String) As Integer
        If _Sesion = 0 Then Return STM_SESION
        If TarjetaNro = "" Then Return STM_SIN_TARJETA

        Dim Evento As String = Nothing
        If ConsultasSTM.TryGetValue(SubComando, Evento) Then
            If Evento = "STMART" AndAlso _UltimaRecarga = 0 Then Return STM_FUERA_DE_ORDEN
            _EventoPreparado = Evento
            Dim Referencia As Integer = If(Evento = "STMART", _UltimaRecarga, 0)
            Dato = PaqueteTarjetaSTM(SubComando, Referencia)
            Return Referencia
        End If
        If SubComando <> _EventoPreparado Then Return STM_FUERA_DE_ORDEN

        Dim TrnId As Integer
        Dim Monto As Long
        If Not Integer.TryParse(ValorPaquete(Paquete, "TRNID"), TrnId) OrElse TrnId <= 0 Then Return STM_PAQUETE_INVALIDO
        Long.TryParse(ValorPaquete(Paquete, "MONTO"), Monto)
        Select Case SubComando
            Case "STMREC"
                If Monto <= 0 Then Return STM_PAQUETE_INVALIDO
                TarjetaSaldo += Monto
                _UltimaRecarga = TrnId
                _UltimaRecargaMonto = Monto
            Case "STMART"
                If TarjetaSaldo < _UltimaRecargaMonto Then Return STM_SALDO_INSUFICIENTE
                TarjetaSaldo -= _UltimaRecargaMonto
                TrnId = _UltimaRecarga
                _UltimaRecarga = 0
            Case "STMTST", "STMHAP"
                If Monto <= 0 Then Return STM_PAQUETE_INVALIDO
                If TarjetaSaldo < Monto Then Return STM_SALDO_INSUFICIENTE
                TarjetaSaldo -= Monto
            Case "STMREP"
                If Not Long.TryParse(ValorPaquete(Paquete, "SALDO"), Monto) Then Return STM_PAQUETE_INVALIDO
                TarjetaSaldo = Monto
            Case "STMHET"
                If ValorPaquete(Paquete, "DOC") = "" Then Return STM_PAQUETE_INVALIDO
                TarjetaTitular = ValorPaquete(Paquete, "DOC")
        End Select
        _EventoPreparado = ""
        _PorConfirmar = TrnId
        _TransaccionesSesion += 1
        Dato = PaqueteTarjetaSTM(SubComando, TrnId)
        Return TrnId
    End Function

    Private Function PaqueteTarjetaSTM(ByVal SubComando As String, ByVal TrnId As Integer) As String
        Return ArmarPaqueteSTM("OP", SubComando.Substring(3), "SAM", NroSAM, "SESION", _Sesion, "TARJETA", TarjetaNro,
                               "SALDO", TarjetaSaldo, "TITULAR", TarjetaTitular, "TRNID", TrnId)
    End Function

    Private Shared Function ArmarPaqueteSTM(ParamArray NombresYValores() As Object) As String
        Dim Partes As New List(Of String)
        For i As Integer = 0 To NombresYValores.Length - 2 Step 2
            Partes.Add(NombresYValores(i) & "=" & NombresYValores(i + 1))
        Next
        Return String.Join(";", Partes)
    End Function

    Private Shared Function LeerPaqueteSTM(ByVal Texto As String) As Dictionary(Of String, String)
        Dim Paquete As New Dictionary(Of String, String)
        For Each Elemento As String In Texto.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim Partes() As String = Elemento.Split({"="c}, 2)
            Paquete(Partes(0)) = If(Partes.Length > 1, Partes(1), "")
        Next
        Return Paquete
    End Function

    Private Shared Function ValorPaquete(ByVal Paquete As Dictionary(Of String, String), ByVal Nombre As String) As String
        Dim Valor As String = Nothing
        Return If(Paquete.TryGetValue(Nombre, Valor), Valor, "")
    End Function
End Class
