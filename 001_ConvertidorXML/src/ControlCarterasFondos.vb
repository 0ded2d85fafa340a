Imports System.IO
Imports System.Xml

''' <summary>
''' Validates the portfolio text files of funds, SAFIs and brokers (tab 0) and builds the IC XML
''' from the package tree. Its format checks are shared by the validators of the other tabs.
''' Per-line errors go to ConvertidorTXT.log and package errors to ConvertidorXML.log.
''' </summary>
Module ControlCarterasFondos

    ''' <summary>
    ''' Periodicity of the packages in the open project; 0 while no file has been included.
    ''' </summary>
    Public CoPeriodicidadProyecto As Short

#Region "Validaciones de formato"

    ''' <summary>
    ''' The character at the 1-based position, or "" past either end, so the text parsers can read
    ''' one position beyond the line without failing.
    ''' </summary>
    Public Function carPos(ByVal tira As String, ByVal posicion As Integer) As String
        ' Because `Or` does not short-circuit, both bounds are always tested; position 0 and, for
        ' "AB", position 3 both give "".
        If posicion < 1 Or posicion > Len(tira) Then Return ""
        ' Only reached for 1 to Len(tira), so Mid always returns exactly one character here.
        Return Mid(tira, posicion, 1)
    End Function

    ''' <summary>
    ''' Removes every blank, so that ratings such as "AA +" and "AA+" compare equal.
    ''' </summary>
    Public Function EliminarEspacios(ByVal texto As String) As String
        ' Only the ordinary space character is removed; tabs and other whitespace stay in the
        ' text.
        Return Replace(texto, " ", "")
    End Function

    ''' <summary>
    ''' True for a number written with an exponent, such as 1E5, which IsNumeric and CDec accept.
    ''' Text that is not a number at all is left to the numeric checks.
    ''' </summary>
    Public Function ValidarEsNotacionCientifica(ByVal valor As String) As Boolean
        ' IsNumeric is tested first, so text such as "EUR" that merely contains an E is not
        ' flagged. CompareMethod.Text matches both "E" and "e", so "1e5" gives True while "15"
        ' gives False.
        Return IsNumeric(valor) AndAlso InStr(valor, "E", CompareMethod.Text) > 0
    End Function

    ''' <summary>
    ''' "" when CDec converts valor in the current culture, otherwise the log line for it. CDec
    ''' also reads exponents, which the callers report on their own.
    ''' </summary>
    Public Function ValidarCurrency(ByVal valor As String, ByVal numLinea As Long, ByRef Desc As String) As String
        ' CDec follows the current regional settings, so whether "1.5" or "1,5" is accepted
        ' depends on the machine running the check.
        Try
            ' The converted number is discarded; only whether the conversion succeeds matters.
            Dim numero As Decimal = CDec(valor)
            Return ""
        Catch
        End Try
        ' Any conversion failure ends here, including empty text and values beyond the Decimal
        ' range. The text returned by CultureInfo.ObtenerDiagnosticoRegionalDecimal for the value
        ' is placed before FIN_LINEA.
        Return ENC_LINEA & numLinea & ": El valor (" & valor & ") identificado como " & Desc & " no corresponde a un formato numérico válido." & CultureInfo.ObtenerDiagnosticoRegionalDecimal(valor) & FIN_LINEA
    End Function

    ''' <summary>
    ''' "" when valor is a whole number that fits an Integer, otherwise the log line for it.
    ''' </summary>
    Public Function ValidarEntero(ByVal valor As String, ByVal numLinea As Long, ByRef Desc As String) As String
        ' TryParse uses the current culture with integer style: a sign and surrounding blanks
        ' pass, but "12.0" fails and so does "3000000000", which overflows Integer.
        Dim numero As Integer
        If Integer.TryParse(valor, numero) Then Return ""
        Return ENC_LINEA & numLinea & ": El valor (" & valor & ") identificado como " & Desc & " no corresponde a un número entero válido." & FIN_LINEA
    End Function

    ''' <summary>
    ''' "" when valor is a dd/MM/yyyy date between 1901 and 2100 that CDate reads as the same day
    ''' in the current culture, otherwise the log line for it. Empty text is not a date.
    ''' </summary>
    Public Function ValidarFechaCustom(ByVal valor As String, ByVal numLinea As Long, ByRef Desc As String) As String
        Dim fecha As Date
        ' The exact parse runs on the trimmed text with the invariant culture, so "5/3/2024" and
        ' "05/03/2024" both pass. IsDate and CDate then read the untrimmed text in the current
        ' culture. On a month-first culture, "05/03/2024" becomes a different day and fails, while
        ' a text such as "05/05/2024" still passes.
        If Date.TryParseExact(Trim(valor), {"dd/MM/yyyy", "d/M/yyyy"}, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, fecha) _
            AndAlso fecha.Year > 1900 AndAlso fecha.Year <= 2100 AndAlso IsDate(valor) AndAlso CDate(valor) = fecha Then
            ' The value is accepted only if all five conditions hold.
            Return ""
        End If
        ' The text returned by CultureInfo.ObtenerDiagnosticoRegionalFecha for the value is
        ' appended before FIN_LINEA.
        Return ENC_LINEA & numLinea & ": El valor (" & valor & ") identificado como " & Desc & " no es una fecha válida con el formato dd/MM/yyyy." & CultureInfo.ObtenerDiagnosticoRegionalFecha(valor, "dd/MM/yyyy") & FIN_LINEA
    End Function

#End Region

#Region "Validación del archivo de Carteras"

    ''' <summary>
    ''' Validates every non-blank line of the tab-separated portfolio file at the cut-off date
    ''' feCartera. paquete receives the valid lines under their 0-based number and numLineas the
    ''' count of non-blank lines. Every fault goes to ConvertidorTXT.log; True only when there are
    ''' lines and none has a fault.
    ''' </summary>
    Public Function ValidarArchivo(ByVal ruta As String, ByRef feCartera As Date,
                                   Optional ByRef numLineas As Short = 0,
                                   Optional ByRef paquete As EntidadPaqCartera = Nothing) As Boolean
        ' Starts True and is cleared by any line fault or by a file-level message.
        Dim archivoOK As Boolean = True
        ' Counts non-blank lines from 0. It is both the key under which a line is stored and the
        ' final line count.
        Dim numLinea As Short = 0
        Dim mensajes As String = ""
        Dim cartera As EntidadCartera

        Try
            ' A log that cannot be created is only reported to the user; validation still runs
            ' afterwards.
            ControlBitacora.CrearBitacoraTXTCarteras(ARCH_RESULTADOS_TXT, ruta)
        Catch ex As Exception
            MessageBox.Show("Imposible crear archivo del informe de resultados por privilegios insuficientes " & ex.Message)
        End Try

        ' paquete is always replaced by a new instance, so callers that only need the True/False
        ' result can pass Nothing.
        paquete = New EntidadPaqCartera

        ' OrElse short-circuits, so File.Exists is never asked about a blank path.
        If Trim(ruta) = "" OrElse Not File.Exists(ruta) Then
            mensajes = "El archivo '" & ruta & "' seleccionado no existe."
        ElseIf UCase(Path.GetExtension(ruta)) <> extensionTXT Then
            mensajes = "El archivo seleccionado no es un archivo de Texto."
        Else
            ' Using closes the reader even when parsing or validating a line throws.
            Using lector As New StreamReader(ruta)
                Do While Not lector.EndOfStream
                    Dim linea As String = lector.ReadLine()
                    ' Blank lines are skipped and not counted, as in the other validators.
                    If Trim(linea) <> "" Then
                        ' numLinea is passed ByVal, so ValidarDatos can add 1 for its messages
                        ' without moving this counter.
                        cartera = ValidarDatos(ControlParseCarteras.parseLineaCarteraTexto(linea), feCartera, numLinea, mensajes)
                        ' mensajes is empty before each call, so any text here belongs to this
                        ' line alone.
                        If mensajes = "" Then
                            paquete.setLineaCartera(numLinea, cartera)
                        Else
                            archivoOK = False
                            ControlBitacora.AdjuntarTextoBitacora(ARCH_RESULTADOS_TXT, mensajes)
                            ' Cleared so the next line is judged on its own and these messages are
                            ' not written to the log a second time.
                            mensajes = ""
                        End If
                        ' Faulty lines are counted too. numLinea is a Short, so a file with more
                        ' than 32767 non-blank lines makes this increment throw an
                        ' OverflowException.
                        numLinea = numLinea + 1
                    End If
                Loop
            End Using
            ' A file made only of blank lines reaches this point with a count of 0 and is
            ' rejected.
            If numLinea = 0 Then mensajes = " - No se permite cargar archivos sin líneas."
        End If

        ' Only file-level messages arrive here; line faults were already written and cleared
        ' inside the loop.
        If mensajes <> "" Then
            ControlBitacora.AdjuntarTextoBitacora(ARCH_RESULTADOS_TXT, mensajes)
            archivoOK = False
        End If

        ' Set on every path; it is 0 when the file is missing or has the wrong type.
        numLineas = numLinea
        Return archivoOK
    End Function

    ''' <summary>
    ''' Converts one line to its typed form and appends a log line to mensajes for each fault. An
    ''' empty optional cell sets its null flag, so no element is written for it.
    ''' </summary>
    Private Function ValidarDatos(ByVal texto As EntidadCarteraTexto, ByVal feCartera As Date, ByVal numLinea As Short, ByRef mensajes As String) As EntidadCartera
        ' A new entity is built for each line, so no values carry over from the previous line.
        Dim cartera As New EntidadCartera
        Dim errores As String = ""
        Dim mensajeCalificadora As String = ""
        ' These receive the TryParse results for the two integer cells.
        Dim coTipoTitulo, coPeriodicidad As Short

        ' Messages count lines from 1.
        numLinea = numLinea + 1

        ' Campos obligatorios
        For Each obligatorio As String() In {({texto.feOperacion, "La Fecha de Operación"}), ({texto.coCanalVenta, "El Canal de Venta"}),
                                               ({texto.nuOperacion, "El Número de Operación"}), ({texto.coTipoTitulo, "El Tipo de Título"}),
                                               ({texto.coMoneda, "La Moneda"}), ({texto.inRecompras, "El Indicador de Recompra"}),
                                               ({texto.CoCustodio, "El Custodio"}), ({texto.CoModeloNegocio, "El Modelo de Negocio"})}
            ' Each pair is {value, label}. A missing value adds one message, but the checks below
            ' still run, so a single line can collect several messages.
            If obligatorio(0) = "" Then errores &= ENC_LINEA & numLinea & ": " & obligatorio(1) & " no puede ser nulo." & FIN_LINEA
        Next

        ' Textos
        cartera.coCanalVenta = texto.coCanalVenta
        ' The text cells are copied unchecked; only some of them are judged later against the
        ' configuration catalogues.
        cartera.nuOperacion = texto.nuOperacion
        cartera.nmEmisor = texto.nmEmisor
        cartera.noEmisor = texto.noEmisor
        cartera.nmInstrumento = texto.nmInstrumento
        cartera.noInstrumento = texto.noInstrumento
        cartera.idEstandarizacion = texto.idEstandarizacion
        cartera.coSectorEmisor = texto.coSectorEmisor
        cartera.coCalificadoraRiesgo = texto.coCalificadoraRiesgo
        cartera.coCalificacion = texto.coCalificacion
        cartera.coMoneda = texto.coMoneda
        cartera.inRecompras = texto.inRecompras
        cartera.CoCustodio = texto.CoCustodio
        cartera.CoISIN = texto.CoISIN
        cartera.NuSerie = texto.NuSerie
        cartera.CoTipoMercado = texto.CoTipoMercado
        cartera.CoModeloNegocio = texto.CoModeloNegocio
        cartera.CoCuentaModelo = texto.CoCuentaModelo
        cartera.CoCuentaDeterioro = texto.CoCuentaDeterioro
        cartera.CoCuentaProducto = texto.CoCuentaProducto
        ' An empty cell sets its flag, and GenerarPaqueteXML then writes no element for that
        ' field.
        cartera.IsCoCanalVentaNull = texto.coCanalVenta = ""
        cartera.IsNuOperacionNull = texto.nuOperacion = ""
        cartera.IsNmEmisorNull = texto.nmEmisor = ""
        cartera.IsNoEmisorNull = texto.noEmisor = ""
        cartera.IsNmInstrumentoNull = texto.nmInstrumento = ""
        cartera.IsNoInstrumentoNull = texto.noInstrumento = ""
        cartera.IsIdEstandarizacionNull = texto.idEstandarizacion = ""
        cartera.IsCoSectorEmisorNull = texto.coSectorEmisor = ""
        cartera.IsCoCalificadoraRiesgoNull = texto.coCalificadoraRiesgo = ""
        cartera.IsCoCalificacionNull = texto.coCalificacion = ""
        cartera.IsCoMonedaNull = texto.coMoneda = ""
        cartera.IsInRecomprasNull = texto.inRecompras = ""
        cartera.IsCoCustodioNull = texto.CoCustodio = ""
        cartera.IsCoISINNull = texto.CoISIN = ""
        cartera.IsNuSerieNull = texto.NuSerie = ""
        cartera.IsCoTipoMercadoNull = texto.CoTipoMercado = ""
        cartera.IsCoModeloNegocioNull = texto.CoModeloNegocio = ""
        cartera.IsCoCuentaModeloNull = texto.CoCuentaModelo = ""
        cartera.IsCoCuentaDeterioroNull = texto.CoCuentaDeterioro = ""
        cartera.IsCoCuentaProductoNull = texto.CoCuentaProducto = ""
        ' No column of the file carries these two.
        cartera.IsFePagoInteresNull = True
        cartera.IsNuDiasBaseCalculoNull = True

        ' Fechas
        cartera.IsFeOperacionNull = texto.feOperacion = ""
        ' The date is parsed only when present; a missing value was already reported by the
        ' required-field loop.
        If Not cartera.IsFeOperacionNull Then
            Dim varFecha As String = ValidarFechaCustom(texto.feOperacion, numLinea, "Fecha de Operación")
            If varFecha <> "" Then
                errores &= varFecha
            ElseIf CDate(texto.feOperacion) > feCartera Then
                errores &= ENC_LINEA & numLinea & ": La Fecha de Operación (" & texto.feOperacion & ") no debe ser mayor que la Fecha de la Cartera (" & feCartera.ToString("dd-MM-yyyy") & ")." & FIN_LINEA
            Else
                ' Assigned only when valid; otherwise the field keeps its default, but the line
                ' carries a message and is not stored.
                cartera.feOperacion = CDate(texto.feOperacion)
            End If
        End If
        cartera.IsFeVencimientoNull = texto.feVencimiento = ""
        If Not cartera.IsFeVencimientoNull Then
            Dim varFecha As String = ValidarFechaCustom(texto.feVencimiento, numLinea, "Fecha de Vencimiento")
            ' The maturity date is not compared with the cut-off date.
            If varFecha <> "" Then errores &= varFecha Else cartera.feVencimiento = CDate(texto.feVencimiento)
        End If

        ' Enteros
        cartera.IsCoTipoTituloNull = texto.coTipoTitulo = ""
        If Not cartera.IsCoTipoTituloNull Then
            ' Short.TryParse rejects "3.0" and "70000", which get the "must be a whole number"
            ' message instead of the catalogue check.
            If Short.TryParse(texto.coTipoTitulo, coTipoTitulo) Then
                cartera.coTipoTitulo = coTipoTitulo
                ' validaTipoTitulo reads the coTipoTitulo just assigned, so the assignment must
                ' come first.
                If Not cartera.validaTipoTitulo(tablaTipoTitulo) Then errores &= ENC_LINEA & numLinea & ": El Tipo de Título (" & texto.coTipoTitulo & ") no es válido." & FIN_LINEA
            Else
                errores &= ENC_LINEA & numLinea & ": El Tipo de Título (" & texto.coTipoTitulo & ") debe ser un número entero." & FIN_LINEA
            End If
        End If
        cartera.IsCoPeriodicidadNull = texto.coPeriodicidad = ""
        If Not cartera.IsCoPeriodicidadNull Then
            If Short.TryParse(texto.coPeriodicidad, coPeriodicidad) Then
                cartera.coPeriodicidad = coPeriodicidad
                ' As with the title type, coPeriodicidad must be set before validaPeriodicidad
                ' reads it.
                If Not cartera.validaPeriodicidad(tablaPeriodicidades) Then errores &= ENC_LINEA & numLinea & ": La Periodicidad (" & texto.coPeriodicidad & ") no es válida." & FIN_LINEA
            Else
                errores &= ENC_LINEA & numLinea & ": La Periodicidad (" & texto.coPeriodicidad & ") debe ser un número entero." & FIN_LINEA
            End If
        End If

        ' Montos y porcentajes
        cartera.IsPoTasaNetaNull = Not ValidarMonto(texto.poTasaNeta, "Tasa Neta", DECIMALES_PORCENTAGES, numLinea, cartera.poTasaNeta, errores)
        cartera.IsPoPremioNull = Not ValidarMonto(texto.poPremio, "Premio", DECIMALES_PORCENTAGES, numLinea, cartera.poPremio, errores)
        cartera.IsMoValorFacialNull = Not ValidarMonto(texto.moValorFacial, "Valor Facial", DECIMALES_MONTO, numLinea, cartera.moValorFacial, errores)
        cartera.IsMoCostoAdquisicionNull = Not ValidarMonto(texto.moCostoAdquisicion, "Costo de Adquisición", DECIMALES_MONTO, numLinea, cartera.moCostoAdquisicion, errores)
        cartera.IsMoPrimasDescuentosNull = Not ValidarMonto(texto.moPrimasDescuentos, "Primas o Descuentos", DECIMALES_MONTO, numLinea, cartera.moPrimasDescuentos, errores)
        cartera.IsMoGananciasPerdidasNull = Not ValidarMonto(texto.moGananciasPerdidas, "Ganancias o Pérdidas", DECIMALES_MONTO, numLinea, cartera.moGananciasPerdidas, errores)
        ' The local stays 0 when the cell is empty or faulty, so MoDeterioro is then set to 0.
        Dim moDeterioro As Decimal
        cartera.IsMoDeterioroNull = Not ValidarMonto(texto.MoDeterioro, "Deterioro", DECIMALES_MONTO, numLinea, moDeterioro, errores)
        cartera.MoDeterioro = moDeterioro
        cartera.IsMoValorLibrosNull = Not ValidarMonto(texto.moValorLibros, "Valor en Libros", DECIMALES_MONTO, numLinea, cartera.moValorLibros, errores)
        cartera.IsMoInteresesAcumuladosNull = Not ValidarMonto(texto.moInteresesAcumulados, "Intereses Acumulados", DECIMALES_MONTO, numLinea, cartera.moInteresesAcumulados, errores)
        cartera.IsMoPrecioMercadoSAFINull = Not ValidarMonto(texto.moPrecioMercadoSAFI, "Precio de Mercado", DECIMALES_MONTO, numLinea, cartera.moPrecioMercadoSAFI, errores)

        ' Catálogos de la configuración
        If Not cartera.IsCoCanalVentaNull AndAlso Not cartera.validaCanalesVenta(tablaCanalesVenta) Then
            errores &= ENC_LINEA & numLinea & ": El Canal de Venta (" & texto.coCanalVenta & ") no es válido." & FIN_LINEA
        End If
        If Not cartera.validaInstrumentoFicticio(tablaInstrumentosFict) Then
            errores &= ENC_LINEA & numLinea & ": El Instrumento (" & texto.nmInstrumento & ") es ficticio y no corresponde al Canal de Venta (" & texto.coCanalVenta & ")." & FIN_LINEA
        End If
        If Not cartera.validaEstandarizacion(tablaEstandarizaciones) Then
            errores &= ENC_LINEA & numLinea & ": La Estandarización (" & texto.idEstandarizacion & ") no es válida." & FIN_LINEA
        End If
        If Not cartera.validaSectorEmisor(tablaSectoresEmisor) Then
            errores &= ENC_LINEA & numLinea & ": El Sector del Emisor (" & texto.coSectorEmisor & ") no es válido." & FIN_LINEA
        End If
        ' validaCalificadoraRiesgo writes its own message, line number included, into
        ' mensajeCalificadora; only FIN_LINEA is added here.
        If Not cartera.validaCalificadoraRiesgo(numLinea, tablaSociedadesCalificadoras, tablaCalificaciones, mensajeCalificadora) Then
            errores &= mensajeCalificadora & FIN_LINEA
        End If
        If Not cartera.IsCoMonedaNull AndAlso Not cartera.validaMoneda(tablaMoneda) Then
            errores &= ENC_LINEA & numLinea & ": La Moneda (" & texto.coMoneda & ") no es válida." & FIN_LINEA
        End If
        ' Because of ElseIf, the check against the sales channel runs only when the indicator
        ' itself is valid and both cells are present, so a bad indicator yields just one message.
        If Not cartera.IsInRecomprasNull AndAlso Not cartera.validaIdRecompra(tablaOperaciones) Then
            errores &= ENC_LINEA & numLinea & ": El Indicador de Recompra (" & texto.inRecompras & ") no es válido." & FIN_LINEA
        ElseIf Not cartera.IsInRecomprasNull AndAlso Not cartera.IsCoCanalVentaNull AndAlso Not cartera.validaCanalVentaXEstadoInversion(listaCanalesVentaXEstadosInv) Then
            errores &= ENC_LINEA & numLinea & ": El Indicador de Recompra (" & texto.inRecompras & ") no corresponde al Canal de Venta (" & texto.coCanalVenta & ")." & FIN_LINEA
        End If
        If Not cartera.IsCoCustodioNull AndAlso Not cartera.validaCustodio(tablaCustodios) Then
            errores &= ENC_LINEA & numLinea & ": El Custodio (" & texto.CoCustodio & ") no es válido." & FIN_LINEA
        End If
        If Not cartera.IsCoModeloNegocioNull AndAlso Not cartera.validaModeloNegocio(listaModelosNegocio) Then
            errores &= ENC_LINEA & numLinea & ": El Modelo de Negocio (" & texto.CoModeloNegocio & ") no es válido." & FIN_LINEA
        End If

        ' All messages are appended at once; the caller treats any text as a rejected line.
        mensajes &= errores
        ' The entity is returned even when the line has faults; ValidarArchivo stores it only when
        ' mensajes is empty.
        Return cartera
    End Function

    ''' <summary>
    ''' False for an empty cell. Otherwise it checks the notation, the number and its decimals,
    ''' appends a log line for the first fault, and sets valor when there is none.
    ''' </summary>
    Private Function ValidarMonto(ByVal texto As String, ByVal Desc As String, ByVal decimales As Short, ByVal numLinea As Short, ByRef valor As Decimal, ByRef errores As String) As Boolean
        ' An empty cell returns False without adding a message and leaves valor untouched.
        If texto = "" Then Return False
        ' The conversion result is computed first, but the notation check takes priority. "1E5"
        ' converts, so varMonto is "", yet the line is still rejected for scientific notation.
        Dim varMonto As String = ValidarCurrency(texto, numLinea, Desc)
        If ValidarEsNotacionCientifica(texto) Then
            errores &= ENC_LINEA & numLinea & ": El valor (" & texto & ") identificado como " & Desc & " no debe expresarse en notación científica." & FIN_LINEA
        ElseIf varMonto <> "" Then
            errores &= varMonto
        ElseIf ControlInversionesEmpresas.TieneMasDeNDecimales(CDec(texto), decimales) Then
            errores &= ENC_LINEA & numLinea & ": El valor (" & texto & ") identificado como " & Desc & " no puede tener más de " & decimales & " decimales." & FIN_LINEA
        Else
            ' valor is set only here, after every check has passed.
            valor = CDec(texto)
        End If
        ' Returns True for every non-empty cell, whether it had a fault or not.
        Return True
    End Function

#End Region

#Region "Generación del XML"

    ''' <summary>
    ''' Re-validates the file of every idPaquete node under the root, as iIncluirArchivo lays them
    ''' out, and builds the IC document and its file name. "" means success; otherwise the files
    ''' that failed are named in ConvertidorXML.log.
    ''' </summary>
    Public Function ProcesarArbol(ByRef rutaDestino As String, ByRef nodos As Object, ByRef feCartera As Date,
                                  ByRef finalXML As XmlDocument, ByRef NombreArch As String) As String
        ' Collects a header for each file that fails re-validation; it is the return value.
        Dim detalle As String = ""
        ' Replaced for each package, so the header and file name use the periodicity of the last
        ' package processed.
        Dim periodicidad As Short = CoPeriodicidadProyecto

        ' nodos is late-bound: Count and nodos(0) are resolved at run time, and nodos(0) is taken
        ' as the project root.
        If nodos.Count = 0 Then Return "No ha sido creado ningún proyecto."

        Dim carterasXML As New XmlDocument
        carterasXML.AppendChild(carterasXML.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
        Dim nodoRaiz As XmlNode = carterasXML.CreateElement("INFORMACIONCARTERAS")

        ' The log is created before the loop so each failed file can be appended to it.
        ControlBitacora.CrearBitacoraXMLCarteras(ARCH_RESULTADOS_XML, "Todos los archivos del proyecto")

        For Each nodo As TreeNode In nodos(0).Nodes
            ' Any child whose name contains idNodoPaquete is treated as a package node.
            If InStr(nodo.Name, idNodoPaquete) > 0 Then
                ' Name is idPaquete_<paquete>_<regulado>; children are Path, Lineas, Paq, VerAbs and,
                ' for Puesto and SAFI, ReqCap.
                Dim coPaquete As Short = CShort(Split(nodo.Name, "_")(1))
                ' Element 2 stops at the next underscore, so a name such as idPaquete_3_AB_C gives
                ' "AB".
                Dim coRegulado As String = Split(nodo.Name, "_")(2)
                ' Removes Len(DescNODORUTA) characters from the first child's text, leaving the
                ' path; this holds only while DescNODORUTA matches the "Ubicación: " label in
                ' length.
                Dim ruta As String = Mid(nodo.Nodes(0).Text, Len(DescNODORUTA) + 1)
                Dim paquete As EntidadPaqCartera = Nothing
                ' The package's own periodicity is looked up on every pass through the loop.
                periodicidad = getPeriodicidadXPaqueteCartera(coPaquete)

                ' The file is read again now, so any changes made after it was included are
                ' checked. The literal 0 only fills the ByRef line count, which is discarded.
                If ValidarArchivo(ruta, feCartera, 0, paquete) Then
                    ' Each file that passes produces one REGULADO element.
                    Dim nodoReg As XmlNode = ControlPosicionesAbiertas.GenerarReguladoXML(coRegulado, getRolRegulado(coRegulado), carterasXML)
                    ' Child 3 is the risk-value node; its label prefix is removed in the same way
                    ' as the path.
                    AgregarCampo(nodoReg, "MO_VALOR_RIESGO", Mid(nodo.Nodes(3).Text, Len(DescNODO_VER) + 1))
                    ' A fifth child exists only for Puesto and SAFI, so other roles get no
                    ' capital-requirement element.
                    If nodo.Nodes.Count > 4 Then AgregarCampo(nodoReg, "MO_REQUERIMIENTO_CAPITAL", Mid(nodo.Nodes(4).Text, Len(DescNODO_REQCAPITAL) + 1))
                    ' Each REGULADO holds exactly one PAQUETE, built from the validated lines.
                    nodoReg.AppendChild(GenerarPaqueteXML(coPaquete, paquete, carterasXML))
                    nodoRaiz.AppendChild(nodoReg)
                Else
                    detalle = detalle & vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf & " Errores en el archivo de Carteras " & ruta & vbCrLf
                    ControlBitacora.AdjuntarTextoBitacora(ARCH_RESULTADOS_XML, detalle)
                End If
            End If
        Next

        ' The header is built last but prepended, so it comes first under the root.
        nodoRaiz.PrependChild(ControlPosicionesAbiertas.GenerarEncabezadoXML(CoParticipante, CoRolParticipante, periodicidad, feCartera, carterasXML))
        carterasXML.AppendChild(nodoRaiz)

        ' Ensures the separator, so the file name is appended to the folder rather than to the
        ' folder's name.
        If Mid(rutaDestino, Len(rutaDestino)) <> "\" Then rutaDestino = rutaDestino & "\"
        ' The date appears as day of year and year; the 32nd day of a year gives "_32_" before the
        ' year.
        NombreArch = rutaDestino & TIPOINFOCARTERAS & "_" & CoParticipante & "_" & CoRolParticipante & "_" & periodicidad & "_" & feCartera.DayOfYear & "_" & feCartera.Year & ".xml"
        ' finalXML is set even when some files failed, so callers must check the returned text.
        finalXML = carterasXML

        Return detalle
    End Function

    ''' <summary>
    ''' PAQUETE with its code and one LINEA_CARTERA per line, each holding the fields whose null
    ''' flag is clear, in the column order of the file.
    ''' </summary>
    Private Function GenerarPaqueteXML(ByVal coPaquete As Short, ByVal paquete As EntidadPaqCartera, ByVal documento As XmlDocument) As XmlNode
        Dim nodoPaq As XmlNode = documento.CreateElement("PAQUETE")
        ' The Short is converted to its decimal text by implicit conversion.
        AgregarCampo(nodoPaq, "CO_PAQUETE", coPaquete)
        For Each c As EntidadCartera In paquete.Lineas
            Dim nodoLinea As XmlNode = documento.CreateElement("LINEA_CARTERA")
            ' Always formatted as yyyy-MM-dd. When the flag is set, the formatted default date is
            ' built but never written.
            AgregarCampo(nodoLinea, "FE_OPERACION", c.feOperacion.ToString("yyyy-MM-dd"), c.IsFeOperacionNull)
            AgregarCampo(nodoLinea, "CO_CANAL_VENTA", c.coCanalVenta, c.IsCoCanalVentaNull)
            AgregarCampo(nodoLinea, "NU_OPERACION", c.nuOperacion, c.IsNuOperacionNull)
            ' Short values are converted implicitly to text; when the flag is set, the element is
            ' skipped.
            AgregarCampo(nodoLinea, "CO_TIPO_TITULO", c.coTipoTitulo, c.IsCoTipoTituloNull)
            AgregarCampo(nodoLinea, "NM_EMISOR", c.nmEmisor, c.IsNmEmisorNull)
            AgregarCampo(nodoLinea, "NO_EMISOR", c.noEmisor, c.IsNoEmisorNull)
            AgregarCampo(nodoLinea, "NM_INSTRUMENTO", c.nmInstrumento, c.IsNmInstrumentoNull)
            AgregarCampo(nodoLinea, "NO_INSTRUMENTO", c.noInstrumento, c.IsNoInstrumentoNull)
            AgregarCampo(nodoLinea, "ID_ESTANDARIZACION", c.idEstandarizacion, c.IsIdEstandarizacionNull)
            AgregarCampo(nodoLinea, "CO_SECTOR_EMISOR", c.coSectorEmisor, c.IsCoSectorEmisorNull)
            AgregarCampo(nodoLinea, "CO_CALIFICADORA_RIESGO", c.coCalificadoraRiesgo, c.IsCoCalificadoraRiesgoNull)
            AgregarCampo(nodoLinea, "CO_CALIFICACION", c.coCalificacion, c.IsCoCalificacionNull)
            AgregarCampo(nodoLinea, "CO_MONEDA", c.coMoneda, c.IsCoMonedaNull)
            AgregarCampo(nodoLinea, "IN_RECOMPRAS", c.inRecompras, c.IsInRecomprasNull)
            AgregarCampo(nodoLinea, "FE_VENCIMIENTO", c.feVencimiento.ToString("yyyy-MM-dd"), c.IsFeVencimientoNull)
            AgregarCampo(nodoLinea, "CO_PERIODICIDAD", c.coPeriodicidad, c.IsCoPeriodicidadNull)
            ' XmlConvert writes the invariant form with a dot and no grouping, so 1234.5 becomes
            ' "1234.5" on any machine.
            AgregarCampo(nodoLinea, "PO_TASA_NETA", XmlConvert.ToString(c.poTasaNeta), c.IsPoTasaNetaNull)
            AgregarCampo(nodoLinea, "PO_PREMIO", XmlConvert.ToString(c.poPremio), c.IsPoPremioNull)
            AgregarCampo(nodoLinea, "MO_VALOR_FACIAL", XmlConvert.ToString(c.moValorFacial), c.IsMoValorFacialNull)
            AgregarCampo(nodoLinea, "MO_COSTO_ADQUISICION", XmlConvert.ToString(c.moCostoAdquisicion), c.IsMoCostoAdquisicionNull)
            AgregarCampo(nodoLinea, "MO_PRIMAS_DESCUENTOS", XmlConvert.ToString(c.moPrimasDescuentos), c.IsMoPrimasDescuentosNull)
            AgregarCampo(nodoLinea, "MO_GANANCIAS_PERDIDAS", XmlConvert.ToString(c.moGananciasPerdidas), c.IsMoGananciasPerdidasNull)
            ' The implicit conversion uses the current culture, and commas are then turned into
            ' dots; on a comma-decimal culture "12,5" becomes "12.5".
            AgregarCampo(nodoLinea, "MO_DETERIORO", Replace(c.MoDeterioro, ",", "."), c.IsMoDeterioroNull)
            AgregarCampo(nodoLinea, "MO_VALOR_LIBROS", XmlConvert.ToString(c.moValorLibros), c.IsMoValorLibrosNull)
            AgregarCampo(nodoLinea, "MO_INTERESES_ACUMULADOS", XmlConvert.ToString(c.moInteresesAcumulados), c.IsMoInteresesAcumuladosNull)
            AgregarCampo(nodoLinea, "MO_PRECIO_MERCADO_SAFI", XmlConvert.ToString(c.moPrecioMercadoSAFI), c.IsMoPrecioMercadoSAFINull)
            AgregarCampo(nodoLinea, "CO_CUSTODIO", c.CoCustodio, c.IsCoCustodioNull)
            AgregarCampo(nodoLinea, "CO_ISIN", c.CoISIN, c.IsCoISINNull)
            AgregarCampo(nodoLinea, "NU_SERIE", c.NuSerie, c.IsNuSerieNull)
            AgregarCampo(nodoLinea, "CO_TIPO_MERCADO", c.CoTipoMercado, c.IsCoTipoMercadoNull)
            AgregarCampo(nodoLinea, "CO_MODELO_NEGOCIO", c.CoModeloNegocio, c.IsCoModeloNegocioNull)
            AgregarCampo(nodoLinea, "CO_CUENTA_MODELO", c.CoCuentaModelo, c.IsCoCuentaModeloNull)
            AgregarCampo(nodoLinea, "CO_CUENTA_DETERIORO", c.CoCuentaDeterioro, c.IsCoCuentaDeterioroNull)
            AgregarCampo(nodoLinea, "CO_CUENTA_PRODUCTO", c.CoCuentaProducto, c.IsCoCuentaProductoNull)
            ' Lines are written in the order Lineas yields them.
            nodoPaq.AppendChild(nodoLinea)
        Next
        Return nodoPaq
    End Function

    ''' <summary>
    ''' A set esNulo means the element is absent rather than empty; the new element is created
    ''' through OwnerDocument so it belongs to the same document.
    ''' </summary>
    Private Sub AgregarCampo(ByVal nodo As XmlNode, ByVal nombre As String, ByVal valor As String, Optional ByVal esNulo As Boolean = False)
        If esNulo Then Exit Sub
        Dim campo As XmlNode = nodo.OwnerDocument.CreateElement(nombre)
        ' InnerText escapes characters such as & and < in the value.
        campo.InnerText = valor
        nodo.AppendChild(campo)
    End Sub

    ''' <summary>
    ''' Summary of a generated IC document for ConvertidorXML.log.
    ''' </summary>
    Public Function GenerarReporteXMLCarteras(ByRef carteraXML As XmlDocument, ByRef nombre As String) As String
        Dim regulados As String = ""
        Dim numRegulados As Short = 0

        ' Only direct REGULADO children of the root are counted, one for each file that passed.
        ' SelectSingleNode returns Nothing when a child is absent, and reading InnerText then
        ' throws.
        For Each nodo As XmlNode In carteraXML.DocumentElement.SelectNodes("REGULADO")
            numRegulados = numRegulados + 1
            regulados = regulados & " - Regulado o Producto: " & nodo.SelectSingleNode("CO_REGULADO").InnerText & vbCrLf
            ' Only the first PAQUETE under the regulado is reported.
            regulados = regulados & "   Código de Paquete: " & nodo.SelectSingleNode("PAQUETE/CO_PAQUETE").InnerText & vbCrLf
            ' Counts the LINEA_CARTERA elements of every PAQUETE under this regulado.
            regulados = regulados & "   Número de operaciones de cartera presentes: " & nodo.SelectNodes("PAQUETE/LINEA_CARTERA").Count & vbCrLf & vbCrLf
        Next

        ' Blank lines separate the summary header from the per-regulado blocks.
        Return "Archivo: " & nombre & vbCrLf & vbCrLf & "Número de carteras exportadas: " & numRegulados & vbCrLf & vbCrLf & regulados
    End Function

#End Region

#Region "Chequeo inicial"

    ''' <summary>
    ''' Start-up check of the Conf files, before any table is loaded. "" when all is in order,
    ''' otherwise one line per problem. inicializadoManualmente is True when only the personalised
    ''' Regulados.config is missing or broken, which the user can replace with a new file.
    ''' </summary>
    Public Function ChequeoInicial(ByRef inicializadoManualmente As Boolean) As String
        ' DirectoryPath has no trailing separator, so the RUTA_ constants must begin with one.
        Dim carpeta As String = My.Application.Info.DirectoryPath
        Dim errores As String = ""

        inicializadoManualmente = False
        ' Both base files are checked before returning, so every missing one is listed.
        For Each archivo As String In {RUTA_CONF, RUTA_ESQUEMA_REGULADOS_CONF}
            If Not File.Exists(carpeta & archivo) Then errores = errores & "No se encontró el archivo " & carpeta & archivo & vbCrLf
        Next
        ' A missing base file returns early with inicializadoManualmente left False.
        If errores <> "" Then Return errores

        ' The schema check runs only when the personalised file exists.
        If Not File.Exists(carpeta & RUTA_REGULADOS) Then
            errores = "No se encontró el archivo de configuración personalizado " & carpeta & RUTA_REGULADOS & vbCrLf
        ElseIf Not validarDocumentoContraEsquema(carpeta & RUTA_REGULADOS, carpeta & RUTA_ESQUEMA_REGULADOS_CONF) Then
            errores = "El archivo de configuración personalizado " & carpeta & RUTA_REGULADOS & " no cumple con el esquema " & RUTA_ESQUEMA_REGULADOS_CONF & vbCrLf
        End If
        ' True for either problem with the personalised file: missing or failing the schema.
        inicializadoManualmente = errores <> ""

        Return errores
    End Function

#End Region

End Module
