' Builds the request that asks the device to read the card for a transaction. It reads fixed
' fields from the ITransaccion and adds the optional tap-amount, MULTITRANS and APAGARCTLS fields
' only when the transaction carries them. The body is then wrapped through
' AgregarCabeceraYCRCMensajeFPOS.
Namespace FPOS
    Friend Class MensajeTrnRetornarTarjetaFPOS
        Inherits absMensajeEnvioAlFPOS

        Private objTrn As Global.WelmeVo.API.NET.IPOS.ITransaccion

        Public Sub New(Trn As IPOS.ITransaccion)
            objTrn = Trn
        End Sub

        Public Overrides Function ObtenerMensajeFPOS() As String
            Dim Msg = ""

            Msg += COMANDO_RETORNARTARJETATRN

            Msg = AgregarCampo(Msg, "APIVER", objTrn.ObtenerValorCampo("APIVER"))
            Msg = AgregarCampo(Msg, "EMPCOD", objTrn.ObtenerValorCampo("EMPCOD"))
            Msg = AgregarCampo(Msg, "TERMCOD", objTrn.ObtenerValorCampoSiExiste("TERMCOD"))
            Msg = AgregarCampo(Msg, "PDVID", objTrn.ObtenerValorCampoSiExiste("PDVID"))
            Msg = AgregarCampo(Msg, "MULTIEMP", objTrn.ObtenerValorCampoSiExiste("MULTIEMP"))
            Msg = AgregarCampo(Msg, "OPERACION", objTrn.ObtenerValorCampo("OPERACION").ToString.ToUpper)
            Msg = AgregarCampo(Msg, "TOLECTTARJFACTURA", objTrn.ObtenerValorCampo("TOLECTTARJFACTURA"))

            Dim MontoTap As String = objTrn.ObtenerValorCampoSiExiste("MONTOTAP")
            ' MONTOTAP gates a group: when it is present, MONEDA becomes required through
            ' ObtenerValorCampo and MONTOTAPOCULTO may follow; when it is missing or empty, none
            ' of the three is sent.
            If Not String.IsNullOrEmpty(MontoTap) Then
                Msg = AgregarCampo(Msg, "MONTOTAP", MontoTap)
                Msg = AgregarCampo(Msg, "MONEDA", objTrn.ObtenerValorCampo("MONEDA"))

                Dim MontoTapOculto = objTrn.ObtenerValorCampoSiExiste("MONTOTAPOCULTO")
                ' This test checks only for Nothing, so an empty MONTOTAPOCULTO is still sent,
                ' unlike the empty checks used for MONTOTAP, MULTITRANS and APAGARCTLS.
                If Not IsNothing(MontoTapOculto) Then
                    Msg = AgregarCampo(Msg, "MONTOTAPOCULTO", MontoTapOculto)
                End If

            End If

            ' Unlike the processing request, no pause follows MULTITRANS here.
            Dim MultiTrans As String = objTrn.ObtenerValorCampoSiExiste("MULTITRANS")
            If Not String.IsNullOrEmpty(MultiTrans) Then
                Msg = AgregarCampo(Msg, "MULTITRANS", MultiTrans)
            End If

            Dim ApagarCtls As String = objTrn.ObtenerValorCampoSiExiste("APAGARCTLS")
            If Not String.IsNullOrEmpty(ApagarCtls) Then
                Msg = AgregarCampo(Msg, "APAGARCTLS", ApagarCtls)
            End If

            Msg = AgregarCabeceraYCRCMensajeFPOS(Msg)

            Return Msg
        End Function

    End Class
End Namespace
