''' <summary>
''' Holds one converted portfolio line as typed values, with an Is...Null flag for each field and
''' validation methods that check the line's own fields against catalogs passed in by the caller.
''' Most checks take arrays and scan from index 0 up to the first Nothing element, comparing
''' upper-cased text. Two take lists and use LINQ Any with plain equality. Some checks accept an
''' empty or null-flagged field and others reject it, so each method's rule for empty input matters
''' to callers.
''' </summary>
Class EntidadCartera

#Region "Atributos"
    ''' <summary>
    ''' EntidadPaqCartera.setLineaCartera sets this from the line position, and getLineaCartera
    ''' finds lines by it.
    ''' </summary>
    Public nuLinea As Long
    Public feOperacion As Date
    Public coCanalVenta As String
    Public nuOperacion As String
    Public coTipoTitulo As Short
    Public nmEmisor As String
    Public noEmisor As String
    Public nmInstrumento As String
    Public noInstrumento As String
    Public idEstandarizacion As String
    Public coSectorEmisor As String
    Public coCalificadoraRiesgo As String
    Public coCalificacion As String
    Public coMoneda As String
    Public inRecompras As String
    Public feVencimiento As Date
    Public fePagoInteres As Date
    Public coPeriodicidad As Short
    Public poTasaNeta As Decimal
    Public poPremio As Decimal
    Public nuDiasBaseCalculo As Short
    Public moValorFacial As Decimal
    Public moCostoAdquisicion As Decimal
    Public moPrimasDescuentos As Decimal
    Public moGananciasPerdidas As Decimal
    Public moValorLibros As Decimal
    Public moInteresesAcumulados As Decimal
    Public moPrecioMercadoSAFI As Decimal
    Public MoDeterioro As String
    Public CoCustodio As String
    Public CoISIN As String
    Public NuSerie As String
    Public CoTipoMercado As String
    Public CoModeloNegocio As String
    Public CoCuentaModelo As String
    Public CoCuentaDeterioro As String
    Public CoCuentaProducto As String

#End Region

    ''' <summary>
    ''' Only IsCoCalificadoraRiesgoNull, IsCoPeriodicidadNull and IsNuDiasBaseCalculoNull are read
    ''' by the methods here; when set, each one makes its check pass without a catalog lookup.
    ''' </summary>
    Public IsFeOperacionNull As Boolean
    Public IsCoCanalVentaNull As Boolean
    Public IsNuOperacionNull As Boolean
    Public IsCoTipoTituloNull As Boolean
    Public IsNmEmisorNull As Boolean
    Public IsNoEmisorNull As Boolean
    Public IsNmInstrumentoNull As Boolean
    Public IsNoInstrumentoNull As Boolean
    Public IsIdEstandarizacionNull As Boolean
    Public IsCoSectorEmisorNull As Boolean
    Public IsCoCalificadoraRiesgoNull As Boolean
    Public IsCoCalificacionNull As Boolean
    Public IsCoMonedaNull As Boolean
    Public IsInRecomprasNull As Boolean
    Public IsFeVencimientoNull As Boolean
    Public IsFePagoInteresNull As Boolean
    Public IsCoPeriodicidadNull As Boolean
    Public IsPoTasaNetaNull As Boolean
    Public IsPoPremioNull As Boolean
    Public IsNuDiasBaseCalculoNull As Boolean
    Public IsMoValorFacialNull As Boolean
    Public IsMoCostoAdquisicionNull As Boolean
    Public IsMoPrimasDescuentosNull As Boolean
    Public IsMoGananciasPerdidasNull As Boolean
    Public IsMoValorLibrosNull As Boolean
    Public IsMoInteresesAcumuladosNull As Boolean
    Public IsMoPrecioMercadoSAFINull As Boolean
    Public IsMoDeterioroNull As Boolean
    Public IsCoCustodioNull As Boolean
    Public IsCoISINNull As Boolean
    Public IsNuSerieNull As Boolean
    Public IsCoTipoMercadoNull As Boolean
    Public IsCoModeloNegocioNull As Boolean
    Public IsCoCuentaModeloNull As Boolean
    Public IsCoCuentaDeterioroNull As Boolean
    Public IsCoCuentaProductoNull As Boolean

    ''' <summary>
    ''' The scan stops at a match or at the first Nothing entry, so the array must hold a Nothing
    ''' after the last catalog item; otherwise the index passes the upper bound and throws. UCase on
    ''' both sides makes the comparison case-insensitive.
    ''' </summary>
    Public Function validaCanalesVenta(ByRef valores() As clsCanalVenta) As Boolean

        Dim i As Short
        Dim encontrado = False
        Do While Not valores(i) Is Nothing And encontrado = False
            If UCase(coCanalVenta) = UCase(valores(i).CoCanalVenta) Then
                encontrado = True
            End If
            i = i + 1
        Loop
        Return encontrado
    End Function

    ''' <summary>
    ''' Uses the same scan. coTipoTitulo is a Short, so UCase turns it into its decimal text: 5
    ''' matches an entry whose code reads "5".
    ''' </summary>
    Public Function validaTipoTitulo(ByRef valores() As clsTipoTitulo) As Boolean

        Dim i As Short
        Dim encontrado = False
        Do While Not valores(i) Is Nothing And encontrado = False
            If UCase(coTipoTitulo) = UCase(valores(i).CoTipoTitulo) Then
                encontrado = True
            End If
            i = i + 1
        Loop
        Return encontrado
    End Function

    ''' <summary>
    ''' An empty idEstandarizacion is accepted without a scan. In VB string comparison Nothing
    ''' equals "", so Nothing is accepted as well.
    ''' </summary>
    Public Function validaEstandarizacion(ByRef valores() As clsEstandarizacion) As Boolean

        Dim i As Short
        Dim encontrado = False

        If idEstandarizacion <> "" Then
            Do While Not valores(i) Is Nothing And encontrado = False
                If UCase(idEstandarizacion) = UCase(valores(i).CoEstandarizacion) Then
                    encontrado = True
                End If
                i = i + 1
            Loop
        Else
            encontrado = True ' Si viene vacío es válido
        End If

        Return encontrado
    End Function

    ''' <summary>
    ''' Follows the same empty-is-valid rule as validaEstandarizacion, applied to coSectorEmisor.
    ''' </summary>
    Public Function validaSectorEmisor(ByRef valores() As clsSectorEmisor) As Boolean

        Dim i As Short
        Dim encontrado = False

        If coSectorEmisor <> "" Then
            Do While Not valores(i) Is Nothing And encontrado = False
                If UCase(coSectorEmisor) = UCase(valores(i).CoSectorEmisor) Then
                    encontrado = True
                End If
                i = i + 1
            Loop
        Else
            encontrado = True ' Si viene vacío es válido
        End If

        Return encontrado
    End Function

    ''' <summary>
    ''' Unlike the array checks, an empty or Nothing CoModeloNegocio fails. The match uses plain =
    ''' without UCase, so case handling follows the project's Option Compare setting.
    ''' </summary>
    Public Function validaModeloNegocio(ByVal pValores As List(Of ModeloNegocio))

        If String.IsNullOrEmpty(CoModeloNegocio) Then
            Return False
        Else
            Return pValores.Any(Function(x) x.CoModeloNegocio = CoModeloNegocio)
        End If

    End Function

    ''' <summary>
    ''' Both coCanalVenta and inRecompras must be non-empty, and the two must match within one list
    ''' entry. A channel and a flag found only in different entries fail.
    ''' </summary>
    Public Function validaCanalVentaXEstadoInversion(ByVal pValores As List(Of CanalVentaXEstadoInversion))

        If String.IsNullOrEmpty(coCanalVenta) Or String.IsNullOrEmpty(inRecompras) Then
            Return False
        Else
            Return pValores.Any(Function(x) x.CoCanalVenta = coCanalVenta And x.InRecompra = inRecompras)
        End If

    End Function

    ''' <summary>
    ''' Checks the rating agency and the rating together. A null-flagged agency, or the code NO
    ''' after trimming and upper-casing, passes. OT passes only when coCalificacion is not blank.
    ''' Any other code must match an agency in valoresSociedades, and then a valoresCalif entry must
    ''' have that agency and the same rating after EliminarEspacios. Example: if the agency is found
    ''' but no rating matches, the result is True And False, which is False.
    ''' </summary>
    Public Function validaCalificadoraRiesgo(ByRef numLinea As Short, ByRef valoresSociedades() As clsSociedadClasificadora, ByRef valoresCalif() As clsCalificacion, ByRef mensajeErr As String) As Boolean

        Dim i, j As Short
        Dim sociedadEncontrada, calificacionEncontrada As Boolean
        sociedadEncontrada = False
        calificacionEncontrada = False

        If Not IsCoCalificadoraRiesgoNull Then
            If Trim(UCase(coCalificadoraRiesgo)) <> "NO" Then
                If Trim(UCase(coCalificadoraRiesgo)) <> "OT" Then ' Es un valor de paquete
                    'Valida que sea una sociedad calificadora válida
                    i = 0
                    ' Once the agency matches, sociedadEncontrada ends this loop after the current
                    ' pass, so the inner rating scan runs at most once. Both arrays need a Nothing
                    ' terminator.
                    Do While Not valoresSociedades(i) Is Nothing And sociedadEncontrada = False
                        If UCase(coCalificadoraRiesgo) = UCase(valoresSociedades(i).CoSociedadClasificadora) Then
                            sociedadEncontrada = True

                            'Si el código de la calificadora es válido valida el de la calificación.
                            j = 0
                            Do While Not valoresCalif(j) Is Nothing And calificacionEncontrada = False
                                ' The agency code is compared ignoring case, as above; ratings are
                                ' compared after EliminarEspacios on both sides.
                                If UCase(coCalificadoraRiesgo) = UCase(valoresCalif(j).CoCalificadora) And EliminarEspacios(coCalificacion) = EliminarEspacios(valoresCalif(j).CoCalificacion) Then
                                    calificacionEncontrada = True
                                End If

                                j = j + 1
                            Loop
                            ' mensajeErr is set whenever the agency matches, even when the rating
                            ' was also found, so callers must check the return value first. The
                            ' message replaces any earlier text rather than adding to it.
                            If Trim(coCalificacion) = "" Then
                                mensajeErr = " - Línea " & numLinea & ": La Calificación es nula y esto no corresponde a la Calificadora (" & coCalificadoraRiesgo & ")."
                            Else
                                mensajeErr = " - Línea " & numLinea & ": El Código de la Calificación (" & coCalificacion & ") no corresponde a la Sociedad Calificadora especificada (" & coCalificadoraRiesgo & ")."
                            End If

                        End If
                        i = i + 1
                    Loop

                    If Not sociedadEncontrada Then
                        mensajeErr = " - Línea " & numLinea & ": El identificador de la Calificadora de Riesgo (" & coCalificadoraRiesgo & ") no es válido."
                    End If
                Else
                    ' For OT, any non-blank rating text is accepted without a catalog check.
                    If Trim(coCalificacion) <> "" Then
                        calificacionEncontrada = True
                        sociedadEncontrada = True
                    Else
                        mensajeErr = " - Línea " & numLinea & ": La Calificación de Riesgo no puede estar vacía si la Calificadora es OTROS (OT)"
                    End If
                End If
            Else
                calificacionEncontrada = True
                sociedadEncontrada = True
            End If
        Else
            calificacionEncontrada = True
            sociedadEncontrada = True
        End If

        Return sociedadEncontrada And calificacionEncontrada

    End Function

    ''' <summary>
    ''' The currency is required and is checked with the same case-insensitive scan up to the
    ''' Nothing terminator.
    ''' </summary>
    Public Function validaMoneda(ByRef valores() As clsMoneda) As Boolean

        Dim i As Short
        Dim encontrado = False
        Do While Not valores(i) Is Nothing And encontrado = False
            If UCase(coMoneda) = UCase(valores(i).CoMoneda) Then
                encontrado = True
            End If
            i = i + 1
        Loop
        Return encontrado
    End Function

    ''' <summary>
    ''' inRecompras is compared with each entry's CoOperacion code.
    ''' </summary>
    Public Function validaIdRecompra(ByRef valores() As clsOperacion) As Boolean

        Dim i As Short
        Dim encontrado = False
        Do While Not valores(i) Is Nothing And encontrado = False
            If UCase(inRecompras) = UCase(valores(i).CoOperacion) Then
                encontrado = True
            End If
            i = i + 1
        Loop
        Return encontrado

    End Function

    ''' <summary>
    ''' A null-flagged periodicity is valid. Otherwise the Short code is compared as text with each
    ''' entry's CoPeriodicidad.
    ''' </summary>
    Public Function validaPeriodicidad(ByRef valores() As clsPeriodicidad) As Boolean
        Dim i As Short
        Dim encontrado = False
        If Not IsCoPeriodicidadNull Then
            Do While Not valores(i) Is Nothing And encontrado = False
                If UCase(coPeriodicidad) = UCase(valores(i).CoPeriodicidad) Then
                    encontrado = True
                End If
                i = i + 1
            Loop
        Else
            encontrado = True ' Si viene vacío es válido
        End If

        Return encontrado

    End Function

    Public Function validaBaseCalculo(ByRef valores() As clsBaseCalculo) As Boolean
        Dim i As Short
        Dim encontrado = False
        If Not IsNuDiasBaseCalculoNull Then
            Do While Not valores(i) Is Nothing And encontrado = False
                ' The values are compared directly, not as upper-cased text.
                If nuDiasBaseCalculo = valores(i).CoBaseCalculo Then
                    encontrado = True
                End If
                i = i + 1
            Loop
        Else
            encontrado = True ' Si viene vacío es válido
        End If

        Return encontrado

    End Function

    ''' <summary>
    ''' The custodian is required and is checked with the same scan as the other code checks.
    ''' </summary>
    Public Function validaCustodio(ByRef valores() As clsCustodio) As Boolean

        Dim i As Short
        Dim encontrado = False
        Do While Not valores(i) Is Nothing And encontrado = False
            If UCase(CoCustodio) = UCase(valores(i).CoCustodio) Then
                encontrado = True
            End If
            i = i + 1
        Loop
        Return encontrado

    End Function

    ''' <summary>
    ''' This check is inverted: it returns True when nmInstrumento is not in the list and False when
    ''' it is. When coCanalVenta is "I", after trimming and in any case, the scan is skipped and the
    ''' result is True. Example: channel "i " with a listed instrument gives True, while any other
    ''' channel with that instrument gives False.
    ''' </summary>
    Public Function validaInstrumentoFicticio(ByRef valores() As clsInstrumentoFicticio) As Boolean

        Dim i As Short
        Dim encontrado = False

        If UCase(Trim(coCanalVenta)) <> "I" Then
            Do While Not valores(i) Is Nothing And encontrado = False
                If UCase(nmInstrumento) = UCase(valores(i).NmInstrumento) Then
                    encontrado = True
                End If
                i = i + 1
            Loop
        End If

        Return Not encontrado

    End Function

End Class
