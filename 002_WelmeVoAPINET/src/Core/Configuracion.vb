Imports System.IO

Namespace Core
    ''' <summary>
    ''' The API's settings, read from WelmeVoAPINET.ini beside this assembly: one KEY=VALUE a line,
    ''' lines starting with # ignored. A key that is missing, or a file that is missing, gives the
    ''' default written here.
    ''' </summary>
    Friend NotInheritable Class Configuracion
        ''' <summary>
        ''' File name only; ObtenerValor joins it to CarpetaAPI, so the file is looked for beside
        ''' the assembly and not in the working directory.
        ''' </summary>
        Private Const ARCHIVO_CONFIGURACION As String = "WelmeVoAPINET.ini"

        ''' <summary>
        ''' Private constructor: every member is Shared, so no instance is ever made.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Folder of the file this assembly was loaded from; both the settings file and a relative
        ''' PublicKey path are resolved against it.
        ''' </summary>
        Friend Shared Function CarpetaAPI() As String
            Return Path.GetDirectoryName(GetType(Configuracion).Assembly.Location)
        End Function

        ''' <summary>
        ''' Opens and scans the whole file on each call, with no cache, so an edit is seen by the
        ''' next getter call. The first line whose key matches wins; keys are trimmed and compared
        ''' ignoring case, so "  posPuerto = 4500 " answers POSPuerto with "4500". A key with an
        ''' empty value returns "" rather than PorDefecto.
        ''' </summary>
        Private Shared Function ObtenerValor(ByVal Clave As String, ByVal PorDefecto As String) As String
            Dim Archivo As String = Path.Combine(CarpetaAPI(), ARCHIVO_CONFIGURACION)
            If Not File.Exists(Archivo) Then Return PorDefecto
            For Each Linea As String In File.ReadAllLines(Archivo)
                ' Only the first = splits the line: "A=B=C" gives key A and value "B=C". Pos > 0
                ' skips lines with no = and lines that begin with =.
                Dim Pos As Integer = Linea.IndexOf("="c)
                If Pos > 0 AndAlso Not Linea.TrimStart().StartsWith("#") AndAlso String.Equals(Linea.Substring(0, Pos).Trim(), Clave, StringComparison.OrdinalIgnoreCase) Then
                    Return Linea.Substring(Pos + 1).Trim()
                End If
            Next
            Return PorDefecto
        End Function

        Private Shared Function ObtenerEntero(ByVal Clave As String, ByVal PorDefecto As Integer) As Integer
            Dim Valor As String = ObtenerValor(Clave, "")
            ' An empty value counts as missing, so "POSPuerto=" gives the default.
            If Valor = "" Then Return PorDefecto
            ' A value that is not a number makes CInt throw, and the exception reaches the caller
            ' of the getter.
            Return CInt(Valor)
        End Function

        Private Shared Function ObtenerBooleano(ByVal Clave As String, ByVal PorDefecto As Boolean) As Boolean
            Dim Valor As String = ObtenerValor(Clave, "")
            ' Empty counts as missing here too, giving PorDefecto.
            If Valor = "" Then Return PorDefecto
            ' Only "1" or "true" in any case give True; any other text, such as "yes" or "0",
            ' gives False, not PorDefecto.
            Return Valor = "1" OrElse Valor.Equals("true", StringComparison.OrdinalIgnoreCase)
        End Function

        Public Shared Function ObtenerPOSTipo() As Integer
            ' The enum default is passed as its Integer value, so the caller gets a plain number,
            ' not a TipoPOS.
            Return ObtenerEntero("POSTipo", IPOS.IPOS.TipoPOS.TIPO_POS_FPOS)
        End Function

        Public Shared Function ObtenerPOSTipoCnx() As Integer
            Return ObtenerEntero("POSTipoCnx", IConexionPOS.IConexionPOS.TipoCnxPOS.TIPO_CNXPOS_TCPDIRECTO)
        End Function

        Public Shared Function ObtenerPOSDireccionIP() As String
            Return ObtenerValor("POSDireccionIP", "127.0.0.1")
        End Function

        Public Shared Function ObtenerPOSPuerto() As Integer
            Return ObtenerEntero("POSPuerto", 0)
        End Function

        Public Shared Function ObtenerPOSSegsTimeout() As Integer
            ' Seconds; a value of 0 or less makes CnxTCPDirectoAlPOS wait without limit.
            Return ObtenerEntero("POSSegsTimeout", 60)
        End Function

        Public Shared Function ObtenerPermiteCancelar() As Integer
            Return ObtenerEntero("PermiteCancelar", 0)
        End Function

        Public Shared Function ObtenerURLConcentrador() As String
            ' No default address: when the key is missing the caller gets an empty string.
            Return ObtenerValor("URLConcentrador", "")
        End Function

        Public Shared Function ObtenerTrazaEncendida() As Boolean
            Return ObtenerBooleano("TrazaEncendida", False)
        End Function

        Public Shared Function ObtenerToLectTarjFactura() As Integer
            Return ObtenerEntero("ToLectTarjFactura", 30)
        End Function

        Public Shared Function ObtenerGUITipo() As Integer
            Return ObtenerEntero("GUITipo", IGUIController.IGUIController.TipoGUI.TIPO_GUI_WINFORMS)
        End Function

        Public Shared Function ObtenerGUIModo() As Integer
            Return ObtenerEntero("GUIModo", 0)
        End Function

        Public Shared Function ObtenerGUIPosicionX() As Integer
            Return ObtenerEntero("GUIPosicionX", -1)
        End Function

        Public Shared Function ObtenerGUIPosicionY() As Integer
            Return ObtenerEntero("GUIPosicionY", -1)
        End Function

        Public Shared Function ObtenerGUIMostrarTouchPad() As Boolean
            Return ObtenerBooleano("GUIMostrarTouchPad", False)
        End Function

        Public Shared Function ObtenerImpresionTipo() As Integer
            Return ObtenerEntero("ImpresionTipo", IImpresion.IImpresion.TipoImpresion.TIPO_IMPRESION_BRIDGE)
        End Function

        Public Shared Function ObtenerImpresionModo() As Integer
            Return ObtenerEntero("ImpresionModo", 0)
        End Function

        Public Shared Function ObtenerImpresionTipoImpresora() As Integer
            Return ObtenerEntero("ImpresionTipoImpresora", 0)
        End Function

        Public Shared Function ObtenerImpresionNombreImpresora() As String
            Return ObtenerValor("ImpresionNombreImpresora", "")
        End Function

        Public Shared Function ObtenerImpresionCopias() As Integer
            Return ObtenerEntero("ImpresionCopias", 1)
        End Function

        Public Shared Function ObtenerImpresionDireccionIP() As String
            Return ObtenerValor("ImpresionDireccionIP", "")
        End Function

        Public Shared Function ObtenerImpresionPuerto() As Integer
            Return ObtenerEntero("ImpresionPuerto", 0)
        End Function

        Public Shared Function ObtenerImpresionSegsTimeout() As Integer
            Return ObtenerEntero("ImpresionSegsTimeout", 30)
        End Function

        ''' <summary>
        ''' The PEM public key that update packages are checked against; a relative path is
        ''' taken from this assembly's folder.
        ''' </summary>
        Public Shared Function ObtenerPublicKey() As String
            ' Path.Combine returns the second path as is when it is rooted, so an absolute
            ' PublicKey value ignores CarpetaAPI, while "keys\pub.pem" becomes that path under the
            ' assembly folder.
            Return Path.Combine(CarpetaAPI(), ObtenerValor("PublicKey", "publickey.pem"))
        End Function
    End Class
End Namespace
