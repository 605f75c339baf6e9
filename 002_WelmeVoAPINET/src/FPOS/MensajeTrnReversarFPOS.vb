Namespace FPOS
    ''' <summary>
    ''' Reverses the transaction identified by TRNID. Fields and order match the confirm command;
    ''' only the command code differs.
    ''' </summary>
    Friend Class MensajeTrnReversarFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objTrn As Global.WelmeVo.API.NET.IPOS.ITransaccion

        ''' <summary>
        ''' Stores the transaction, and nothing is read from it until ObtenerMensajeFPOS is called.
        ''' </summary>
        Public Sub New(Trn As IPOS.ITransaccion)
            objTrn = Trn
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            ' The same field sequence as the confirm message follows, so this reverse command code
            ' is what makes the request a reversal.
            Msg += COMANDO_REVERSARTRN

            Msg = AgregarCampo(Msg, "APIVER", objTrn.ObtenerValorCampo("APIVER"))
            Msg = AgregarCampo(Msg, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
            Msg = AgregarCampo(Msg, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
            Msg = AgregarCampo(Msg, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
            Msg = AgregarCampo(Msg, "MULTIEMP", objTrn.ObtenerValorCampoSiExiste("MULTIEMP"))
            ' TRNID selects the transaction to reverse and is the final field.
            Msg = AgregarCampo(Msg, "TRNID", objTrn.ObtenerValorCampo("TRNID"))

            ' Runs once on the finished body, so any new field must be added before this call.
            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function
    End Class
End Namespace
