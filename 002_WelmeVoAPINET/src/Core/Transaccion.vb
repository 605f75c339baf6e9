' Name-keyed field bag behind the card operations. Each field is a TransaccionCampo holding a
' name, an Object value, a modify flag and a type code, kept in one list in insertion order.
' SetearValorCampo handles writes: it replaces the value of the first field with that name or
' appends a new field. Reads go through ObtenerValorCampoSiExiste, and the typed GetCampo_
' functions then check and convert the result. Missing fields read as a default (False, 0, "", the
' minimum Date or an empty list) rather than failing, and collection fields hold a List of nested
' Transaccion items.
#Region "Imports"

Imports WelmeVo.API.NET.IPOS

#End Region


Namespace Core

    Public Class Transaccion
        Implements ITransaccion

#Region "Variables Miembro"

        ''' <summary>
        ''' Linear list searched front to back on every lookup. Names stay unique while writes go
        ''' through SetearValorCampo, but the list can be edited through ObtenerListaCampos, and
        ''' then only the first field with a given name is seen.
        ''' </summary>
        Private _ListaCampos As List(Of ITransaccionCampo)

#End Region

#Region "Propiedades"

        ''' <summary>
        ''' Matches the name after trimming and upper-casing, unlike the plain equality in the other
        ''' lookups, so " cierreCentralizado" counts here. Returns False when no such field holds
        ''' True.
        ''' </summary>
        Public ReadOnly Property EsCentralizada As Boolean Implements ITransaccion.EsCentralizada
            Get
                For Each objTrnCampo As ITransaccionCampo In _ListaCampos
                    If Trim(objTrnCampo.NombreCampo).ToUpper = "CIERRECENTRALIZADO" AndAlso objTrnCampo.ValorCampo = True Then
                        Return True
                    End If
                Next

                Return False
            End Get
        End Property


#End Region


#Region "Constructores"

        Public Sub New()
            _ListaCampos = New List(Of ITransaccionCampo)
        End Sub

#End Region

#Region "Funciones Privadas"

        ''' <summary>
        ''' Returns Nothing both for a missing field and for a field whose stored value is Nothing,
        ''' so callers cannot tell the two apart.
        ''' </summary>
        Public Function ObtenerValorCampoSiExiste(ByVal Campo As String) As Object Implements ITransaccion.ObtenerValorCampoSiExiste
            For Each objTrnCampo As ITransaccionCampo In _ListaCampos
                If objTrnCampo.NombreCampo = Campo Then
                    Return objTrnCampo.ValorCampo
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' For Campo "TRNID" the message is "Campo TRNID NO EXISTE EN LA TRANSACCION!", because
        ''' ToUpper applies only to the final literal.
        ''' </summary>
        Public Function ObtenerValorCampo(ByVal Campo As String) As Object Implements ITransaccion.ObtenerValorCampo
            Dim objValor As Object = ObtenerValorCampoSiExiste(Campo)
            If IsNothing(objValor) Then
                Throw New Exception("Campo " & Campo & " no existe en la Transaccion!".ToUpper)
            Else
                Return objValor
            End If
        End Function

        ''' <summary>
        ''' On a name match only the value changes; PermiteModificar and TipoDatos keep what the
        ''' field was created with, and the stored flag is not read before overwriting.
        ''' </summary>
        Public Sub SetearValorCampo(ByVal Campo As String, ByVal Valor As Object, ByVal PermiteModificar As Boolean, ByVal TipoDatos As String) Implements ITransaccion.SetearValorCampo
            Dim objTrnCampo As ITransaccionCampo
            For Each objTrnCampo In _ListaCampos
                If objTrnCampo.NombreCampo = Campo Then
                    objTrnCampo.ValorCampo = Valor
                    Exit Sub
                End If
            Next

            ' New fields go to the end of the list, so lookups reach older fields first.
            Dim NewtrnCampo As New TransaccionCampo()
            NewtrnCampo._NombreCampo = Campo
            NewtrnCampo._ValorCampo = Valor
            NewtrnCampo._PermiteModificar = PermiteModificar
            NewtrnCampo._TipoDatos = TipoDatos

            _ListaCampos.Add(NewtrnCampo)

        End Sub

        ''' <summary>
        ''' Exit Sub right after Remove is needed, because changing the list inside For Each would
        ''' make the next iteration throw InvalidOperationException. Only the first match is
        ''' removed, and a missing name is a no-op.
        ''' </summary>
        Public Sub EliminarCampo(ByVal Campo As String) Implements ITransaccion.EliminarCampo
            For Each objTrnCampo As ITransaccionCampo In _ListaCampos
                If objTrnCampo.NombreCampo = Campo Then
                    _ListaCampos.Remove(objTrnCampo)
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Hands out the live list, not a copy, so a caller's additions or removals change this
        ''' transaction directly.
        ''' </summary>
        Public Function ObtenerListaCampos() As List(Of ITransaccionCampo) Implements ITransaccion.ObtenerListaCampos
            Return _ListaCampos
        End Function

        ''' <summary>
        ''' The first item creates the list and stores it as a "COL" field. Later items are appended
        ''' to that same list object in place, so no second write is needed. A field of that name
        ''' holding anything but a List(Of ITransaccion) makes DirectCast throw.
        ''' </summary>
        Public Sub AgregarColeccion(ByVal Campo As String, ByVal objColeccionItem As ITransaccion) Implements ITransaccion.AgregarColeccion
            Const TipoDato As String = "COL"

            Dim pcolTrnColecciones As List(Of ITransaccion)

            Dim objValor As Object = ObtenerValorCampoSiExiste(Campo)
            If IsNothing(objValor) Then
                pcolTrnColecciones = New List(Of ITransaccion)
                pcolTrnColecciones.Add(objColeccionItem)

                SetearValorCampo(Campo, pcolTrnColecciones, False, TipoDato)
            Else
                pcolTrnColecciones = DirectCast(objValor, List(Of ITransaccion))
                pcolTrnColecciones.Add(objColeccionItem)
            End If
        End Sub

        ''' <summary>
        ''' Returns a new empty Transaccion, the item type that AgregarColeccion stores and
        ''' GetCampo_Coleccion enumerates.
        ''' </summary>
        Public Function ConstruirTransaccionParaColeccion() As ITransaccion Implements ITransaccion.ConstruirTransaccionParaColeccion
            Return New Transaccion
        End Function

#End Region

#Region "Funciones Imps"

        ''' <summary>
        ''' Missing reads as False. Otherwise the value must compare equal to "TRUE" or "FALSE"
        ''' under late binding, and it is converted to Boolean on return.
        ''' </summary>
        Friend Function GetCampo_Boolean(ByVal Campo As String) As Boolean
            Dim objValor As Object = ObtenerValorCampoSiExiste(Campo)
            If IsNothing(objValor) Then
                Return False
            Else
                If objValor <> "TRUE" And objValor <> "FALSE" Then
                    Throw New Exception("Campo " & Campo & " no es del tipo Boolean!")
                Else
                    Return objValor
                End If
            End If
        End Function

        Friend Function GetCampo_DateTime(ByVal Campo As String) As Date
            Dim objValor As Object = ObtenerValorCampoSiExiste(Campo)
            ' A missing field makes ToString throw and unparseable text fails Parse. Both are
            ' caught and end in Nothing, so the function returns the minimum Date instead of
            ' raising. A "Z" is removed before parsing.
            Try
                objValor = DateTime.Parse(objValor.ToString.Replace("Z", ""))
            Catch
                objValor = Nothing
            End Try

            If IsNothing(objValor) Then
                Return Nothing
            Else
                If objValor.GetType() IsNot GetType(System.DateTime) Then
                    Throw New Exception("Campo " & Campo & " no es del tipo Date!")
                Else
                    Return objValor
                End If
            End If
        End Function

        Friend Function GetCampo_Integer(ByVal Campo As String) As Integer
            Dim objValor As Object = ObtenerValorCampoSiExiste(Campo)

            ' Missing reads as 0, as does a field whose stored value is Nothing.
            If IsNothing(objValor) Then
                Return 0
            Else
                ' Numeric values outside Integer range throw, e.g. "2147483648".
                If Not IsNumeric(objValor) OrElse CDbl(objValor) > Integer.MaxValue OrElse CDbl(objValor) < Integer.MinValue Then
                    Throw New Exception("Campo " & Campo & " no es del tipo Integer!")
                Else
                    Return objValor
                End If
            End If
        End Function

        Friend Function GetCampo_Long(ByVal Campo As String) As Long
            Dim objValor As Object = ObtenerValorCampoSiExiste(Campo)

            If IsNothing(objValor) Then
                Return 0
            Else
                ' Only IsNumeric is checked, with no range test as in GetCampo_Integer, so a value
                ' beyond Long range fails in the conversion on return instead of with this
                ' message.
                If Not IsNumeric(objValor) Then
                    Throw New Exception("Campo " & Campo & " no es del tipo Long!")
                Else
                    Return objValor
                End If
            End If
        End Function

        Friend Function GetCampo_String(ByVal Campo As String) As String
            Dim objValor As Object = ObtenerValorCampoSiExiste(Campo)

            If IsNothing(objValor) Then
                Return ""
            Else
                ' Requires an actual String. A value stored through SetCampo_Long or
                ' SetCampo_Integer throws here rather than being converted, and this also governs
                ' the CODRESP check in Tarjetas.
                If objValor.GetType() IsNot GetType(System.String) Then
                    Throw New Exception("Campo " & Campo & " no es del tipo String!")
                Else
                    Return objValor
                End If
            End If

        End Function

        Friend Function GetCampo_Coleccion(ByVal Campo As String) As List(Of ICampos)
            Dim objValor As Object = ObtenerValorCampoSiExiste(Campo)

            If IsNothing(objValor) Then
                Return New List(Of ICampos)
            Else
                Dim colCampos As New List(Of ICampos)

                Dim objItemCol As WelmeVo.API.NET.IPOS.ITransaccion

                ' Late-bound For Each over the stored value, so a non-enumerable value throws
                ' here. Each item is wrapped rather than copied, letting the caller read and write
                ' it through ICampos.
                For Each objItemCol In objValor
                    colCampos.Add(New Tarjetas(objItemCol))
                Next

                Return colCampos
            End If

        End Function

        ''' <summary>
        ''' The type codes BLN, FCH, NUM, LON and ALN are recorded only when the field is first
        ''' created, as SetearValorCampo leaves them unchanged on later writes.
        ''' </summary>
        Friend Sub SetCampo_Boolean(ByVal Campo As String, ByVal Valor As Boolean, ByVal PermiteModificar As Boolean)
            SetearValorCampo(Campo, Valor, PermiteModificar, "BLN")
        End Sub

        Friend Sub SetCampo_DateTime(ByVal Campo As String, ByVal Valor As Date, ByVal PermiteModificar As Boolean)
            SetearValorCampo(Campo, Valor, PermiteModificar, "FCH")
        End Sub

        Friend Sub SetCampo_Integer(ByVal Campo As String, ByVal Valor As Integer, ByVal PermiteModificar As Boolean)
            SetearValorCampo(Campo, Valor, PermiteModificar, "NUM")
        End Sub

        Friend Sub SetCampo_Long(ByVal Campo As String, ByVal Valor As Long, ByVal PermiteModificar As Boolean)
            SetearValorCampo(Campo, Valor, PermiteModificar, "LON")
        End Sub

        Friend Sub SetCampo_String(ByVal Campo As String, ByVal Valor As String, ByVal PermiteModificar As Boolean)
            SetearValorCampo(Campo, Valor, PermiteModificar, "ALN")
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Plain holder that Transaccion fills through its public fields. The interface members are
    ''' Private, so other code reaches them only through ITransaccionCampo.
    ''' </summary>
    Public Class TransaccionCampo
        Implements ITransaccionCampo

        Public _NombreCampo As String
        Public _ValorCampo As Object
        Public _PermiteModificar As Boolean
        Public _TipoDatos As String

        Private Property NombreCampo() As String Implements WelmeVo.API.NET.IPOS.ITransaccionCampo.NombreCampo
            Get
                Return _NombreCampo
            End Get
            Set(ByVal Value As String)
                _NombreCampo = Value
            End Set
        End Property

        Private Property ValorCampo() As Object Implements WelmeVo.API.NET.IPOS.ITransaccionCampo.ValorCampo
            Get
                Return _ValorCampo
            End Get
            Set(ByVal Value As Object)
                _ValorCampo = Value
            End Set
        End Property

        Private Property PermiteModificar() As Boolean Implements WelmeVo.API.NET.IPOS.ITransaccionCampo.PermiteModificar
            Get
                Return _PermiteModificar
            End Get
            Set(ByVal Value As Boolean)
                _PermiteModificar = Value
            End Set
        End Property

        Private Property TipoDatos() As String Implements WelmeVo.API.NET.IPOS.ITransaccionCampo.TipoDatos
            Get
                Return _TipoDatos
            End Get
            Set(ByVal Value As String)
                _TipoDatos = Value
            End Set
        End Property

    End Class

End Namespace
