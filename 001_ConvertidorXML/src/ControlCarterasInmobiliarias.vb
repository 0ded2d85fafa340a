' Validates each fund package's three text files (properties, tenants and delinquency) and builds
' one XML document from the packages that pass. ProcesarArbolCarterasIM reads each package's file
' paths from tree-node text and calls the three ValidarArchivo functions. Each one parses lines
' through ControlParseInmobiliarios, gathers errors in a shared ByRef message string, logs them to
' ConvertidorTXT.log, keeps clean lines in a package object and finally checks that package
' against the fund's configured catalog. Packages that pass become REGULADO and PAQUETE nodes
' through ProcesarPaqCarterasIM2XML. Failures are summarised in ConvertidorXML.log and in the
' returned text, and GenerarReporteXML counts what the finished document holds.
Imports System.IO
Imports System.Xml

''' <summary>
''' Members are shared module members. The validators report data problems by appending text to a
''' ByRef String, so callers judge success from that text or from a Boolean result.
''' </summary>
Module ControlCarterasInmobiliarias
#Region "Declaraciones"
    Public CoPeriodicidadProyectoIM As Short
    Public NuPeriodoProyectoIM As Short
    Public NuAnoProyectoIM As Short
#End Region

#Region "Métodos de Apoyo"
    ''' <summary>
    ''' Returns True only when the path exists, has a .TXT extension, holds at least one non-blank
    ''' line, every line passes the field checks, and the package matches the fund's tenant catalog
    ''' for CoReg. If extra columns were seen, the user must also answer Yes. cantLineas receives
    ''' the number of non-blank lines read, whether they passed or not. paquete is replaced by a new
    ''' package once the file is opened, and lines with errors are left out of it.
    ''' </summary>
    Public Function ValidarArchivoInquilinos(ByRef CoReg As String, ByVal ruta As String, _
                                             Optional ByRef cantLineas As Short = 0, _
                                             Optional ByRef paquete As EntidadPaqInquilinos = Nothing) As Boolean

        ' Zero-based count of non-blank lines. Each helper below takes it ByVal and adds one to
        ' its own copy, so messages and the entity's numLinea are one-based, while
        ' setInquilinoPaquete receives the zero-based value.
        Dim numLinea As Short
        Dim rl As String
        ' Holds error text for the current line only. It is logged and cleared after each line, so
        ' once the loop ends it is empty and the structure check starts from nothing.
        Dim mensajes As String = ""
        Dim ok As Boolean = True
        Dim msg As String
        Dim lineaEnTexto As EntidadInquilinoTexto
        Dim lineaEnTipo As EntidadInquilino

        numLinea = 0
        'Modificado para agregar la Bitácora
        ControlBitacora.CrearBitacoraInmobiliariaTXT("\ConvertidorTXT.log", ruta, False)

        ' The log for this path is set up just before this test, so even a missing or non-text
        ' file gets its message written there. ValidarArchivoInmuebles passes True as the last
        ' argument where this passes False.
        If File.Exists(ruta) Then
            ' UCase makes the extension test case-insensitive, so .txt and .Txt are both accepted.
            ' Any other extension is rejected without opening the file.
            If UCase(Path.GetExtension(ruta)) = ".TXT" Then
                ' A StreamReader opened from a path detects a byte-order mark and otherwise reads
                ' UTF-8.
                Dim sr As StreamReader = New StreamReader(ruta)
                paquete = New EntidadPaqInquilinos
                ' The extra-column flag and its text are kept apart from mensajes, so extra
                ' columns never fail a line on their own. The flag is combined with Or, not
                ' OrElse, so the check runs on every line and adds a warning for each affected
                ' line even after the flag is set. The warning text reaches the log only if the
                ' user declines at the dialog below.
                Dim conAdvertenciaColumnasInnecesarias As Boolean = False
                Dim mensajesAdvertencia As String = String.Empty
                ' The whole file is read even after errors, so every bad line is logged in one
                ' pass.
                Do While Not sr.EndOfStream
                    'se recorren las líneas del archivo
                    rl = sr.ReadLine
                    ' Blank and whitespace-only lines are skipped without advancing numLinea, so
                    ' reported numbers count only non-blank lines. For example, with an empty
                    ' second physical line, the third physical line is reported as Línea 2.
                    If Trim(rl) <> "" Then
                        ' Splits the raw line into text fields using the layout that carries a
                        ' justification column. Every check that follows reads either this text
                        ' entity or the typed one built from it.
                        lineaEnTexto = ControlParseInmobiliarios.parseLineaInquilinoTextoconJustificacion(rl)
                        ' Runs first because it builds the typed entity that the digit and range
                        ' checks read. A field that fails here keeps the entity's default value,
                        ' and those later checks then see that default.
                        lineaEnTipo = ValidarDatosInquilinos(lineaEnTexto, numLinea, mensajes)
                        'Cambiado para el manejo de columnas innecesarias
                        conAdvertenciaColumnasInnecesarias = conAdvertenciaColumnasInnecesarias Or ValidarColumnasInnecesariasEnInquilino(lineaEnTexto, mensajesAdvertencia, numLinea)
                        validarDigitosInquilinos(lineaEnTipo, numLinea, mensajes)
                        ValidarDatosInquilinosAdicionalConJustificacion(lineaEnTipo, numLinea, mensajes)
                        ' Reads the text entity, so exponent forms are caught as written in the
                        ' file rather than after conversion.
                        verificarEsNotacionCientificaInquilino(lineaEnTexto, numLinea, mensajes)

                        ' mensajes is empty at the start of each line, so this test asks whether
                        ' this line alone produced errors. Failed lines never enter the package.
                        If mensajes = "" Then
                            ' setInquilinoPaquete may itself append to mensajes, which is why the
                            ' error test below comes after the insertion.
                            paquete.setInquilinoPaquete(numLinea, lineaEnTipo, mensajes)
                        End If

                        ' Advanced after the insertion so the package receives the zero-based
                        ' index of this line.
                        numLinea = numLinea + 1

                        ' Each failing line is logged at once and the buffer is cleared, so one
                        ' bad line makes the file fail while every other line is still checked and
                        ' reported.
                        If mensajes <> "" Then
                            ok = False
                            'Escribe los errores en el archivo de bitácora
                            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
                            mensajes = ""
                        End If
                    End If
                Loop
                ' The reader is closed before the structure check and the dialog, which work only
                ' on the in-memory package.
                sr.Close()

                ' A file with no non-blank lines fails here. Otherwise the catalog comparison runs
                ' only when every line passed, because a partial package would add missing-tenant
                ' messages for lines that were merely rejected.
                If numLinea = 0 Then
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", " - No se permite cargar archivos sin líneas.")
                    ok = False
                Else
                    If ok Then
                        ValidarEstructuraInquilinos(CoReg, paquete, mensajes)
                    End If
                End If
                ' At this point mensajes can hold only the structure check's output, because
                ' per-line text was cleared inside the loop.
                If mensajes <> "" Then
                    ok = False
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
                End If

                ' The question is asked only for an otherwise valid file. Yes keeps ok True and
                ' the package as built.
                If ok AndAlso conAdvertenciaColumnasInnecesarias Then
                    Dim dr As DialogResult = MessageBox.Show( _
                                    String.Format("Se advierte que alguna línea en el archivo '{0}' tiene valores adicionales a los datos sobre el inquilino.  ¿Desea omitir estos valores?.", Path.GetFileName(ruta)), _
                                    "Advertencia en datos de inquilinos", _
                                    MessageBoxButtons.YesNo, _
                                    MessageBoxIcon.Exclamation)
                    ' Declining makes the file fail even though no line had an error, and the
                    ' collected per-line warnings become the logged reason.
                    If dr = DialogResult.No Then
                        ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajesAdvertencia)
                        ok = False
                    End If

                End If

            Else
                ' The wrong-extension and missing-file cases are logged and fail without reading,
                ' leaving numLinea at zero.
                msg = "El archivo seleccionado no es un archivo de Texto."
                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", msg)
                ok = False
            End If
        Else
            ' The full path goes into the message so the log shows exactly which file was missing.
            msg = "El archivo " & ruta & " seleccionado no existe."
            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", msg)
            ok = False
        End If
        ' Assigned on every path, so a missing or non-text file reports zero lines.
        cantLineas = numLinea
        Return ok
    End Function

    ''' <summary>
    ''' Checks the raw text of rent and area for exponent notation through
    ''' ValidarEsNotacionCientifica. Comparing a String with Nothing in Visual Basic treats Nothing
    ''' as an empty string, so empty fields are skipped here; ValidarDatosInquilinos already reports
    ''' them as null.
    ''' </summary>
    Private Sub verificarEsNotacionCientificaInquilino(ByRef inquilino As EntidadInquilinoTexto, ByVal numLinea As Short, ByRef mensajes As String)
        ' This is a local one-based number; the caller's counter is untouched because the
        ' parameter is ByVal.
        numLinea = numLinea + 1
        If inquilino.renta <> Nothing Then
            If ValidarEsNotacionCientifica(inquilino.renta.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Renta(" & inquilino.renta & ") está expresado en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If
        If inquilino.area <> Nothing Then
            If ValidarEsNotacionCientifica(inquilino.area.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Área Arrendada (" & inquilino.area & ") está expresada en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If

    End Sub


    ''' <summary>
    ''' Same exponent check for the three delinquency amounts, again on the text as read and
    ''' skipping empty fields.
    ''' </summary>
    Private Sub verificarEsNotacionCientificaMorosidad(ByRef moroso As EntidadMorosoTexto, ByVal numLinea As Short, ByRef mensajes As String)

        numLinea = numLinea + 1
        If moroso.moCuentaCobrar <> Nothing Then
            If ValidarEsNotacionCientifica(moroso.moCuentaCobrar.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El monto de Cuentas por Cobrar (" & moroso.moCuentaCobrar & ") está expresado en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If
        If moroso.moEstimacionIncobrable <> Nothing Then
            If ValidarEsNotacionCientifica(moroso.moEstimacionIncobrable.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El monto de Estimación por Incobrables (" & moroso.moEstimacionIncobrable & ") está expresada en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If
        If moroso.moSaldoCuentaOrden <> Nothing Then
            If ValidarEsNotacionCientifica(moroso.moSaldoCuentaOrden.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El monto de Cuentas de Orden (" & moroso.moSaldoCuentaOrden & ") está expresada en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If

    End Sub


    ''' <summary>
    ''' Rejects more than two digits after the first occurrence of the value
    ''' CultureInfo.GetEntry(LOCALE_SDECIMAL) returns. It reads the typed entity, so the text checked is that
    ''' entity's value converted back to String, not the original line.
    ''' </summary>
    Private Sub validarDigitosInquilinos(ByRef inquilino As EntidadInquilino, ByVal numLinea As Short, ByRef mensajes As String)

        numLinea = numLinea + 1
        'Validar otros dígitos;
        Dim rentaTemp As String = inquilino.renta
        Dim areaTemp As String = inquilino.area
        Dim sepDecTemp As String
        Dim pos As Short
        Dim porcionTemp As String
        ' The separator is looked up once per call through the CultureInfo helper with
        ' LOCALE_SDECIMAL and serves both fields.
        sepDecTemp = CultureInfo.GetEntry(LOCALE_SDECIMAL)
        ' InStr is one-based and returns 0 when the separator is absent, so whole numbers skip the
        ' digit test.
        pos = InStr(1, rentaTemp, sepDecTemp, CompareMethod.Text)
        If pos > 0 Then
            ' Right keeps the Len minus pos characters after the separator. With '.' as separator,
            ' '1500.125' gives pos 5 and keeps '125', three characters, which are then compared
            ' with DECIMALES_MONTO.
            porcionTemp = Right(rentaTemp, Len(rentaTemp) - pos)
            If Len(porcionTemp) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Renta no puede tener más de " & DECIMALES_MONTO & " decimales." + vbCrLf & vbCrLf
            End If
        End If

        pos = InStr(1, areaTemp, sepDecTemp, CompareMethod.Text)
        If pos > 0 Then
            porcionTemp = Right(areaTemp, Len(areaTemp) - pos)
            If Len(porcionTemp) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Area Arrendada no puede tener más de " & DECIMALES_MONTO & " decimales." + vbCrLf & vbCrLf
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the same decimal-count rule to the receivable, the uncollectible estimate and the
    ''' memorandum balance. The search runs on each field's ToString, while Right runs on the Temp
    ''' copy taken from the same typed value.
    ''' </summary>
    Private Sub validarDigitosMorosidad(ByRef moroso As EntidadMoroso, ByVal numLinea As Short, ByRef mensajes As String)

        numLinea = numLinea + 1
        'Validar 2 dígitos decimales
        Dim moCuentaCobrarTemp As String = moroso.moCuentaCobrar
        Dim moEstimacionIncobrableTemp As String = moroso.moEstimacionIncobrable
        Dim moSaldoCuentaOrdenTemp As String = moroso.moSaldoCuentaOrden
        Dim sepDecTemp As String
        Dim pos As Short
        Dim porcionTemp As String

        sepDecTemp = CultureInfo.GetEntry(LOCALE_SDECIMAL)
        pos = InStr(1, moroso.moCuentaCobrar.ToString, sepDecTemp, CompareMethod.Text)
        If pos > 0 Then
            porcionTemp = Right(moCuentaCobrarTemp, Len(moCuentaCobrarTemp) - pos)
            If Len(porcionTemp) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El monto de Cuentas por Cobrar no puede tener más de " & DECIMALES_MONTO & " decimales." + vbCrLf & vbCrLf
            End If
        End If
        pos = InStr(1, moroso.moEstimacionIncobrable.ToString, sepDecTemp, CompareMethod.Text)
        If pos > 0 Then
            porcionTemp = Right(moEstimacionIncobrableTemp, Len(moEstimacionIncobrableTemp) - pos)
            If Len(porcionTemp) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El monto de Estimación por Incobrables no puede tener más de " & DECIMALES_MONTO & " decimales." + vbCrLf & vbCrLf
            End If
        End If
        pos = InStr(1, moroso.moSaldoCuentaOrden.ToString, sepDecTemp, CompareMethod.Text)
        If pos > 0 Then
            porcionTemp = Right(moSaldoCuentaOrdenTemp, Len(moSaldoCuentaOrdenTemp) - pos)
            If Len(porcionTemp) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El monto de Saldo de Cuentas de Orden no puede tener más de " & DECIMALES_MONTO & " decimales." + vbCrLf & vbCrLf
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the seven amount fields of a property line against DECIMALES_MONTO, each read from
    ''' the typed entity as text; occupancy is not part of this check. Messages end with vbNewLine,
    ''' which is the same carriage-return line-feed pair that vbCrLf gives.
    ''' </summary>
    Private Sub validarDigitosInmuebles(ByRef inmueble As EntidadInmueble, ByVal numLinea As Short, ByRef mensajes As String)

        Dim montoFinanciamiento As String
        Dim montoMejorasCapitalizadas As String
        Dim estimacionValuacion As String
        Dim valorLibros As String
        Dim valAdquisicion As String
        Dim montoAmpliacionesCapitalizadas As String
        Dim montoDeterioro As String
        Dim seDec As String
        Dim p As Short
        Dim rto As String

        numLinea = numLinea + 1

        montoFinanciamiento = inmueble.financiamiento
        montoMejorasCapitalizadas = inmueble.mejoras
        estimacionValuacion = inmueble.plusvalia
        valorLibros = inmueble.libros
        valAdquisicion = inmueble.costo
        montoAmpliacionesCapitalizadas = inmueble.ampliaciones
        montoDeterioro = inmueble.deterioro
        seDec = CultureInfo.GetEntry(LOCALE_SDECIMAL)
        p = InStr(1, montoFinanciamiento, seDec, CompareMethod.Text)

        If p > 0 Then
            rto = Right(montoFinanciamiento, Len(montoFinanciamiento) - p)
            If Len(rto) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Financiamiento no puede tener más de " & DECIMALES_MONTO & " decimales." & vbNewLine & vbNewLine
            End If
        End If

        p = InStr(1, montoMejorasCapitalizadas, seDec, CompareMethod.Text)

        If p > 0 Then
            rto = Right(montoMejorasCapitalizadas, Len(montoMejorasCapitalizadas) - p)
            If Len(rto) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Mejoras capitalizadas no puede tener más de " & DECIMALES_MONTO & " decimales." & vbNewLine & vbNewLine
            End If
        End If

        p = InStr(1, estimacionValuacion, seDec, CompareMethod.Text)

        If p > 0 Then
            rto = Right(estimacionValuacion, Len(estimacionValuacion) - p)
            If Len(rto) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Estimación por valuación a valor razonable no puede tener más de " & DECIMALES_MONTO & " decimales." & vbNewLine & vbNewLine
            End If
        End If

        p = InStr(1, valorLibros, seDec, CompareMethod.Text)

        If p > 0 Then
            rto = Right(valorLibros, Len(valorLibros) - p)
            If Len(rto) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Valor en Libros no puede tener más de " & DECIMALES_MONTO & " decimales." & vbNewLine & vbNewLine
            End If
        End If

        p = InStr(1, valAdquisicion, seDec, CompareMethod.Text)

        If p > 0 Then
            rto = Right(valAdquisicion, Len(valAdquisicion) - p)
            If Len(rto) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Valor de adquisición de inversión en propiedades no puede tener más de " & DECIMALES_MONTO & " decimales." & vbNewLine & vbNewLine
            End If
        End If

        p = InStr(1, montoAmpliacionesCapitalizadas, seDec, CompareMethod.Text)

        If p > 0 Then
            rto = Right(montoAmpliacionesCapitalizadas, Len(montoAmpliacionesCapitalizadas) - p)
            If Len(rto) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Ampliaciones capitalizadas no puede tener más de " & DECIMALES_MONTO & " decimales." & vbNewLine & vbNewLine
            End If
        End If

        p = InStr(1, montoDeterioro, seDec, CompareMethod.Text)

        If p > 0 Then
            rto = Right(montoDeterioro, Len(montoDeterioro) - p)
            If Len(rto) > DECIMALES_MONTO Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Deterioro de activos no puede tener más de " & DECIMALES_MONTO & " decimales." & vbNewLine & vbNewLine
            End If
        End If

    End Sub

    ''' <summary>
    ''' When no end date is given, returns whether valor is on or after fechaInicio. With an end
    ''' date, valor must also be on or before it, so both ends are inclusive. The return type is
    ''' undeclared, so the result comes back as an Object that ValidarArchivoInmuebles converts to
    ''' Boolean in its If test.
    ''' </summary>
    Private Function fechaEnRango(valor As Date, fechaInicio As Date, Optional fechaFinal As DateTime? = Nothing)
        If fechaFinal Is Nothing Then
            Return valor >= fechaInicio
        Else
            Return If(valor < fechaInicio, False, If(fechaFinal Is Nothing, Nothing, valor <= fechaFinal))
        End If
    End Function

    ''' <summary>
    ''' Validates a delinquency file line by line in the same way as the tenants file, logging to
    ''' ConvertidorTXT.log. Once every line passes, each tenant and property must belong to the
    ''' fund (ValidarEstructuraMorosidad). It does not look for extra columns.
    ''' </summary>
    Friend Function ValidarArchivoMorosidad(ByVal fechaCortePeriodoAValidar As Date, ByRef CoReg As String, ByVal ruta As String, _
                                            Optional ByRef cantLineas As Short = 0, _
                                            Optional ByRef paquete As EntidadPaqMorosidad = Nothing) As Boolean
        Dim numLinea As Short = 0
        Dim ok As Boolean = True
        Dim mensajes As String = String.Empty
        Dim rl As String = String.Empty

        ' This literal is the text ProcesarArbolCarterasIM sets when the user declared no
        ' delinquency. The function then returns True with an empty package before any log or file
        ' access. cantLineas is not assigned on this path, so the caller's variable keeps whatever
        ' it held.
        If ruta = "Se declara que no hay Morosidad en el período" Then
            paquete = New EntidadPaqMorosidad
            Return True
        End If

        '  CREA / ABRE LA BITÁCORA PARA EL ARCHIVO TEMPORAL
        ControlBitacora.CrearBitacoraInmobiliariaTXT("\ConvertidorTXT.log", ruta, False)

        If File.Exists(ruta) Then
            If UCase(Path.GetExtension(ruta)) = ".TXT" Then
                Dim lineaEnTexto As EntidadMorosoTexto
                Dim lineaEnTipo As EntidadMoroso
                ' The package is created only after the file is found to exist and to have a .TXT
                ' extension.
                Dim sr As StreamReader = New StreamReader(ruta)
                paquete = New EntidadPaqMorosidad
                Do While Not sr.EndOfStream
                    'se recorren las líneas del archivo
                    rl = sr.ReadLine
                    If Trim(rl) <> "" Then
                        lineaEnTexto = ControlParseInmobiliarios.parseLineaMorosidadTexto(rl)
                        ' Builds the typed delinquency entity first. validarDigitosMorosidad then
                        ' reads its amounts, and the exponent check reads the raw text.
                        lineaEnTipo = ValidarDatosMorosidad(lineaEnTexto, numLinea, mensajes)
                        validarDigitosMorosidad(lineaEnTipo, numLinea, mensajes)
                        verificarEsNotacionCientificaMorosidad(lineaEnTexto, numLinea, mensajes)
                        ' Same per-line pattern as the tenant file: clean lines enter the package,
                        ' and failing lines are logged at once before the buffer is cleared.
                        If mensajes = "" Then
                            paquete.setMorosoPaquete(numLinea, lineaEnTipo, mensajes)
                        End If
                        numLinea = numLinea + 1
                        If mensajes <> "" Then
                            ok = False
                            'Escribe los errores en el archivo de bitácora
                            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
                            mensajes = ""
                        End If
                    End If

                Loop
                sr.Close()

                ' Empty files fail. The fund check runs only when every line passed, so the
                ' package it inspects is complete.
                If numLinea = 0 Then
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", " - No se permite cargar archivos sin líneas.")
                    ok = False
                ElseIf ok Then
                    ValidarEstructuraMorosidad(CoReg, paquete, mensajes)
                End If
                ' Only the fund check's text can be here, because per-line text was cleared in the
                ' loop.
                If mensajes <> "" Then
                    ok = False
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
                End If
            Else
                mensajes = "El archivo seleccionado no es un archivo de Texto."
                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
                ok = False
            End If
        Else
            mensajes = "El archivo " & ruta & " seleccionado no existe."
            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
            ok = False
        End If
        cantLineas = numLinea
        ' Assigning to the function name sets the return value, and the function ends right after.
        ValidarArchivoMorosidad = ok


    End Function

#End Region

#Region "Carteras Inmobiliarias"
    'declaraciones carteras de inmuebles
    ''' <summary>
    ''' Función para realizar la validación de información de Carteras de Inmuebles
    ''' </summary>
    ''' <param name="ruta"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidarArchivoInmuebles(ByVal fechaCortePeriodoAValidar As Date, ByRef CoReg As String, ByVal ruta As String, _
                                            Optional ByRef cantLineas As Short = 0, _
                                            Optional ByRef paquete As EntidadPaqInmobiliario = Nothing) As Boolean
        Dim mensajes As String = ""
        Dim ok As Boolean = True
        Dim numLinea As Short = 0
        Dim rl As String ' rl registro leido

        'Creamos la bitácora
        ControlBitacora.CrearBitacoraInmobiliariaTXT("\ConvertidorTXT.log", ruta, True)
        If File.Exists(ruta) Then
            If UCase(Path.GetExtension(ruta)) = ".TXT" Then
                Dim lineaEnTexto As EntidadInmuebleTexto
                Dim lineaEnTipo As EntidadInmueble
                Dim sr As StreamReader = New StreamReader(ruta)
                ' The package is replaced before the configuration check, so a caller sees an
                ' empty package when that check fails.
                paquete = New EntidadPaqInmobiliario
                Dim validacionDeterioro As Date
                Dim validacionFecha As Date

                ' Both version keys must be present in frmPrincipal.versionesNormativaIM. Or
                ' evaluates both TryGetValue calls, so each date is filled whenever its key
                ' exists; if either key is missing, no line is read.
                If Not frmPrincipal.versionesNormativaIM.TryGetValue("IM_2021A", validacionDeterioro) _
                  Or Not frmPrincipal.versionesNormativaIM.TryGetValue("IM_2022A", validacionFecha) Then
                    ' The message names the configuration file under the application folder and
                    ' the running product version.
                    mensajes = String.Format("El archivo {0} está corrupto para IM y no puede determinarse la versión de normativa IM_2021A o IM_2022A en esta versión: {1}.",
                                                     My.Application.Info.DirectoryPath + "\Conf\ConvertidorCarteras.config",
                                                     Application.ProductVersion)
                    ' Setting numLinea to 1 bypasses the empty-file message below. The
                    ' configuration text therefore reaches the log through the mensajes check and
                    ' fails the file, and cantLineas reports 1.
                    numLinea = 1
                Else
                    Do While Not sr.EndOfStream
                        'se recorren las líneas del archivo

                        rl = sr.ReadLine
                        If Trim(rl) <> "" Then
                            ' For example, with a cut-off date equal to the IM_2021A date,
                            ' fechaEnRango returns True and the impairment layout is used; one day
                            ' earlier uses the older layout.
                            If fechaEnRango(fechaCortePeriodoAValidar, validacionDeterioro) Then
                                lineaEnTexto = ControlParseInmobiliarios.parseLineaInmuebleTextoConDeterioro(rl)
                            Else
                                lineaEnTexto = ControlParseInmobiliarios.parseLineaInmuebleTexto(rl)
                            End If

                            ' The checks run in this order: conversion, decimal count, sign and
                            ' book-value rules, then exponent notation. The sign rules read the
                            ' typed entity, whose failed fields keep their defaults.
                            lineaEnTipo = ValidarDatosInmuebles(lineaEnTexto, numLinea, mensajes)
                            validarDigitosInmuebles(lineaEnTipo, numLinea, mensajes)
                            ' allowNulldeterioro comes from the parsed text entity and selects
                            ' which book-value sum is enforced.
                            ValidarDatosInmueblesAdicional(lineaEnTipo, numLinea, mensajes, lineaEnTexto.allowNulldeterioro)
                            verificarEsNotacionCientificaInmueble(lineaEnTexto, numLinea, mensajes)
                            ' Same per-line pattern: only error-free lines enter the package, and
                            ' each failing line's text is logged and cleared.
                            If mensajes = "" Then
                                'Si no hay mensajes se adiciona al paquete
                                paquete.setInmueblePaquete(numLinea, lineaEnTipo, mensajes)
                            End If
                            numLinea = numLinea + 1

                            If mensajes <> "" Then
                                ok = False
                                'Escribe los errores en el archivo de bitácora
                                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)

                                mensajes = ""
                            End If
                        End If

                    Loop
                End If

                ' The reader is closed on both the read path and the configuration-failure path.
                sr.Close()

                ' The structure check runs only when every line passed, because it needs the
                ' complete package to report fund properties that are missing from the file.
                If numLinea = 0 Then
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", " - No se permite cargar archivos sin líneas.")
                    ok = False
                Else
                    If ok = True Then
                        ' Reports both file lines whose property is outside the fund and fund
                        ' properties that are absent from the file.
                        ValidarEstructuraInmuebles(CoReg, paquete, mensajes)
                    End If
                End If

                If mensajes <> "" Then
                    ok = False
                    'Escribe los errores en el archivo de bitácora
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
                End If

            Else
                mensajes = "El archivo seleccionado no es un archivo de Texto."
                'Escribe los errores en el archivo de bitácora
                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
                ok = False
            End If
        Else
            mensajes = "El archivo " & ruta & " seleccionado no existe."
            'Escribe los errores en el archivo de bitácora
            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
            ok = False
        End If
        cantLineas = numLinea
        Return ok
    End Function


    ''' <summary>
    ''' Checks costo, plusvalia, libros, mejoras, financiamiento and deterioro as written in the
    ''' file. Empty values are skipped because a String compared with Nothing equals an empty
    ''' string.
    ''' </summary>
    Private Sub verificarEsNotacionCientificaInmueble(ByRef inmueble As EntidadInmuebleTexto, ByVal numLinea As Short, ByRef mensajes As String)
        numLinea = numLinea + 1
        If inmueble.costo <> Nothing Then
            If ValidarEsNotacionCientifica(inmueble.costo.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Costo del Inmueble (" & inmueble.costo & ") está expresado en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If

        If inmueble.plusvalia <> Nothing Then
            If ValidarEsNotacionCientifica(inmueble.plusvalia.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": La Plusvalía (" & inmueble.plusvalia & ") está expresada en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If

        If inmueble.libros <> Nothing Then
            If ValidarEsNotacionCientifica(inmueble.libros.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Valor en Libros (" & inmueble.libros & ") está expresado en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If

        If inmueble.mejoras <> Nothing Then
            If ValidarEsNotacionCientifica(inmueble.mejoras.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Mejoras capitalizadas (" & inmueble.mejoras & ") está expresado en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If

        If inmueble.financiamiento <> Nothing Then
            If ValidarEsNotacionCientifica(inmueble.financiamiento.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Financiamiento (" & inmueble.financiamiento & ") está expresado en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If

        If inmueble.deterioro <> Nothing Then
            If ValidarEsNotacionCientifica(inmueble.deterioro.ToString) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Deterioro de activos (" & inmueble.deterioro & ") está expresada en Notación Científica." & vbCrLf & vbCrLf
            End If
        End If

    End Sub

    ''' <summary>
    ''' Compares the tenant package with the tenant and property pairs configured for fund CoReg, in
    ''' both directions. Every file line must name a configured pair, and every configured pair must
    ''' appear in the file. Pairs are keyed as tenant code, underscore, property code, so tenant 15
    ''' renting property 7 is '15_7'.
    ''' </summary>
    Private Sub ValidarEstructuraInquilinos(ByVal CoReg As String, ByRef paquete As EntidadPaqInquilinos, ByRef mensajes As String)
        Dim idx As Short
        Dim s As String
        Dim key As String
        ' hasElement looks up keys in this collection using the same tenant_property text, and its
        ' items are read as clsInquilino objects in the second loop.
        Dim collInquilinosXFondo As Collection = ControlAdminXML.getInquilinosXFondo(CoReg)

        'Verificando que todo inquilino provisto en el archivo sea parte del fondo seleccionado por el usuario
        idx = 1
        ' The array is Static, so it lives across calls, but all three slots are overwritten
        ' before each use.
        Static valores(2) As String
        Dim valor As EntidadInquilino
        Dim ics As String
        Dim ick As String

        ' Package indexes run from 1 to count, unlike the zero-based value the validator passed to
        ' setInquilinoPaquete.
        While idx <= paquete.count
            valor = paquete.getInquilinoPaquete_Index(idx)
            ics = valor.coInquilino
            ick = valor.coInmueble
            key = ics & "_" & ick
            If Not hasElement(collInquilinosXFondo, key) Then
                valores(0) = ics
                valores(1) = ick
                valores(2) = CoReg
                ' SustituirTira fills the question marks left to right with the tenant code, the
                ' property code and the fund code.
                s = SustituirTira("El Inquilino código ? no renta el inmueble código ? para ?", valores)
                ' valor.numLinea is the one-based line set in ValidarDatosInquilinos, so the
                ' message points at the file line that named the pair.
                mensajes = mensajes & " - Línea " & valor.numLinea & ": " & s & vbCrLf & vbCrLf
            End If
            idx = idx + 1
        End While

        'Verificando que todo inquilino parte del fondo seleccionado sus datos provistos en el archivo
        Static valores2(2) As String
        Dim inq As clsInquilino
        ' Second direction: a configured pair that is absent from the package gets a message
        ' without a line number, since no line exists for it.
        For Each inq In collInquilinosXFondo
            key = inq.coInquilino & "_" & inq.inmueble.coInmueble
            ' paquete.hasInquilino receives the same key shape used above.
            If Not paquete.hasInquilino(key) Then
                valores2(0) = inq.coInquilino
                valores2(1) = inq.inmueble.coInmueble
                valores2(2) = CoReg
                s = SustituirTira("Falta información de renta del Inquilino código ? del inmueble código ? para ?", valores2)
                mensajes = mensajes & " - En Archivo de Inquilinos: " & s & vbCrLf & vbCrLf
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a comma-separated listing of every configured property with its fund code and fund
    ''' name: one header row, then one row per entry. Each row ends with a trailing comma and a
    ''' blank line.
    ''' </summary>
    Function ObtenerListaInmuebles2() As String
        Dim j As Integer
        Dim listaInmuebles As String
        Dim tupla As String
        Dim tupla1 As String
        Dim tupla2 As String
        Dim tupla3 As String


        listaInmuebles = "CODIGO_FONDO,NOMBRE_FONDO,CODIGO_INMUEBLE,NOMBRE_INMUEBLE," & vbCrLf & vbCrLf

        ' Reads indexes 0 through UBound minus 1 of ControlAdminXML.tablaInmuebles and skips empty
        ' slots.
        For j = 0 To UBound(ControlAdminXML.tablaInmuebles) - 1
            If ControlAdminXML.tablaInmuebles(j) IsNot Nothing Then

                Dim fondo As clsRegulado
                ' The fund code and name come from the Regulado object attached to each property
                ' entry.
                fondo = ControlAdminXML.tablaInmuebles(j).Regulado

                tupla = fondo.CoRegulado & ","
                tupla1 = fondo.DeRegulado & ","
                tupla2 = ControlAdminXML.tablaInmuebles(j).coInmueble & ","
                tupla3 = ControlAdminXML.tablaInmuebles(j).DeInmueble & ","
                listaInmuebles = listaInmuebles & tupla & tupla1 & tupla2 & tupla3 & vbCrLf & vbCrLf
            End If
        Next

        Return listaInmuebles

    End Function

    ''' <summary>
    ''' Tab-separated version of the same listing, with a tab after every value, including the last
    ''' value of each row.
    ''' </summary>
    Function ObtenerListaInmuebles() As String
        Dim j As Integer
        Dim listaInmuebles As String
        Dim tupla As String
        Dim tupla1 As String
        Dim tupla2 As String
        Dim tupla3 As String


        listaInmuebles = "CODIGO_FONDO" & vbTab & "NOMBRE_FONDO" & vbTab & "CODIGO_INMUEBLE" & vbTab & "NOMBRE_INMUEBLE" & vbCrLf & vbCrLf

        For j = 0 To UBound(ControlAdminXML.tablaInmuebles) - 1
            If ControlAdminXML.tablaInmuebles(j) IsNot Nothing Then

                Dim fondo As clsRegulado
                fondo = ControlAdminXML.tablaInmuebles(j).Regulado

                tupla = fondo.CoRegulado & vbTab
                tupla1 = fondo.DeRegulado & vbTab
                tupla2 = ControlAdminXML.tablaInmuebles(j).coInmueble & vbTab
                tupla3 = ControlAdminXML.tablaInmuebles(j).DeInmueble & vbTab
                listaInmuebles = listaInmuebles & tupla & tupla1 & tupla2 & tupla3 & vbCrLf & vbCrLf
            End If
        Next

        Return listaInmuebles

    End Function

    ''' <summary>
    ''' Reports whether a Collection has an item under key. Collection.Item raises an error for an
    ''' absent key, and On Error turns that into False. Visual Basic Collection keys compare without
    ''' regard to case.
    ''' </summary>
    Private Function hasItem(ByRef key As String, ByRef data As Collection) As Boolean
        On Error GoTo noHas
        Dim x As Object = data.Item(key)
        Return True
noHas:
        Return False
    End Function

    ''' <summary>
    ''' Lists every configured tenant once, keyed by tenant code. A tenant that appears several
    ''' times in ControlAdminXML.tablaInquilinos is listed with the name from its first entry.
    ''' </summary>
    Function ObtenerListaInquilinos() As String
        Dim j As Short
        Dim listaInquilinos As String
        Dim tupla1 As String
        Dim tupla2 As String
        listaInquilinos = "CODIGO_INQUILINO" & vbTab & "NOMBRE_INQUILINO" & vbCrLf & vbCrLf
        ' Built for each call, so the list follows the configuration installed now.
        Dim inqXFondo As Collection = New Collection
        Dim inq As clsInquilino
        Dim ckey As String
        ' Uses the same index range as the property listings, 0 through UBound minus 1, and skips
        ' empty slots.
        For j = 0 To UBound(ControlAdminXML.tablaInquilinos) - 1
            If ControlAdminXML.tablaInquilinos(j) IsNot Nothing Then
                ckey = ControlAdminXML.tablaInquilinos(j).coInquilino
                ' Collection.Add raises an error for a duplicate key, so every entry after the
                ' first is checked with hasItem before it is added.
                If inqXFondo.Count > 0 Then
                    If Not hasItem(ckey, inqXFondo) Then
                        inqXFondo.Add(ControlAdminXML.tablaInquilinos(j), ckey)
                    End If
                Else
                    inqXFondo.Add(ControlAdminXML.tablaInquilinos(j), ckey)
                End If

            End If
        Next

        ' Enumeration follows insertion order, so rows keep the order in which each tenant first
        ' appears in the table.
        For Each inq In inqXFondo
            tupla1 = inq.coInquilino & vbTab
            tupla2 = inq.DeInquilino & vbTab
            listaInquilinos = listaInquilinos & tupla1 & tupla2 & vbCrLf & vbCrLf
        Next

        Return listaInquilinos
    End Function



    ''' <summary>
    ''' Checks one direction only: each delinquency line must name a tenant and property pair
    ''' configured for CoReg, using the same tenant_property key as the tenant check. Configured
    ''' tenants that are absent from the delinquency file are not reported.
    ''' </summary>
    Private Sub ValidarEstructuraMorosidad(ByVal CoReg As String, ByRef paquete As EntidadPaqMorosidad, ByRef mensajes As String)
        Dim idx As Short
        Dim s As String
        Dim collInquilinosXFondo As Collection = ControlAdminXML.getInquilinosXFondo(CoReg)

        'Verificando que todo moroso provisto en el archivo sea parte del fondo seleccionado por el usuario
        idx = 1
        Static valores(2) As String
        Dim valor As EntidadMoroso
        Dim ics As String
        Dim ick As String

        While idx <= paquete.count
            valor = paquete.getMorosoPaquete_Index(idx)
            ics = valor.coInquilino
            ick = valor.coInmueble
            ' For example, tenant 15 on property 7 must exist in the collection under the key
            ' '15_7'.
            Dim key As String = ics & "_" & ick
            If Not hasElement(collInquilinosXFondo, key) Then
                valores(0) = ics
                valores(1) = ick
                valores(2) = CoReg
                s = SustituirTira("El Inquilino Moroso código ? no renta el inmueble código ? para ?", valores)
                mensajes = mensajes & " - Línea " & valor.numLinea & ": " & s & vbCrLf & vbCrLf
            End If
            idx = idx + 1
        End While

    End Sub

    ''' <summary>
    ''' Checks the property package against the properties configured for CoReg in both directions,
    ''' keyed by the property code alone.
    ''' </summary>
    Private Sub ValidarEstructuraInmuebles(ByVal CoReg As String, ByRef paquete As EntidadPaqInmobiliario, ByRef mensajes As String)
        Dim idx As Short
        Dim s As String
        Dim collInmueblesXFondo As Collection = ControlAdminXML.getInmueblesXFondo(CoReg)

        'Verificando que todo inmueble provisto en el archivo sea parte del fondo seleccionado por el usuario
        idx = 1
        Static valores(2) As String
        Dim valorInm As EntidadInmueble
        Dim ick As String

        While idx <= paquete.count
            valorInm = paquete.getInmueblePaquete_Index(idx)
            ' The code is turned into text when assigned to ick, so a property with code 7 is
            ' looked up under the key '7'.
            ick = valorInm.coInmueble
            If Not hasElement(collInmueblesXFondo, ick) Then
                ' The first slot fills the leading question mark. For property 7 and fund F, this
                ' gives 'El Inmueble código 7 no pertenece al fondo F seleccionado'.
                valores(0) = "Inmueble"
                valores(1) = ick
                valores(2) = CoReg
                s = SustituirTira("El ? código ? no pertenece al fondo ? seleccionado", valores)
                mensajes = mensajes & " - Línea " & valorInm.numLinea & ": " & s & vbCrLf & vbCrLf
            End If


            idx = idx + 1
        End While

        'Verificando que todo inmueble parte del fondo seleccionado tiene sus datos provisto en el archivo
        Static valores2(1) As String
        Dim inm As clsInmueble
        For Each inm In collInmueblesXFondo
            ick = inm.coInmueble
            ' paquete.hasInmueble receives the property code text. A configured property without a
            ' line in the file is reported for the whole file rather than for a line.
            If Not paquete.hasInmueble(ick) Then
                ' The second array has two slots because this message has two question marks: the
                ' property code and the fund code.
                valores2(0) = ick
                valores2(1) = CoReg

                s = SustituirTira("Falta datos del inmueble código ? para el fondo ? seleccionado", valores2)
                mensajes = mensajes & " - En Archivo de Inmuebles: " & s & vbCrLf & vbCrLf
            End If
        Next


    End Sub

    ''' <summary>
    ''' Same lookup as hasItem with the arguments in the opposite order: True when the Collection
    ''' holds key, False when Item raises an error.
    ''' </summary>
    Private Function hasElement(ByRef datos As Collection, ByRef key As String) As Boolean
        Dim x As Object
        On Error GoTo noHas
        x = datos.Item(key)
        Return True

noHas:
        Return False
    End Function

    Private Sub ValidarDatosInquilinosAdicional(ByRef inquilino As EntidadInquilino, ByVal numLinea As Short, ByRef mensajes As String)

        numLinea = numLinea + 1
        'Los datos ahora serán convertidos por la técnica debe justificar
        ' sólo si su valor es poco significativo o cero
        If inquilino.renta < 0 Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Monto de la Renta deber ser mayor o igual a cero." + vbCrLf + vbCrLf
        End If
        If inquilino.area <= 0 Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Área Arrendada deber ser mayor a cero." + vbCrLf + vbCrLf
        End If



    End Sub
    ''' <summary>
    ''' Only a negative area is rejected here, so zero passes. Rent is not checked in this routine;
    ''' its zero and 0.01 cases go through the justification rule in ValidarDatosInquilinos.
    ''' </summary>
    Private Sub ValidarDatosInquilinosAdicionalConJustificacion(ByRef inquilino As EntidadInquilino,
                                                                ByVal numLinea As Short,
                                                                ByRef mensajes As String)

        numLinea = numLinea + 1
        ''Cambiado el chequeo del dato de < 0.01 a <0
        ''Los datos ahora serán convertidos por la técnica debe justificar
        If inquilino.area < 0 Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Área Arrendada deber ser mayor o igual a cero." + vbCrLf + vbCrLf
        End If

    End Sub

    ''' <summary>
    ''' Returns the parser's extra-column flag and, when it is set, appends a one-based warning to
    ''' the text it is given. The caller passes its warning buffer, not its error buffer, so these
    ''' lines never fail the file on their own.
    ''' </summary>
    Private Function ValidarColumnasInnecesariasEnInquilino(ByRef inquilino As EntidadInquilinoTexto, ByRef mensajes As String, ByVal numLinea As Short) As Boolean
        numLinea = numLinea + 1
        If inquilino.conAdvertenciaColumnasInnecesarias Then
            mensajes = mensajes & " - Línea " & numLinea & ": Se encontraron valores adicionales en esta línea." + vbCrLf + vbCrLf
        End If
        Return inquilino.conAdvertenciaColumnasInnecesarias
    End Function

    ''' <summary>
    ''' Turns a parsed text line into a typed tenant entity. For each field, empty text adds a null
    ''' message; otherwise the value must pass ValidarLong or ValidarCurrency. Only then is the
    ''' value copied and its Is...Null flag cleared. The entity is returned even when there are
    ''' errors, so the later checks can still run on it.
    ''' </summary>
    Private Function ValidarDatosInquilinos(ByRef inquilino As EntidadInquilinoTexto,
                                            ByVal numLinea As Short,
                                            ByRef mensajes As String) As EntidadInquilino
        Dim inquilinoValidado As EntidadInquilino = New EntidadInquilino
        Dim mensajeResultado As String

        numLinea = numLinea + 1
        inquilinoValidado.numLinea = numLinea

        If inquilino.coInquilino = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inquilino no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarLong(inquilino.coInquilino, numLinea, "Código de Inquilino")
            If mensajeResultado = "" Then
                inquilinoValidado.coInquilino = inquilino.coInquilino
                inquilinoValidado.IsCoInquilinoNull = False
                ' The code is compared after conversion, so text such as '0' passes the format
                ' test and then fails here.
                If inquilinoValidado.coInquilino <= 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inquilino debe ser mayor a cero." + vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Código del Inmueble
        If inquilino.coInmueble = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inmueble no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarLong(inquilino.coInmueble, numLinea, "Código de Inmueble")
            If mensajeResultado = "" Then
                ' CDec runs first, then CInt, which rounds halves to the even neighbour: a decimal
                ' value of 12.5 becomes 12, and 13.5 becomes 14.
                inquilinoValidado.coInmueble = CInt(CDec(inquilino.coInmueble))
                inquilinoValidado.IsCoInmuebleNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Monto de la Renta
        If inquilino.renta = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Monto de la Renta no puede ser nulo." + vbCrLf & vbCrLf
        Else
            ' An empty result from ValidarCurrency is taken as valid; any other result is added as
            ' the error text for this line.
            mensajeResultado = ValidarCurrency(inquilino.renta, numLinea, "Mondo de la Renta")
            If mensajeResultado = "" Then
                inquilinoValidado.renta = inquilino.renta
                inquilinoValidado.IsRentaNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Área Arrendada
        If inquilino.area = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Área Arrendada no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarCurrency(inquilino.area, numLinea, "Area Arrendada")
            If mensajeResultado = "" Then
                ' The area is stored as Single, so it keeps only Single precision from here on,
                ' including in the XML.
                inquilinoValidado.area = CSng(CDec(inquilino.area))
                inquilinoValidado.IsAreaNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación de Justificación
        If inquilino.deJustificacion = "" Then
            ' Justification rule: rent at or below zero, or exactly 0.01, must come with a
            ' justification, and any other rent must not. For example, rent 0 with no text fails,
            ' rent 0.01 with text is stored trimmed, and rent 500 with text fails. When the rent
            ' field itself failed, the entity keeps its default rent and that value decides this
            ' branch.
            If inquilinoValidado.renta <= 0 Or inquilinoValidado.renta = 0.01 Then
                mensajes = mensajes & " - Línea " & numLinea & ": La Renta indicada requiere una Justificación." + vbCrLf & vbCrLf
            Else
                inquilinoValidado.deJustificacion = String.Empty
                ' With no justification, the XML gets no DE_JUSTIFICACION element for this tenant.
                inquilinoValidado.IsDeJustificacionNull = True
            End If
        Else
            If inquilinoValidado.renta > 0 And inquilinoValidado.renta <> 0.01 Then
                mensajes = mensajes & " - Línea " & numLinea & ": La Renta indicada no requiere de Justificación." + vbCrLf & vbCrLf
            Else
                inquilinoValidado.deJustificacion = inquilino.deJustificacion.Trim()
                inquilinoValidado.IsDeJustificacionNull = False
            End If
        End If
        Return inquilinoValidado
    End Function

    ''' <summary>
    ''' Sign and book-value rules on the typed property entity. The acquisition value and the book
    ''' value must be above zero; financing, improvements and extensions may be zero but not
    ''' negative. The book value must equal a sum whose terms depend on allowNulldeterioro.
    ''' </summary>
    Private Sub ValidarDatosInmueblesAdicional(ByRef inmueble As EntidadInmueble,
                                              ByVal numLinea As Short,
                                              ByRef mensajes As String, ByVal allowNulldeterioro As Boolean)
        numLinea = numLinea + 1


        If inmueble.costo <= 0 Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Valor de adquisición de inversión en propiedades debe ser mayor a cero." + vbCrLf + vbCrLf
        End If


        If inmueble.libros <= 0 Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Valor en Libros debe ser mayor a cero." + vbCrLf + vbCrLf
        End If



        'Validación consensuada de negocios en: Acta 10-2015-2
        If allowNulldeterioro = False Then
            ' Exact equality is required. For example, costo 1000, plusvalia 200, deterioro -50,
            ' mejoras 30 and ampliaciones 20 add up to 1200, so libros must be exactly 1200, and
            ' 1200.01 fails. Deterioro has no sign rule here, so a negative amount lowers the sum.
            If ((inmueble.costo + inmueble.plusvalia + inmueble.deterioro + inmueble.mejoras + inmueble.ampliaciones) <> inmueble.libros) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Valor en Libros (" & inmueble.libros & ") debe ser igual a la sumatoria del Valor de adquisición, Estimación por valuación a valor razonable, Deterioro de activos, Mejoras capitalizadas y Ampliaciones capitalizadas (" & (inmueble.costo + inmueble.plusvalia + inmueble.deterioro + inmueble.mejoras + inmueble.ampliaciones) & ")." & vbCrLf & vbCrLf
            End If
        Else
            ' With allowNulldeterioro set, only the acquisition value and the fair-value estimate
            ' count. costo 1000 and plusvalia 200 require libros 1200, whatever the improvements
            ' or extensions hold.
            If ((inmueble.costo + inmueble.plusvalia) <> inmueble.libros) Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Valor en Libros deber ser igual al Valor de adquisición de inversión en propiedades más la Estimación por valuación a valor razonable." + vbCrLf + vbCrLf
            End If
        End If

        If inmueble.mejoras < 0 Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Mejoras capitalizadas debe ser mayor o igual a cero." + vbCrLf + vbCrLf
        End If

        If inmueble.financiamiento < 0 Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Financiamiento debe ser mayor o igual a cero." + vbCrLf + vbCrLf
        End If

        If inmueble.ampliaciones < 0 Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Ampliaciones capitalizadas debe ser mayor o igual a cero." + vbCrLf + vbCrLf
        End If


    End Sub

    ''' <summary>
    ''' Builds a typed delinquency entity from the text line. Codes go through ValidarEntero and
    ''' must be above zero, and amounts go through ValidarCurrency. The receivable and the
    ''' memorandum balance must be zero or more, while the uncollectible estimate must be zero or
    ''' less. Days overdue and the judicial-process code are then checked against the amounts
    ''' already converted, so a failed amount leaves its default in those comparisons.
    ''' </summary>
    Private Function ValidarDatosMorosidad(ByRef morosoTxt As EntidadMorosoTexto, ByVal numLinea As Short,
                                            ByRef mensajes As String) As EntidadMoroso
        Dim moroso As New EntidadMoroso
        Dim mensajeResultado As String

        numLinea = numLinea + 1
        moroso.numLinea = numLinea

        'Validación del Código del Inmueble
        If morosoTxt.coInmueble = String.Empty Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inmueble no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarEntero(morosoTxt.coInmueble, numLinea, "Código de Inmueble")
            If mensajeResultado = "" Then
                moroso.coInmueble = CInt(morosoTxt.coInmueble)
                If moroso.coInmueble <= 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inmueble debe ser mayor a cero." + vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Código del Inquilino
        If morosoTxt.coInquilino = String.Empty Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inquilino no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarEntero(morosoTxt.coInquilino, numLinea, "Código de Inquilino")
            If mensajeResultado = "" Then
                moroso.coInquilino = CInt(morosoTxt.coInquilino)
                If moroso.coInquilino <= 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inquilino debe ser mayor a cero." + vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Monto de Cuentas por Cobrar
        If morosoTxt.moCuentaCobrar = String.Empty Then
            mensajes = mensajes & " - Línea " & numLinea & ": El monto de Cuentas por Cobrar no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarCurrency(morosoTxt.moCuentaCobrar, numLinea, "Cuentas por Cobrar")
            If mensajeResultado = "" Then
                moroso.moCuentaCobrar = morosoTxt.moCuentaCobrar
                If moroso.moCuentaCobrar < 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El Cuentas por Cobrar (" & moroso.moCuentaCobrar.ToString & ") debe ser mayor o igual a cero." + vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Saldo de Cuentas de Orden
        If morosoTxt.moSaldoCuentaOrden = String.Empty Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Saldo de Cuentas de Orden no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarCurrency(morosoTxt.moSaldoCuentaOrden, numLinea, "Saldo de Cuentas de Orden")
            If mensajeResultado = "" Then
                moroso.moSaldoCuentaOrden = morosoTxt.moSaldoCuentaOrden
                If moroso.moSaldoCuentaOrden < 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El Saldo de Cuentas de Orden (" & moroso.moSaldoCuentaOrden.ToString & ") debe ser mayor o igual a cero." + vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If


        'Validación de la Estimación por Incobrables
        If morosoTxt.moEstimacionIncobrable = String.Empty Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Estimación por Incobrable no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarCurrency(morosoTxt.moEstimacionIncobrable, numLinea, "Estimación por Incobrable")
            If mensajeResultado = "" Then
                moroso.moEstimacionIncobrable = morosoTxt.moEstimacionIncobrable
                If moroso.moEstimacionIncobrable > 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El monto de Estimación por Incobrable (" & moroso.moEstimacionIncobrable.ToString & ") debe ser menor o igual a cero." + vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación de Días de Antigüedad
        If morosoTxt.nuDiasAntiguedad = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El valor Días de Antigüedad no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarEntero(morosoTxt.nuDiasAntiguedad, numLinea, "Días de Antigüedad")

            If mensajeResultado = "" Then
                ' The days must match the receivable. For example, 0 days with a receivable of 500
                ' fails, 30 days with a receivable of 0 fails, and both 30 days with 500 and 0
                ' days with 0 pass.
                moroso.nuDiasAntiguedad = CInt(morosoTxt.nuDiasAntiguedad)
                'El dato anterior era obligatorio y por eso no se validó adicionalmente el valor menor que cero,ya que al ser actualizado a obligatorio en el excel se permite en nulo.
                If moroso.nuDiasAntiguedad < 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El valor Días de Antigüedad (" & moroso.nuDiasAntiguedad.ToString & ") debe ser mayor o igual a cero." + vbCrLf & vbCrLf
                ElseIf moroso.nuDiasAntiguedad = 0 And moroso.moCuentaCobrar > 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El valor Días de Antigüedad (" & moroso.nuDiasAntiguedad.ToString & ") debe ser mayor que cero si el Saldo de Cuentas por Cobrar es mayor que cero." + vbCrLf & vbCrLf
                ElseIf moroso.nuDiasAntiguedad > 0 And moroso.moCuentaCobrar = 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El valor Días de Antigüedad (" & moroso.nuDiasAntiguedad.ToString & ") debe ser cero si el Saldo de Cuentas por Cobrar es cero." + vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación de Proceso Judicial
        If morosoTxt.coProcesoJudicial = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El código de Proceso Judicial no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarEntero(morosoTxt.coProcesoJudicial, numLinea, "Proceso Judicial")
            If mensajeResultado = "" Then
                moroso.coProcesoJudicial = CInt(morosoTxt.coProcesoJudicial)
                ' The list of allowed judicial-process codes is fetched again for every line with
                ' a well-formed code, and it replaces the shared
                ' ControlAdminXML.listaProcesosJudiciales.
                ControlAdminXML.listaProcesosJudiciales = ControlAdminXML.getProcesosJudiciales()
                ' The code must be in that list. Then code 0 goes with a zero memorandum balance
                ' and a code above 0 goes with a non-zero one: code 0 with a balance of 100 fails,
                ' and code 0 with a balance of 0 passes.
                If Not ControlAdminXML.listaProcesosJudiciales.Exists(Function(x) x.CoProcesoJudicial = moroso.coProcesoJudicial) Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El código de Proceso Judicial (" & moroso.coProcesoJudicial.ToString & ") no es uno de los valores permitidos." + vbCrLf & vbCrLf
                ElseIf moroso.coProcesoJudicial = 0 And moroso.moSaldoCuentaOrden > 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El valor Proceso Judicial (" & moroso.coProcesoJudicial.ToString & ") debe ser diferente de cero si el Saldo de Cuentas de Orden es mayor que cero." + vbCrLf & vbCrLf
                ElseIf moroso.coProcesoJudicial > 0 And moroso.moSaldoCuentaOrden = 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El valor Proceso Judicial (" & moroso.coProcesoJudicial.ToString & ") debe ser cero si el Saldo de Cuentas de Orden es cero." + vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If
        Return moroso
    End Function


    ''' <summary>
    ''' Builds a typed property entity from the text line, applying the null, format and range rules
    ''' field by field. Impairment and extensions depend on allowNulldeterioro. When it is False,
    ''' both are required. When it is True, an empty extensions value is accepted and marked null,
    ''' the impairment field is not read, and its null flag keeps the value EntidadInmueble starts
    ''' with.
    ''' </summary>
    Private Function ValidarDatosInmuebles(ByRef inmueble As EntidadInmuebleTexto, ByVal numLinea As Short, ByRef mensajes As String) As EntidadInmueble
        Dim inmuebleValidado As EntidadInmueble = New EntidadInmueble
        Dim mensajeResultado As String

        numLinea = numLinea + 1
        inmuebleValidado.numLinea = numLinea

        'Validación del Código del Inmueble
        If inmueble.coInmueble = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inmueble no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarLong(inmueble.coInmueble, numLinea, "Código de Inmueble")
            If mensajeResultado = "" Then
                inmuebleValidado.coInmueble = CInt(inmueble.coInmueble)
                ' The Is...Null flag is cleared even when the code is zero or negative; only the
                ' error text decides whether the line is kept.
                If inmuebleValidado.coInmueble <= 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inmueble debe ser mayor a cero." + vbCrLf & vbCrLf
                End If
                inmuebleValidado.IsCoInmuebleNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Monto de Financiamiento
        If inmueble.financiamiento = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Financiamiento no puede ser nulo." + vbCrLf & vbCrLf
        Else
            ' Each amount follows the same shape: null text is an error, a format failure adds
            ' ValidarCurrency's text, and success copies the value and clears its null flag.
            mensajeResultado = ValidarCurrency(inmueble.financiamiento, numLinea, "Monto de Financiamiento")
            If mensajeResultado = "" Then
                inmuebleValidado.financiamiento = inmueble.financiamiento
                inmuebleValidado.IsFinanciamientoNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Monto de Mejoras Capitalizadas
        If inmueble.mejoras = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Mejoras capitalizadas no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarCurrency(inmueble.mejoras, numLinea, "Monto de Mejoras capitalizadas")
            If mensajeResultado = "" Then
                inmuebleValidado.mejoras = inmueble.mejoras
                inmuebleValidado.IsMejorasNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Monto de Plusvalía
        If inmueble.plusvalia = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Estimación por valuación a valor razonable no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarCurrency(inmueble.plusvalia, numLinea, "Mondo de Estimación por valuación a valor razonable")
            If mensajeResultado = "" Then
                inmuebleValidado.plusvalia = inmueble.plusvalia
                inmuebleValidado.IsPlusvaliaNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Valor en Libros
        If inmueble.libros = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Valor en Libros no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarCurrency(inmueble.libros, numLinea, "Valor en Libros")
            If mensajeResultado = "" Then
                inmuebleValidado.libros = inmueble.libros
                inmuebleValidado.IsLibrosNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Valor de Adquisición
        If inmueble.costo = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Valor de adquisición de inversión en propiedades no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarCurrency(inmueble.costo, numLinea, "Costo")
            If mensajeResultado = "" Then
                inmuebleValidado.costo = inmueble.costo
                inmuebleValidado.IsCostoNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Porcentaje de Ocupación
        If inmueble.poOcupacion = "" Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Porcentaje de Ocupación no puede ser nulo." + vbCrLf & vbCrLf
        Else
            mensajeResultado = ValidarCurrency(inmueble.poOcupacion, numLinea, "Porcentaje de Ocupación")
            If mensajeResultado = "" Then
                ' Occupancy must lie between 0 and 100 inclusive and is stored as Single only when
                ' it does. For example, 100 passes, while 100.5 and -1 fail.
                If inmueble.poOcupacion < 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": El Porcentaje de Ocupación (" & inmueble.poOcupacion.ToString & ") no puede ser negativo." + vbCrLf & vbCrLf
                Else
                    If inmueble.poOcupacion > 100 Then
                        mensajes = mensajes & " - Línea " & numLinea & ": El Porcentaje de Ocupación (" & inmueble.poOcupacion.ToString & ") no puede ser mayor a 100." + vbCrLf & vbCrLf
                    Else
                        inmuebleValidado.poOcupacion = CSng(CDec(inmueble.poOcupacion))
                        inmuebleValidado.IsPoOcupacionNull = False
                    End If
                End If
            Else
                mensajes = mensajes & mensajeResultado
            End If
        End If

        'Validación del Monto de Ampliación de Capitalizaciones
        If inmueble.allowNulldeterioro = False Then
            ' When allowNulldeterioro is False, an empty extensions value is an error. In both
            ' modes, the format check below still runs for any non-empty value.
            If inmueble.ampliaciones = "" Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Ampliaciones capitalizadas no puede ser nulo.  Considere reportar cero en su lugar." + vbCrLf & vbCrLf
            End If
        End If
        If inmueble.ampliaciones <> "" Then
            mensajeResultado = ValidarCurrency(inmueble.ampliaciones, numLinea, "Monto de Ampliaciones capitalizadas")
            If mensajeResultado = "" Then
                inmuebleValidado.ampliaciones = inmueble.ampliaciones
                inmuebleValidado.IsAmpliacionesNull = False
            Else
                mensajes = mensajes & mensajeResultado
            End If
        Else
            ' An empty extensions value leaves the field null, so ProcesarPaqCarterasIM2XML writes
            ' no MO_AMPLIACIONES element for it.
            inmuebleValidado.IsAmpliacionesNull = True
        End If


        'Validacion del Monto de Deterioro Activos
        If inmueble.allowNulldeterioro = False Then
            If inmueble.deterioro = "" Then
                mensajes = mensajes & " - Línea " & numLinea & ": El Monto de Deterioro de activos no puede ser nulo.  Considere reportar cero en su lugar." + vbCrLf & vbCrLf
            Else
                mensajeResultado = ValidarCurrency(inmueble.deterioro, numLinea, "Monto de Deterioro de activos")
                If mensajeResultado = "" Then
                    inmuebleValidado.deterioro = inmueble.deterioro
                    inmuebleValidado.IsMoDeterioroNull = False
                Else
                    mensajes = mensajes & mensajeResultado
                End If
            End If
        End If

        Return inmuebleValidado
    End Function

    ''' <summary>
    ''' Replaces question marks one at a time, left to right: Replace with start 1 and count 1
    ''' changes only the first remaining '?' for each value. For example, 'El ? código ?' with
    ''' values A and B gives 'El A código B'. Extra values are ignored, missing values leave '?' in
    ''' place, and a value that itself contains '?' becomes the target of the next replacement.
    ''' </summary>
    Function SustituirTira(ByVal tira As String, ByRef valores() As String) As String
        Dim val As Object
        Dim tmp As String = tira
        For Each val In valores
            tmp = Replace(tmp, "?", val, 1, 1)
        Next
        Return tmp
    End Function

    ''' <summary>
    ''' Returns an empty string when CInt accepts valor, otherwise a formatted message for line
    ''' numLinea. Text with a fraction passes because CInt rounds it; values outside the Integer
    ''' range of the codes it checks fail.
    ''' </summary>
    Function ValidarLong(ByVal valor As String,
                         ByVal numLinea As Long,
                         ByRef Desc As String) As String
        ' Any conversion failure jumps to noValido, empty text included; callers test for empty
        ' text first, so that case gets its own message.
        On Error GoTo noValido
        Dim x As Integer
        x = CInt(valor)

        Return ""
noValido:
        Return " - Línea " & numLinea & ": El valor (" & valor & ") identificado como " & Desc & " no corresponde a un formato numérico válido." + vbCrLf & vbCrLf

    End Function
#Region "Manejo de XML"
    'inicio manejo XML
    Function ProcesarArbol(ByVal fechaCortePeriodoAValidar As Date,
                           ByVal periodicidad As String,
                           ByVal periodo As String,
                           ByVal anio As String,
                           ByRef rutaDestino As String,
                           ByRef nodos As Object,
                           ByRef finalXML As XmlDocument,
                           ByRef NombreArch As String) As String
        ' Entry point for export: converts the three period texts to Short, passes the children of
        ' the first tree node to ProcesarArbolCarterasIM and returns its validation text.
        ' NombreArch becomes the destination folder plus
        ' IM_participant_role_periodicity_period_year.xml, with a backslash added when the folder
        ' lacks one. With an empty node collection, only a message is returned and the ByRef
        ' outputs are left alone.
        Dim carteraIMXML As XmlDocument
        ' nodos is late-bound, so count and the default indexer resolve at run time against
        ' whatever collection the caller passes.
        If nodos.count > 0 Then
            ' CType to Short raises an exception for text that is not a number within the Short
            ' range.
            ProcesarArbol = ProcesarArbolCarterasIM(fechaCortePeriodoAValidar, CType(periodicidad, Short), CType(periodo, Short), CType(anio, Short), nodos(0).Nodes, carteraIMXML)
            If Mid(rutaDestino, Len(rutaDestino)) <> "\" Then
                rutaDestino = rutaDestino & "\"
            End If
            ' The name uses ControlAdminXML's participant code and role, and the three period
            ' texts exactly as passed rather than their Short values.
            NombreArch = rutaDestino & "IM_" & ControlAdminXML.CoParticipante & "_" & ControlAdminXML.CoRolParticipante & "_" & periodicidad & "_" & periodo & "_" & anio & ".xml"

            ' Nothing is saved here; the built document reaches the caller only through finalXML.
            finalXML = carteraIMXML
        Else
            ProcesarArbol = "No ha sido creado ningún proyecto."
        End If
    End Function

    ''' <summary>
    ''' Builds the whole XML document: a header, then one REGULADO for each tree node whose name
    ''' contains idPaquete and whose files all pass. Each package's files are found through child
    ''' nodes keyed idInfo plus the package code plus Inmuebles, Inquilinos, Morosidad or Paq. The
    ''' returned text gathers every package's failure summary, so an empty result means no package
    ''' produced one.
    ''' </summary>
    Public Function ProcesarArbolCarterasIM(ByVal fechaCortePeriodoAValidar As Date, _
                                            ByVal periodicidad As Short, _
                                            ByVal periodo As Short, _
                                            ByVal anio As Short, _
                                            ByRef nodos As Windows.Forms.TreeNodeCollection, _
                                            ByRef carteraIMXML As XmlDocument) As String

        ' Para obtener los diferentes paquetes de fondos. Se debe ir por el arbol de la interfaz de usuario de carteras
        ' los hijos de un elemento padre fondo son los inmuebles de este fondo
        ' las hojas del elemento arbol del fondo son los archivos cargados para el periodo: Archivo Inmuebles,Archivo Inquilinos,Archivo Morosidad. Si estos archivos están presentes
        ' o en su lugar la carga debe declarar que no hubo morosidad.  Si no están presentes entonces se produce un error de que no se ha cargado un archivo inquilino
        ' que es necesario en presencia de un archivo inmuebles
        ' Despues de estos archivos se encuentra el paquete de información de cada fondo con cada uno de los inmuebles
        ' hasta tener los inquilinos de cada inmueble y si hay morosidad, entonces los datos de morosidad
        Dim mensajeValidacion As String = ""
        Dim codPaquete As String = ""
        Dim nodoHoja As String = ""
        Dim nodo As TreeNode
        ' Declared outside the loop, so a package without a Paq node, or with an empty code text,
        ' keeps the code of the previous package (0 for the first).
        Dim codPaqueteInmuebles As Short
        Dim resultado As Boolean
        Dim textoPaquete As String
        Dim NodoRegulado As XmlNode
        Dim NodoPaquete As XmlNode
        Dim paqInmuebles As EntidadPaqInmobiliario


        ' reinicio del XML a exportar
        carteraIMXML = New XmlDocument
        Dim root As XmlProcessingInstruction
        ' The processing instruction declares ISO-8859-1 for whoever saves the document.
        root = carteraIMXML.CreateProcessingInstruction("xml", "version='1.0' encoding='ISO-8859-1'")
        carteraIMXML.AppendChild(root)
        Dim carteraIMXMLNode As XmlNode
        Dim encabezadoNode As XmlNode
        ' The root element is created now but added to the document only after the loop, so every
        ' REGULADO is appended to it while it is still detached.
        carteraIMXMLNode = carteraIMXML.CreateNode(XmlNodeType.Element, "INFORMACIONINMOBILIARIA", "")
        ' The header carries the configuration version, participant code and role from
        ' ControlAdminXML, together with the period numbers.
        encabezadoNode = GenerarEncabezadoXML(periodicidad,
                                              periodo,
                                              anio,
                                              ControlAdminXML.versionConfiguracion,
                                              ControlAdminXML.CoParticipante,
                                              ControlAdminXML.CoRolParticipante,
                                              carteraIMXML)

        carteraIMXMLNode.AppendChild(encabezadoNode)

        ' Starts the export log; every summary below is appended to it.
        ControlBitacora.CrearBitacoraIMXML("\ConvertidorXML.log", "Todos los archivos del proyecto")

        Dim idx As Short
        Dim lineasInmuebles As Short
        Dim lineasInquilinos As Short
        Dim lineasMorosidad As Short
        For idx = 0 To nodos.Count - 1
            ' Mid drops the first nine characters, the length of idPaquete, so a node named
            ' idPaqueteF1 yields F1. That code is used as the fund code in the validators and in
            ' the log messages.
            If InStr(nodos(idx).Name, "idPaquete") > 0 Then
                ' comenzar a leer la información requerida para un paquete de información
                ' extraer el código del paquete
                ' extraer los nombres de archivo
                ' verificar si los archivos son correctos.  Volver a la exportación si no lo son.
                ' tomar la información de carteras IM y colocarla en el XML
                codPaquete = Mid(nodos(idx).Name, Len("idPaquete") + 1)
                ' Each package starts with no files, packages or results of its own.
                Dim archInmuebles As String = ""
                Dim archInquilinos As String = ""
                Dim archMorosidad As String = ""
                Dim paqInquilinos As EntidadPaqInquilinos = Nothing
                Dim paqMorosidad As EntidadPaqMorosidad = Nothing
                Dim resInquilinos As Boolean = False 'Resultado de la validación del archivo de inquilinos
                Dim resMorosidad As Boolean = False
                ' For code F1, the leaf keys are idInfoF1Inmuebles, idInfoF1Inquilinos,
                ' idInfoF1Morosidad and idInfoF1Paq; a missing leaf leaves its path empty.
                nodoHoja = "idInfo" & codPaquete & "Inmuebles"
                nodo = getSelectedIMNode(nodoHoja, nodos(idx).Nodes)
                If nodo IsNot Nothing Then
                    ' The path is the node text after a fixed label. Only the label's length is
                    ' used, so the node text must begin with a label of that length.
                    archInmuebles = Mid(nodo.Text, Len("Ubicación Archivo Inmuebles: ") + 1)
                End If
                nodoHoja = "idInfo" & codPaquete & "Inquilinos"
                nodo = getSelectedIMNode(nodoHoja, nodos(idx).Nodes)
                If nodo IsNot Nothing Then
                    archInquilinos = Mid(nodo.Text, Len("Ubicación Archivo Inquilino: ") + 1)
                End If
                nodoHoja = "idInfo" & codPaquete & "Morosidad"
                nodo = getSelectedIMNode(nodoHoja, nodos(idx).Nodes)
                If nodo IsNot Nothing Then
                    ' A declared-no-delinquency node passes its text through unchanged, and
                    ' ValidarArchivoMorosidad recognises the same literal and accepts it without a
                    ' file.
                    If nodo.Text = "Se declara que no hay Morosidad en el período" Then
                        archMorosidad = "Se declara que no hay Morosidad en el período"
                    Else
                        archMorosidad = Mid(nodo.Text, Len("Ubicación Archivo Morosidad: ") + 1)
                    End If
                Else
                    ' With no delinquency node, a cut-off date before the IM_2022A date counts as
                    ' declaring none. Otherwise the path stays empty, and when tenants are
                    ' required and a tenant file is given, the package fails with the
                    ' missing-delinquency message.
                    Dim validacionFecha As Date
                    If frmPrincipal.versionesNormativaIM.TryGetValue("IM_2022A", validacionFecha) Then
                        If fechaCortePeriodoAValidar < validacionFecha Then
                            archMorosidad = "Se declara que no hay Morosidad en el período"
                        End If
                    End If

                End If

                nodoHoja = "idInfo" & codPaquete & "Paq"
                nodo = getSelectedIMNode(nodoHoja, nodos(idx).Nodes)
                If nodo IsNot Nothing Then
                    ' The code is the text before the first colon, with the 'Paquete de
                    ' información código ' label removed; CShort then converts it for the
                    ' CO_PAQUETE element.
                    textoPaquete = Trim(Mid(nodo.Text, 1, InStr(nodo.Text, ":") - 1))
                    textoPaquete = Mid(textoPaquete, Len("Paquete de información código ") + 1)
                    If Len(textoPaquete) > 0 Then
                        codPaqueteInmuebles = CShort(textoPaquete)
                    End If
                End If

                If archInmuebles <> "" Then
                    ' The property file is always validated first, and its package paqInmuebles
                    ' drives the XML even when tenants are also required.
                    resultado = ValidarArchivoInmuebles(fechaCortePeriodoAValidar, codPaquete, archInmuebles, lineasInmuebles, paqInmuebles)
                    ' ControlAdminXML.hasInquilinosToReport decides whether this fund needs tenant
                    ' and delinquency files at all; when it does not, only the property file
                    ' matters.
                    If ControlAdminXML.hasInquilinosToReport(codPaquete) Then
                        If archInquilinos <> "" Then
                            ' Without a tenant file, the package fails with the missing-tenants
                            ' message further down.
                            resInquilinos = ValidarArchivoInquilinos(codPaquete, archInquilinos, lineasInquilinos, paqInquilinos)
                            ' archMorosidad is either a path or the declared-none literal here;
                            ' either way, the delinquency validator runs.
                            If archMorosidad <> String.Empty Or archMorosidad = "Se declara que no hay Morosidad en el período" Then
                                resMorosidad = ValidarArchivoMorosidad(fechaCortePeriodoAValidar, codPaquete, archMorosidad, lineasMorosidad, paqMorosidad)
                                ' Dir returns an empty string for a file that does not exist, so
                                ' both data files must be on disk before the three results are
                                ' compared.
                                If Dir(archInmuebles, FileAttribute.Normal) <> "" And Dir(archInquilinos, FileAttribute.Normal) <> "" And archMorosidad <> String.Empty Then
                                    If resultado = True And resInquilinos = True And resMorosidad = True Then
                                        Dim rol As Short
                                        ' Order matters: the package node is built first, then the
                                        ' REGULADO node. The REGULADO takes the package as its
                                        ' third child, after CO_REGULADO and TIPO_REGULADO, and
                                        ' GenerarReporteXML relies on that position.
                                        ProcesarPaqCarterasIM2XML(codPaqueteInmuebles, paqInmuebles, paqInquilinos, paqMorosidad, NodoPaquete, carteraIMXML)
                                        ' The role is looked up by fund code and written as
                                        ' TIPO_REGULADO.
                                        rol = ControlAdminXML.getRolRegulado(codPaquete)
                                        NodoRegulado = GenerarReguladoXML(codPaquete, rol, carteraIMXML)
                                        NodoRegulado.AppendChild(NodoPaquete)
                                        carteraIMXMLNode.AppendChild(NodoRegulado)
                                    ElseIf resultado = False And resInquilinos = False Then
                                        mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                                        mensajeValidacion &= " Errores de validación en la Información de Inmuebles e Inquilinos para " & codPaquete & " en " & vbCrLf & vbTab & archInmuebles & vbCrLf & vbTab & archInquilinos & vbCrLf
                                        ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)

                                    ElseIf resultado = False Then
                                        mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                                        mensajeValidacion &= " Errores de validación de Información de Inmuebles para " & codPaquete & " en " & archInmuebles & vbCrLf
                                        ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                                    ElseIf resInquilinos = False Then
                                        mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                                        mensajeValidacion &= " Errores de validación de Información de Inquilinos para " & codPaquete & " en " & archInquilinos & vbCrLf
                                        ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                                    ElseIf resMorosidad = False Then
                                        mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                                        mensajeValidacion &= " Errores de validación de Información de Morosidad para " & codPaquete & " en " & archMorosidad & vbCrLf
                                        ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                                    End If
                                ElseIf Dir(archInmuebles, FileAttribute.Normal) = "" And Dir(archInquilinos, FileAttribute.Normal) = "" Then
                                    ' The validators already logged any missing file in
                                    ' ConvertidorTXT.log; these branches add the summary to the
                                    ' export log.
                                    mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                                    mensajeValidacion &= "El archivo " & archInmuebles & " seleccionado no existe." & vbCrLf & _
                                                        "El archivo " & archInquilinos & " seleccionado no existe." & vbCrLf
                                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                                ElseIf Dir(archInmuebles, FileAttribute.Normal) = "" Then
                                    mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                                    mensajeValidacion &= "El archivo " & archInmuebles & " seleccionado no existe." & vbCrLf
                                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                                ElseIf Dir(archInquilinos, FileAttribute.Normal) = "" Then
                                    mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                                    mensajeValidacion &= "El archivo " & archInquilinos & " seleccionado no existe." & vbCrLf
                                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                                End If
                            Else
                                ' Reached when tenants are required but this package has neither a
                                ' delinquency path nor a declaration of none.
                                mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                                mensajeValidacion &= " - Para " & codPaquete & " se debe proveer un archivo de Morosidad o declarar que no hubo morosidad en el período" & vbCrLf
                                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                            End If
                        Else
                            mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                            mensajeValidacion &= " - Para " & codPaquete & " se debe proveer un archivo de Inquilinos" & vbCrLf
                            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                        End If

                    Else
                        ' caso de reguladores que no reportan inquilinos
                        If resultado = True Then
                            ' For funds without tenants, paqInquilinos and paqMorosidad are still
                            ' Nothing for this package, so only property data goes into the
                            ' PAQUETE.
                            Dim rol As Short
                            ProcesarPaqCarterasIM2XML(codPaqueteInmuebles, paqInmuebles, paqInquilinos, paqMorosidad, NodoPaquete, carteraIMXML)
                            rol = ControlAdminXML.getRolRegulado(codPaquete)
                            NodoRegulado = GenerarReguladoXML(codPaquete, rol, carteraIMXML)
                            NodoRegulado.AppendChild(NodoPaquete)
                            carteraIMXMLNode.AppendChild(NodoRegulado)
                        ElseIf resultado = False Then
                            mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                            mensajeValidacion &= " Errores de validación de Información de Inmuebles para " & codPaquete & " en " & archInmuebles & vbCrLf
                            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                        End If
                    End If
                Else
                    ' A package with no property file fails regardless of its other files.
                    mensajeValidacion &= vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf
                    mensajeValidacion &= " - Para " & codPaquete & " se debe proveer un archivo de Inmuebles" & vbCrLf
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", mensajeValidacion)
                End If
            End If
        Next
        ' Appending the root last makes it the document element, placed after the processing
        ' instruction.
        carteraIMXML.AppendChild(carteraIMXMLNode)

        Return mensajeValidacion
    End Function

    ''' <summary>
    ''' Returns the child whose Name matches key, or Nothing. TreeNodeCollection's string indexer
    ''' returns Nothing when no node matches and compares keys without regard to case. On Error also
    ''' turns any other failure of the late-bound call into Nothing.
    ''' </summary>
    Public Function getSelectedIMNode(ByRef key As String, ByRef nodos As Object) As TreeNode
        Dim tn As TreeNode
        On Error GoTo noHas
        tn = nodos.item(key)
        Return tn
noHas:
        Return Nothing
    End Function


    'todas las Funciones de sólo lectura de la administración
    Public Function GenerarEncabezadoXML(ByVal periodicidad As Short,
                                         ByVal periodo As Short,
                                         ByVal anio As Short,
                                         ByVal version As Integer,
                                         ByRef CoReg As String,
                                         ByRef CoRol As Short,
                                         Optional ByRef documento As XmlDocument = Nothing) As XmlNode
        ' Builds the ENCABEZADO subtree with VERSION, PERIODICIDAD, PERIODO and ANIO, then an
        ' ENCARGADO holding CO_REGULADO and TIPO_REGULADO, and returns it unattached. Nodes belong
        ' to the document that creates them, so callers must pass the document they will append
        ' to. With no document, a private one is used.
        Dim documentoXML As XmlDocument
        Dim encabezadoNode As XmlNode
        Dim encargadoNode As XmlNode
        Dim valorNode As XmlNode
        Dim resultadoNode As XmlNode
        If documento Is Nothing Then
            documentoXML = New XmlDocument
        Else
            documentoXML = documento
        End If

        encabezadoNode = documentoXML.CreateNode(XmlNodeType.Element, "ENCABEZADO", "")

        ' For a Text node, CreateNode ignores the name, so the element created next carries the
        ' tag; the same pattern repeats for every value below.
        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "VERSION", "")
        ' The number becomes text through implicit conversion.
        valorNode.InnerText = version
        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "VERSION", "")
        resultadoNode.AppendChild(valorNode)
        encabezadoNode.AppendChild(resultadoNode)

        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "PERIODICIDAD", "")
        valorNode.InnerText = periodicidad
        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "PERIODICIDAD", "")
        resultadoNode.AppendChild(valorNode)
        encabezadoNode.AppendChild(resultadoNode)

        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "PERIODO", "")
        valorNode.InnerText = periodo
        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "PERIODO", "")
        resultadoNode.AppendChild(valorNode)
        encabezadoNode.AppendChild(resultadoNode)

        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "ANIO", "")
        valorNode.InnerText = anio
        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "ANIO", "")
        resultadoNode.AppendChild(valorNode)
        encabezadoNode.AppendChild(resultadoNode)


        encargadoNode = documentoXML.CreateNode(XmlNodeType.Element, "ENCARGADO", "")
        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "CO_REGULADO", "")
        valorNode.InnerText = Trim(CoReg)
        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "CO_REGULADO", "")
        resultadoNode.AppendChild(valorNode)
        encargadoNode.AppendChild(resultadoNode)
        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "TIPO_REGULADO", "")
        valorNode.InnerText = Trim(CoRol)
        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "TIPO_REGULADO", "")
        resultadoNode.AppendChild(valorNode)
        encargadoNode.AppendChild(resultadoNode)
        encabezadoNode.AppendChild(encargadoNode)
        ' This clears only the local reference; the caller's document and the returned node are
        ' unaffected.
        documentoXML = Nothing
        Return encabezadoNode

    End Function

    ''' <summary>
    ''' Returns an unattached REGULADO element with CO_REGULADO and TIPO_REGULADO as its first two
    ''' children; the caller appends the PAQUETE as the third.
    ''' </summary>
    Public Function GenerarReguladoXML(ByRef CoReg As String, ByRef CoRol As Short, ByRef documento As XmlDocument) As XmlNode
        Dim documentoXML As XmlDocument
        Dim encargadoNode As XmlNode
        Dim valorNode As XmlNode
        Dim resultadoNode As XmlNode


        If documento Is Nothing Then
            documentoXML = New XmlDocument
        Else
            documentoXML = documento
        End If

        encargadoNode = documentoXML.CreateNode(XmlNodeType.Element, "REGULADO", "")
        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "CO_REGULADO", "")
        valorNode.InnerText = Trim(CoReg)
        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "CO_REGULADO", "")
        resultadoNode.AppendChild(valorNode)
        encargadoNode.AppendChild(resultadoNode)
        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "TIPO_REGULADO", "")
        valorNode.InnerText = Trim(CoRol)
        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "TIPO_REGULADO", "")
        resultadoNode.AppendChild(valorNode)
        encargadoNode.AppendChild(resultadoNode)
        GenerarReguladoXML = encargadoNode
    End Function

    ''' <summary>
    ''' Writes one PAQUETE element into paqueteXML: CO_PAQUETE first, then an INMUEBLE for each
    ''' property in package order. Each INMUEBLE holds the property fields whose Is...Null flag is
    ''' False, then an INQUILINO for each of that property's tenants and a MOROSO for each
    ''' delinquency entry. Either the tenant package or the delinquency package may be Nothing, and
    ''' that part is then left out.
    ''' </summary>
    Public Sub ProcesarPaqCarterasIM2XML(ByRef CoPaq As Short,
                                         ByRef paqInmuebles As EntidadPaqInmobiliario,
                                         ByRef paqInquilinos As EntidadPaqInquilinos,
                                         ByRef paqMorosidad As EntidadPaqMorosidad,
                                         ByRef paqueteXML As XmlNode,
                                         Optional ByRef documento As XmlDocument = Nothing)
        Dim documentoXML As XmlDocument
        Dim inmuebleNode As XmlNode
        Dim inquilinoNode As XmlNode
        Dim morosoNode As XmlNode
        Dim valorNode As XmlNode
        Dim resultadoNode As XmlNode
        Dim cantReg As Short
        Dim idx As Short

        If documento Is Nothing Then
            documentoXML = New XmlDocument
        Else
            documentoXML = documento
        End If

        paqueteXML = documentoXML.CreateNode(XmlNodeType.Element, "PAQUETE", "")

        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "CO_PAQUETE", "")
        ' CoPaq is the Short parsed from the Paq node's text.
        valorNode.InnerText = CoPaq
        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "CO_PAQUETE", "")
        resultadoNode.AppendChild(valorNode)
        paqueteXML.AppendChild(resultadoNode)

        ' Property indexes run from 1 to count.
        cantReg = paqInmuebles.count
        idx = 1
        Dim inmueble As EntidadInmueble
        Dim inquilino As EntidadInquilino
        While idx <= cantReg
            inmueble = paqInmuebles.getInmueblePaquete_Index(idx)
            inmuebleNode = documentoXML.CreateNode(XmlNodeType.Element, "INMUEBLE", "")


            ' A field flagged null gets no element at all rather than an empty one.
            If inmueble.IsCoInmuebleNull = False Then
                valorNode = documentoXML.CreateNode(XmlNodeType.Text, "CO_INMUEBLE", "")
                valorNode.InnerText = inmueble.coInmueble
                resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "CO_INMUEBLE", "")
                resultadoNode.AppendChild(valorNode)
                inmuebleNode.AppendChild(resultadoNode)
            End If

            If inmueble.IsFinanciamientoNull = False Then
                valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_FINANCIAMIENTO", "")
                valorNode.InnerText = inmueble.financiamiento
                ' Commas become dots so amounts use a dot as the decimal mark whatever the
                ' machine's culture: 1234,56 is written as 1234.56.
                valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_FINANCIAMIENTO", "")
                resultadoNode.AppendChild(valorNode)
                inmuebleNode.AppendChild(resultadoNode)
            End If

            If inmueble.IsMejorasNull = False Then
                valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_MEJORAS", "")
                valorNode.InnerText = inmueble.mejoras
                valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_MEJORAS", "")
                resultadoNode.AppendChild(valorNode)
                inmuebleNode.AppendChild(resultadoNode)
            End If

            If inmueble.IsPlusvaliaNull = False Then
                valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_PLUSVALIA", "")
                valorNode.InnerText = inmueble.plusvalia
                valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_PLUSVALIA", "")
                resultadoNode.AppendChild(valorNode)
                inmuebleNode.AppendChild(resultadoNode)
            End If

            If inmueble.IsLibrosNull = False Then
                valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_VALOR_LIBROS", "")
                valorNode.InnerText = inmueble.libros
                valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_VALOR_LIBROS", "")
                resultadoNode.AppendChild(valorNode)
                inmuebleNode.AppendChild(resultadoNode)
            End If

            If inmueble.IsCostoNull = False Then
                valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_COSTO", "")
                valorNode.InnerText = inmueble.costo
                valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_COSTO", "")
                resultadoNode.AppendChild(valorNode)
                inmuebleNode.AppendChild(resultadoNode)
            End If

            If inmueble.IsPoOcupacionNull = False Then
                valorNode = documentoXML.CreateNode(XmlNodeType.Text, "PO_OCUPACION", "")
                valorNode.InnerText = inmueble.poOcupacion
                valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "PO_OCUPACION", "")
                resultadoNode.AppendChild(valorNode)
                inmuebleNode.AppendChild(resultadoNode)
            End If

            If inmueble.IsAmpliacionesNull = False Then
                valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_AMPLIACIONES", "")
                valorNode.InnerText = inmueble.ampliaciones
                valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_AMPLIACIONES", "")
                resultadoNode.AppendChild(valorNode)
                inmuebleNode.AppendChild(resultadoNode)
            End If

            If inmueble.IsMoDeterioroNull = False Then
                valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_DETERIORO", "")
                valorNode.InnerText = inmueble.deterioro
                valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_DETERIORO", "")
                resultadoNode.AppendChild(valorNode)
                inmuebleNode.AppendChild(resultadoNode)
            End If

            ' procesar los inquilinos
            Dim collInquilinos As Collection
            If Not paqInquilinos Is Nothing Then
                ' Tenants are looked up by property code, so each tenant appears under the
                ' property it rents.
                collInquilinos = paqInquilinos.getInquilinosByInmueble(inmueble.coInmueble)
                For Each inquilino In collInquilinos
                    inquilinoNode = documentoXML.CreateNode(XmlNodeType.Element, "INQUILINO", "")
                    If inquilino.IsCoInquilinoNull = False Then
                        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "CO_INQUILINO", "")
                        valorNode.InnerText = inquilino.coInquilino
                        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "CO_INQUILINO", "")
                        resultadoNode.AppendChild(valorNode)
                        inquilinoNode.AppendChild(resultadoNode)
                    End If

                    If inquilino.IsRentaNull = False Then
                        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_RENTA", "")
                        valorNode.InnerText = inquilino.renta
                        valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_RENTA", "")
                        resultadoNode.AppendChild(valorNode)
                        inquilinoNode.AppendChild(resultadoNode)
                    End If


                    If inquilino.IsAreaNull = False Then
                        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "CA_AREA", "")
                        valorNode.InnerText = inquilino.area
                        valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "CA_AREA", "")
                        resultadoNode.AppendChild(valorNode)
                        inquilinoNode.AppendChild(resultadoNode)
                    End If

                    If inquilino.IsDeJustificacionNull = False Then
                        valorNode = documentoXML.CreateNode(XmlNodeType.Text, "DE_JUSTIFICACION", "")
                        ' The justification is trimmed again on output, so surrounding spaces
                        ' never reach the XML.
                        valorNode.InnerText = inquilino.deJustificacion.Trim()
                        resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "DE_JUSTIFICACION", "")
                        resultadoNode.AppendChild(valorNode)
                        inquilinoNode.AppendChild(resultadoNode)
                    End If
                    inmuebleNode.AppendChild(inquilinoNode)
                Next
            End If

            ' procesar los morosos
            Dim collMorosos As Collection
            If Not paqMorosidad Is Nothing Then
                Dim moroso As EntidadMoroso
                collMorosos = paqMorosidad.getMorososByInmueble(inmueble.coInmueble)
                ' Delinquency fields have no null flags, so all six elements are always written.
                For Each moroso In collMorosos
                    morosoNode = documentoXML.CreateNode(XmlNodeType.Element, "MOROSO", "")

                    valorNode = documentoXML.CreateNode(XmlNodeType.Text, "CO_INQUILINO", "")
                    valorNode.InnerText = moroso.coInquilino.ToString
                    resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "CO_INQUILINO", "")
                    resultadoNode.AppendChild(valorNode)
                    morosoNode.AppendChild(resultadoNode)

                    valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_CUENTA_COBRAR", "")
                    ' ToString follows the current culture, which is why the comma is swapped for
                    ' a dot right after.
                    valorNode.InnerText = moroso.moCuentaCobrar.ToString
                    valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                    resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_CUENTA_COBRAR", "")
                    resultadoNode.AppendChild(valorNode)
                    morosoNode.AppendChild(resultadoNode)

                    valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_ESTIMACION_INCOBRABLE", "")
                    valorNode.InnerText = moroso.moEstimacionIncobrable.ToString
                    valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                    resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_ESTIMACION_INCOBRABLE", "")
                    resultadoNode.AppendChild(valorNode)
                    morosoNode.AppendChild(resultadoNode)

                    valorNode = documentoXML.CreateNode(XmlNodeType.Text, "MO_CUENTA_ORDEN", "")
                    valorNode.InnerText = moroso.moSaldoCuentaOrden.ToString
                    valorNode.InnerText = valorNode.InnerText.Replace(",", ".")
                    resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "MO_CUENTA_ORDEN", "")
                    resultadoNode.AppendChild(valorNode)
                    morosoNode.AppendChild(resultadoNode)

                    valorNode = documentoXML.CreateNode(XmlNodeType.Text, "NU_DIAS_ANTIGUEDAD", "")
                    valorNode.InnerText = moroso.nuDiasAntiguedad.ToString
                    resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "NU_DIAS_ANTIGUEDAD", "")
                    resultadoNode.AppendChild(valorNode)
                    morosoNode.AppendChild(resultadoNode)

                    valorNode = documentoXML.CreateNode(XmlNodeType.Text, "CO_PROCESO_JUDICIAL", "")
                    valorNode.InnerText = moroso.coProcesoJudicial.ToString
                    resultadoNode = documentoXML.CreateNode(XmlNodeType.Element, "CO_PROCESO_JUDICIAL", "")
                    resultadoNode.AppendChild(valorNode)
                    morosoNode.AppendChild(resultadoNode)

                    inmuebleNode.AppendChild(morosoNode)

                Next
            End If

            ' Tenants and delinquency entries are nested first, so each INMUEBLE is complete when
            ' it joins the package.
            paqueteXML.AppendChild(inmuebleNode)
            idx = idx + 1

        End While

        documentoXML = Nothing
    End Sub

    ''' <summary>
    ''' Summarises a built document. For each REGULADO, it reads the fund code from the first
    ''' child's text and counts the INMUEBLE, INQUILINO and MOROSO nodes inside the third child, the
    ''' PAQUETE. The totals count REGULADO nodes, and REGULADO nodes with at least one tenant or at
    ''' least one delinquency entry.
    ''' </summary>
    Public Function GenerarReporteXML(ByRef carteraIMXML As XmlDocument, ByRef nombre As String) As String
        Dim regulados As XmlNodeList = carteraIMXML.DocumentElement.ChildNodes
        Dim reporte As String = ""
        Dim contRegulados As Short = 0
        Dim contRegInquilinos As Short = 0
        Dim contRegMorosos As Short = 0
        Dim respInquilinos As Boolean
        Dim respMorosos As Boolean

        For Each regulado As XmlNode In regulados
            ' The ENCABEZADO child fails this name test, so only fund nodes are counted.
            If regulado.Name = "REGULADO" Then
                respInquilinos = False
                respMorosos = False
                contRegulados = contRegulados + 1
                ' ChildNodes(0) is CO_REGULADO, and its own first child is the text node, as
                ' GenerarReguladoXML builds it.
                reporte = reporte & " - Regulado o Producto: " & regulado.ChildNodes(0).ChildNodes(0).InnerText & vbCrLf & vbCrLf
                Dim cantRegInm As Decimal = 0
                Dim cantRegInq As Short = 0
                Dim cantRegMor As Short = 0
                ' ChildNodes(2) is the PAQUETE appended by ProcesarArbolCarterasIM; its CO_PAQUETE
                ' and INMUEBLE children are told apart by name.
                For Each paquete As XmlNode In regulado.ChildNodes(2).ChildNodes
                    If paquete.Name = "CO_PAQUETE" Then
                        'Mostrar codigo de paquete
                        reporte = reporte & "  Código de Paquete: " & paquete.ChildNodes(0).InnerText & vbCrLf
                    ElseIf paquete.Name = "INMUEBLE" Then
                        ' cantRegInm is a Decimal counter shown only in the per-fund detail.
                        cantRegInm = cantRegInm + 1
                        For Each inmueble As XmlNode In paquete.ChildNodes
                            If inmueble.Name = "INQUILINO" Then
                                cantRegInq = cantRegInq + 1
                                respInquilinos = True

                            End If
                            If inmueble.Name = "MOROSO" Then
                                cantRegMor = cantRegMor + 1
                                respMorosos = True

                            End If
                        Next
                    End If
                Next
                ' For example, two funds, one with tenants and delinquency entries and one with
                ' properties only, give totals of 2 property files, 1 tenant file and 1
                ' delinquency file.
                If respInquilinos Then
                    contRegInquilinos = contRegInquilinos + 1
                End If
                If respMorosos Then
                    contRegMorosos = contRegMorosos + 1
                End If
                reporte = reporte & "  Número de Inmuebles presentes: " & cantRegInm & vbCrLf & _
                                    "  Número de Inquilinos presentes: " & cantRegInq & vbCrLf & _
                                    "  Número de Morosos presentes: " & cantRegMor & vbCrLf & vbCrLf
            End If
        Next
        ' The header and totals come first, followed by the per-fund detail built in the loop.
        GenerarReporteXML = "Archivo: " & nombre & vbCrLf & vbCrLf

        GenerarReporteXML = GenerarReporteXML & "Número de archivos de Inmuebles exportados: " & contRegulados & vbCrLf
        GenerarReporteXML = GenerarReporteXML & "Número de archivos de Inquilinos exportados: " & contRegInquilinos & vbCrLf
        GenerarReporteXML = GenerarReporteXML & "Número de archivos de Morosidad exportados: " & contRegMorosos & vbCrLf & vbCrLf

        GenerarReporteXML = GenerarReporteXML & reporte

    End Function
    'fin manejo del XML
#End Region

#End Region

End Module
