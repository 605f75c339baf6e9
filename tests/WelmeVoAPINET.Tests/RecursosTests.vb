Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.WinFormsGUI

' Shows forms: in the collection of the tests that do (see TarjetasEmulacionTests).
<Collection("Tarjetas")>
Public Class RecursosTests

    <Fact>
    Public Sub LosFormulariosAbrenConSusImagenes()
        ' A numeric request of at most two digits, with the touch pad shown, is all
        ' FrmCampoNumerico needs to be built here.
        Dim Solicitud As New SolicitudCampoEnApiFPOS() With {.WFCampoTpoDatos = "NUM", .WFCampoDescripcion = "CUOTAS", .WFCampoLargoMax = 2, .WFCampoMascara = "00", .WFCampoMensaje = "INGRESE CUOTAS", .MostrarTouchPad = True}
        Using Numerico As New FrmCampoNumerico(Solicitud, False), Avance As New FrmReporteAvance()
            ' Both forms are shown before their images are checked, and Using disposes them when
            ' the test ends.
            Numerico.Show()
            Avance.Show()
            Assert.NotNull(Numerico.PictureBox1.Image)
            Assert.NotNull(Avance.PictureBox1.Image)
        End Using
    End Sub
End Class
