Namespace FPOS
    ''' <summary>
    ''' Confirms the transaction identified by TRNID. TERMCOD, PDVID and MULTIEMP are read with
    ''' ObtenerValorCampoSiExiste, unlike APIVER, EMPCOD and TRNID.
    ''' </summary>
    Friend Class MensajeTrnConfirmarFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objTrn As Global.WelmeVo.API.NET.IPOS.ITransaccion

        ''' <summary>
        ''' Only keeps the transaction reference, and its values are read when the message is built.
        ''' </summary>
        Public Sub New(Trn As IPOS.ITransaccion)
            objTrn = Trn
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            ' The confirm command code leads the body, and the fields follow in this fixed order,
            ' each returned string replacing Msg.
            Msg += COMANDO_CONFIRMARTRN

            Msg = AgregarCampo(Msg, "APIVER", objTrn.ObtenerValorCampo("APIVER"))
            Msg = AgregarCampo(Msg, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
            Msg = AgregarCampo(Msg, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
            Msg = AgregarCampo(Msg, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
            Msg = AgregarCampo(Msg, "MULTIEMP", objTrn.ObtenerValorCampoSiExiste("MULTIEMP"))
            ' TRNID names the transaction being confirmed and is the last field before the body is
            ' finished.
            Msg = AgregarCampo(Msg, "TRNID", objTrn.ObtenerValorCampo("TRNID"))

            ' Called once with the complete body, after every field has been added.
            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function
    End Class
End Namespace
