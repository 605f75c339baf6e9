' Builds the ping request from one of two sources: a transaction object given to the first
' constructor, or four explicit strings given to the second. Either way the same five fields go
' out in the same order, ending with APIZLIB fixed to True.
Namespace FPOS
    Friend Class MensajePingFPOS
        Inherits absMensajeEnvioAlFPOS

        Private _APIVER As String
        Private _EMPCOD As String
        Private _TERMCOD As String
        Private _PDVId As String
        Private objTrn As IPOS.ITransaccion

        Public Sub New(Trn As IPOS.ITransaccion)
            objTrn = Trn
        End Sub

        Public Sub New(APIVER As String, EMPCOD As String, TERMCOD As String, PDVId As String)
            _APIVER = APIVER
            _EMPCOD = EMPCOD
            _TERMCOD = TERMCOD
            _PDVId = PDVId
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_PING

            ' The transaction path is used whenever objTrn was set; with the string constructor
            ' objTrn stays Nothing and the stored fields are used instead.
            If Not IsNothing(objTrn) Then
                Msg = AgregarCampo(Msg, "APIVER", objTrn.ObtenerValorCampo("APIVER"))
                Msg = AgregarCampo(Msg, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
                ' APIVER and EMPCOD are read with ObtenerValorCampo while TERMCOD and PDVID use
                ' the SiExiste variant, so only the latter two are treated as optional on the
                ' transaction.
                Msg = AgregarCampo(Msg, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
                Msg = AgregarCampo(Msg, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
                Msg = AgregarCampo(Msg, "APIZLIB", "True")
            Else
                Msg = AgregarCampo(Msg, "APIVER", _APIVER)
                Msg = AgregarCampo(Msg, "EMPCOD", _EMPCOD)
                Msg = AgregarCampo(Msg, "TERMCOD", _TERMCOD)
                Msg = AgregarCampo(Msg, "PDVID", _PDVId)
                Msg = AgregarCampo(Msg, "APIZLIB", "True")
            End If

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
