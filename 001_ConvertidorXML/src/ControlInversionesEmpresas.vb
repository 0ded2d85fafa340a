Imports System.IO
Imports System.Xml
Imports OfficeOpenXml


Module ControlInversionesEmpresas
    ''' <summary>
    ''' Upper bound of fields accepted per line; the lower bound of 7 is in validarArchivoIE.
    ''' </summary>
    Private Const CANT_COLUMNAS As Integer = 10 'solo se detallan los campos de nombre del tipo de activo, codigo del emisor, el nemotecnico la moneda, unidades, monto neto del producto,monto neto de los ingresos y egresos, total de activos y codigo del vehiculo.
    ''' <summary>
    ''' Constante para almacenar el Catalogo BG_GF
    ''' </summary>
    Private Const CATALOGO_BG_GF As String = "BG_GF"

    ''' <summary>
    ''' Constante para almacenar el número de nivel a evaluar
    ''' </summary>
    Private Const NU_NIVEL_5 As Short = 5

    Private Const NU_NIVEL_6 As Short = 6

    Private Const VERSION_INVERSION As Short = 1

    Private Const FORMATO_FECHA_IE As String = "dd/MM/yyyy"
    Private Const FORMATO_FECHA_IE2 As String = "d/M/yyyy"

    ''' <summary>
    ''' Module-level state shared by validation and XML generation. Periodicity, period and year go
    ''' into the output file name.
    ''' </summary>
    Public fechaDeCorte As Date
    Public CoPeriodicidadIE, NuPeriodoIE, NuAnoIE As Short

    Private nuLinea As Integer = 0
    ''' <summary>
    ''' Holds the last Excel sheet as tab-separated text for validarArchivoIE.
    ''' </summary>
    Public s As New IO.MemoryStream ''''Agregado para procesar archivos.xl


#Region "Validaciones"

    Public Function ValidarFecha(ByVal valor As String, ByVal numLinea As Short, ByRef Desc As String, ByRef valorOK As DateTime) As String
        Dim SalidaError As String
        Try
            Dim bDateParse As Boolean
            Dim formats() As String = {FORMATO_FECHA_IE, FORMATO_FECHA_IE2}

            ' InvariantCulture makes the slash literal and the order day/month/year. For example,
            ' "7/3/2024" is 7 March 2024.
            bDateParse = DateTime.TryParseExact(valor, formats, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, valorOK)
            ' TryParseExact leaves valorOK at DateTime.MinValue (year 1) when parsing fails, so
            ' unparsable text also takes this year-range branch. Accepted years are 1901 to 2100
            ' inclusive.
            If valorOK.Year <= 1900 Or valorOK.Year > 2100 Then
                SalidaError = " - Línea " & numLinea & ": " & "La fecha (" & valor & ") no puede ser anterior al año 2100 o posterior al año 1900." & vbCrLf & vbCrLf
            Else
                If bDateParse Then
                    SalidaError = ""
                Else
                    SalidaError = " - Línea " & numLinea & ": " & "El valor (" & valor & ") identificado como " & Desc & " no es una fecha válida." & vbCrLf & vbCrLf
                End If
            End If
        Catch
            SalidaError = " - Línea " & numLinea & ": " & "El valor (" & valor & ") identificado como " & Desc & " no es una fecha válida." & vbCrLf & vbCrLf
            Exit Try
        End Try
        Return SalidaError
    End Function


    ''' <summary>
    ''' Validates a tab-separated holdings file line by line, logs every error to ConvertidorTXT.log
    ''' and fills PaqInversion with the lines that pass. It returns False when the file is missing,
    ''' has another extension, cannot be opened, has no lines, or any line fails. An .xlsx is read
    ''' through ProcesarArchivoExcel.
    ''' </summary>
    Public Function validarArchivoIE(ByRef ruta As String, ByRef feInversion As Date, Optional ByRef PaqInversion As EntidadPaqInversion = Nothing, Optional ByRef cantLineas As Short = 0) As Boolean
        ' rowInversion is a Short and holds at most 32,767. Counting past that throws
        ' OverflowException.
        Dim rowInversion As Short
        Dim cantColumn As Integer
        Dim registroOK As Boolean = True
        Dim mensajes As String = ""
        Dim lin As String
        Dim correcto As Boolean = True
        Dim lineaInversion As EntidadInversionesTexto
        Dim inversionValida As EntidadInversion
        Dim valoresFechaCorte() As clsFechaCorte = ControlAdminXML.getFechasCorte()
        Dim leerArch As StreamReader
        Dim objArch As New IO.FileInfo(ruta)
        Try
            ' A failure to create the log is only shown to the user; validation still runs.
            ControlBitacora.CrearBitacoraInversionesTXT("\ConvertidorTXT.log", ruta)
        Catch ex As Exception
            'Devuelve un mensaje si no se puede crear la bitacora de errores en el Convertidor
            MessageBox.Show("Imposible crear archivo del informe de resultados por privilegios insuficientes " & ex.Message)
        End Try

        If File.Exists(ruta) Then
            If UCase(Path.GetExtension(ruta)) = ".TXT" Then
                Try
                    'cargar el archivo linea a linea desde una ruta en el explorador de archivos
                    leerArch = New StreamReader(ruta)
                Catch
                    correcto = False

                End Try
            ElseIf UCase(Path.GetExtension(ruta)) = ".XLSX" Then
                ' For .xlsx input ProcesarArchivoExcel turns the workbook at ruta into
                ' tab-separated lines in s, which are read from position 0.
                Try
                    ProcesarArchivoExcel(ruta)
                    s.Position = 0
                    'cargar el archivo linea a linea desde un streamReader
                    leerArch = New StreamReader(s)

                Catch ex As Exception

                    correcto = False
                End Try
            Else
                mensajes = "El archivo seleccionado no es un tipo de archivo válido, por favor seleccionar sólo .txt o .xlsx"
                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
                Return False
            End If

            If correcto Then
                PaqInversion = New EntidadPaqInversion
                cantColumn = 0
                While Not leerArch.EndOfStream
                    lin = leerArch.ReadLine
                    ' Blank lines are skipped without advancing rowInversion. Numbers in messages
                    ' therefore count only non-blank lines and differ from the file's own line
                    ' numbers when blanks are present.
                    If Trim(lin) <> "" Then
                        'Se hace una validación de cuantos campos tiene esa línea de acuerdo con la cantidad de campos de los archivos.
                        cantColumn = ControlInversionesEmpresas.cuenteNcolumnas(lin)
                        ' cuenteNcolumnas returns the tab count plus one. Lines with 7 to
                        ' CANT_COLUMNAS fields are parsed, and all other lines are logged.
                        If cantColumn >= 7 And cantColumn <= CANT_COLUMNAS Then
                            Try
                                lineaInversion = ControlParseInversiones.parseLineaInversionesTexto(lin)
                                validarNulidad(lineaInversion, feInversion, rowInversion, mensajes)
                            Catch ex As Exception
                                lineaInversion = Nothing
                                ' nuLinea holds the number last stored by validarNulidad. It is
                                ' this line's number only if that method had started.
                                mensajes = mensajes & " - Línea " & nuLinea & ": Verifique que no tenga lineas en blanco." & vbCrLf & vbCrLf
                            End Try
                            ' mensajes is cleared after every line, so an empty value here means
                            ' this line raised no error. Only such lines are converted and stored.
                            If mensajes = "" Then
                                'Validar tipo de datos y crear la linea de inversion.
                                inversionValida = validarTipoDatos(lineaInversion, rowInversion, mensajes)
                                If mensajes = "" Then
                                    ' Lines are keyed by rowInversion, their 0-based position
                                    ' among non-blank lines.
                                    PaqInversion.setLineaInversion(rowInversion, inversionValida)
                                End If
                            End If
                        Else
                            mensajes = mensajes & " - Línea " & rowInversion + 1 & ": La cantidad de campos (" & cantColumn.ToString & ") en esta línea de inversion es diferente a " & CANT_COLUMNAS & "." & vbCrLf & vbCrLf
                        End If
                        rowInversion = rowInversion + 1
                        ' An invalid line is logged and marks the file as failed, but reading
                        ' continues so that every line's errors reach the log.
                        If mensajes <> "" Then
                            registroOK = False
                            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
                            mensajes = ""
                        End If
                    End If
                End While

                leerArch.Close()
                ' A file without any non-blank line is rejected.
                If rowInversion = 0 Then
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", " - No se permite cargar archivos sin líneas.")
                    registroOK = False
                End If
            Else
                MsgBox("El archivo seleccionado no se puede abrir o está siendo usado por otra aplicación. Verifique que no esté abierto también en Excel.", MsgBoxStyle.Exclamation, "Archivo bloqueado")
                registroOK = False
            End If
        Else
            mensajes = "El archivo " & ruta & " seleccionado no existe."
            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", mensajes)
            registroOK = False
        End If
        ' cantLineas counts every non-blank line, valid or not.
        cantLineas = rowInversion
        Return registroOK
    End Function


    ''' <summary>
    ''' El número decimal de entrada tiene una parte entera en la que aparece más de N dígitos.
    ''' </summary>
    ''' <param name="valor"></param>
    ''' <param name="DigitosEnteros"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TieneMasDeNDigitosEnteros(ByVal valor As Decimal, ByVal DigitosEnteros As Integer) As Boolean
        ' Example: -1234.56 becomes 1234, which has four digits. Any value whose magnitude is
        ' below 1 counts as one digit ("0").
        Dim numeroSinDecimales As Decimal = Math.Truncate(Math.Abs(valor))
        Dim cantDigitos As Integer = numeroSinDecimales.ToString().Length
        Return cantDigitos > DigitosEnteros
    End Function

    ''' <summary>
    ''' Valida si un número decimal tiene más de N decimales
    ''' </summary>
    ''' <param name="valor"></param>
    ''' <param name="CantDecimales"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TieneMasDeNDecimales(ByVal valor As Decimal, ByVal CantDecimales As Integer) As Boolean
        ' Example with 3 decimals: 1.2345 rounds to 1.235, which differs, so it has too many
        ' decimals. 1.2300 equals 1.230, so trailing zeros do not count.
        Dim valorRedondeado As Decimal = Math.Round(valor, CantDecimales, MidpointRounding.AwayFromZero)
        ' Si el valor original es diferente a su versión redondeada, tiene más de CantDecimales decimales
        Return valor <> valorRedondeado
    End Function

    ''' <summary>
    ''' contar la cantidad de columnas del texto para evitar desfases en el llenado
    ''' </summary>
    ''' <param name="linea"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function cuenteNcolumnas(ByVal linea As String) As Integer
        ' "" gives 1 and "a" & vbTab & "b" & vbTab gives 3.
        Dim valor() As String = linea.Split(Chr(9))
        Return valor.Count()
    End Function

    ''' <summary>
    ''' Verifica que el tipo de título esté en la lista de tipos de título autorizados.
    ''' </summary>
    ''' <param name="valores"></param>
    ''' <param name="valor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function validaTipoTitulo(ByVal valores() As clsTipoTitulo, ByVal valor As String) As Boolean
        Dim i As Short
        Dim encontrado As Boolean = False
        ' The array is scanned up to its first Nothing entry, which must mark the end of the used
        ' part. The comparison ignores case.
        Do While valores(i) IsNot Nothing And encontrado = False
            If UCase(valor) = UCase(valores(i).CoTipoTitulo) Then
                encontrado = True
            End If
            i = i + 1
        Loop
        Return encontrado
    End Function

    ''' <summary>
    ''' La Moneda corresponde al código de la moneda definida en la transacción de Código del ISO, 
    ''' 'Administración de Instrumentos o por la Cámara de Compensación autorizada (ISO 4217). La 
    ''' 'Moneda debe corresponder al monto del Valor del Título, Valor de los Intereses y el Valor 
    ''' 'de los Productos
    ''' </summary>
    ''' <param name="valores"></param>
    ''' <param name="valor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function validaMoneda(ByVal valores As HashSet(Of String), ByVal valor As String) As Boolean
        Dim i As Short
        Dim encontrado As Boolean = False
        Do While Not valores(i) Is Nothing And encontrado = False
            ''La moneda vaya lo que vaya, en el tipo 5- acciones en fondos de inversión, debe ser Und que es un código que no está en la tabla originalmente de Monedas.
            If UCase(valor.Trim) = UCase(valores(i).Trim) Or valores(i).Trim = "UND" Then
                encontrado = True
            End If
            i = i + 1
        Loop
        Return encontrado
    End Function

    Public Function validaEmisorLocal(ByVal pNmEmisorBNV As String) As Boolean
        ' The match is on trimmed text and is case-sensitive.
        Return ControlAdminXML.listaEmisoresLocales.ToList().Any(Function(em) em.NmBNV.Trim() = pNmEmisorBNV.Trim())
    End Function

    ''' <summary>
    ''' Verifica que los campos obligatorios para la línea de inversión no se encuentren vacíos.
    ''' </summary>
    ''' <param name="inversion"></param> Línea de Inversión
    ''' <remarks></remarks>
    Public Sub validarNulidad(ByRef inversion As EntidadInversionesTexto, ByRef feInversion As Date, ByVal numLinea As Short, ByRef mensajes As String)
        ' The caller passes a 0-based row. Adding 1 gives the number shown in messages, and
        ' nuLinea keeps it for messages written outside this method.
        numLinea = numLinea + 1
        nuLinea = numLinea
        Dim correcto As Boolean = False
        Dim entero As Integer
        Dim cuentaParsed As ULong

        If inversion.coTipoTitulo.Trim <> "" Then
            If IsNumeric(inversion.coTipoTitulo.Trim) And (Integer.TryParse(inversion.coTipoTitulo.Trim, entero)) Then
                If Not validaTipoTitulo(ControlAdminXML.tablaTipoTitulo, inversion.coTipoTitulo.Trim) Then
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "El Tipo de Título (" & inversion.coTipoTitulo.Trim & ") no es válido, debe estar en la lista de Tipos de Título autorizados." & vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & " - Línea " & numLinea & ": " & "El Tipo de Título debe ser un dato númerico entero." & vbCrLf & vbCrLf
            End If
        Else
            mensajes = mensajes & " - Línea " & numLinea & ": " & "El Tipo de Título es un campo requerido." & vbCrLf & vbCrLf
        End If
        If inversion.coISIN.Trim <> "" Then
        Else
            ' Title type 4 may leave the ISIN empty. This and the later numeric comparisons of
            ' coTipoTitulo.Trim convert the text to a number. An empty or non-numeric title type
            ' therefore throws here, even though it was already reported above; the exception ends
            ' validarNulidad and is caught in validarArchivoIE.
            If inversion.coTipoTitulo.Trim = 4 Then
            Else
                mensajes = mensajes & " - Línea " & numLinea & ": " & "El código de ISIN es un campo requerido" & vbCrLf & vbCrLf
            End If
        End If

        correcto = False
        If inversion.nmEmisor.Trim <> "" Then
            If inversion.nmEmisor.Trim.Length >= 1 And inversion.nmEmisor.Trim.Length <= 15 Then
                ' Title types 3 to 8 require the issuer to be NA. All operands of And are
                ' evaluated.
                If inversion.coTipoTitulo.Trim >= 3 And inversion.coTipoTitulo.Trim <= 8 And inversion.nmEmisor.Trim.ToUpper() <> "NA" Then
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "El Nemotécnico del Emisor (" & inversion.nmEmisor.Trim & ") debe ser NA para el tipo de título indicado." & vbCrLf & vbCrLf
                ElseIf (inversion.coTipoTitulo.Trim = 1 Or inversion.coTipoTitulo.Trim = 2) Then 'Periodo12, CDPs
                    ' For types 1 and 2 the issuer rule depends on the ISIN prefix. "CR" (any
                    ' case) rejects NA, "00" ties the issuer to the local catalog, and any other
                    ' prefix requires NA. An empty ISIN leaves the issuer checked only for length.
                    If Not String.IsNullOrEmpty(inversion.coISIN) Then
                        If inversion.coISIN.StartsWith("CR", StringComparison.OrdinalIgnoreCase) Then
                            ' Tipo 1 y 2 con ISIN "CR" → el emisor debe ser NA
                            If inversion.nmEmisor.Trim().ToUpper() = "NA" Then
                                mensajes = mensajes & " - Línea " & numLinea & ": " & "El Nemotécnico del Emisor (NA), no está autorizado para el Código ISIN indicado." & vbCrLf & vbCrLf
                            End If

                        ElseIf inversion.coISIN.StartsWith("00") Then ' Tipo 1 y 2 con ISIN que inicia con "00"
                            ' The issuer is the first local issuer, in list order, whose NmBNV
                            ' begins the ISIN after its first two characters. Example: for ISIN
                            ' "00ABC1" and an issuer with NmBNV "ABC", the line must give "ABC" or
                            ' "NA". When no issuer matches, any issuer value passes.
                            Dim isinSinPrefijo As String = inversion.coISIN.Substring(2)
                            Dim nmEmisor = ControlAdminXML.listaEmisoresLocales _
                                .Where(Function(x) isinSinPrefijo.StartsWith(x.NmBNV)) _
                                .Select(Function(x) x.NmBNV) _
                                .FirstOrDefault()

                            If Not String.IsNullOrEmpty(nmEmisor) Then
                                ' Determinar si el emisor coincide con el ISIN decodificado o debe ser NA
                                If nmEmisor = inversion.nmEmisor.Trim() Or inversion.nmEmisor.Trim().ToUpper() = "NA" Then
                                    ' Emisor permitido: el indicado, o NA
                                Else
                                    ' Emisor incorrecto para el ISIN
                                    mensajes = mensajes & " - Línea " & numLinea & ": " & "El Nemotécnico del Emisor (" & inversion.nmEmisor.Trim & ") debe ser NA." & vbCrLf & vbCrLf
                                End If
                            End If
                        Else
                            ' Tipo 1 y 2 con ISIN que NO empieza con CR ni con 00 → el emisor debe ser NA
                            If inversion.nmEmisor.Trim().ToUpper() <> "NA" Then
                                mensajes = mensajes & " - Línea " & numLinea & ": " & "El Nemotécnico del Emisor (" & inversion.nmEmisor.Trim & ") debe ser NA para el tipo de título indicado." & vbCrLf & vbCrLf
                            End If
                        End If

                    End If
                End If
            Else
                mensajes = mensajes & " - Línea " & numLinea & ": " & "El Nemotécnico del Emisor debe ser un valor entre 1 y 15 caracteres." & vbCrLf & vbCrLf
            End If
        Else
            mensajes = mensajes & " - Línea " & numLinea & ": " & "El Nemotécnico del Emisor es un campo requerido." & vbCrLf & vbCrLf
        End If

        If inversion.nmInstrumento.Trim <> "" Then
            If inversion.nmInstrumento.Trim.Length >= 1 And inversion.nmInstrumento.Trim.Length <= 12 Then
                If inversion.coTipoTitulo.Trim = "4" Then  'RPFP condicional
                End If
            Else
                mensajes = mensajes & " - Línea " & numLinea & ": " & "El Nemotécnico del Instrumento debe ser un valor entre 1 y 12 caracteres." & vbCrLf & vbCrLf
            End If
        Else
            mensajes = mensajes & " - Línea " & numLinea & ": " & "El Nemotécnico del Instrumento es un campo requerido." & vbCrLf & vbCrLf
        End If

        correcto = False

        If inversion.coMoneda.Trim <> "" Then
            If inversion.coMoneda.Trim.Length >= 1 And inversion.coMoneda.Trim.Length <= 3 Then
                ' The currency code is compared trimmed and ignoring case.
                If validaMoneda(ControlAdminXML.tablaMonedasROII, inversion.coMoneda.Trim) Then 'solo los códigos de monedas reconocidos
                Else
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "El Código de Moneda (" & inversion.coMoneda.Trim & ") es inválido, debe estar dentro de la lista de monedas autorizados." & vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & " - Línea " & numLinea & ": " & "El Código de Moneda debe ser un valor entre 1 y 3 caracteres." & vbCrLf & vbCrLf
            End If
        Else
            mensajes = mensajes & " - Línea " & numLinea & ": " & "El Código de Moneda es un campo requerido." & vbCrLf & vbCrLf
        End If
        ''Aplica a tipo de títulos 1, 5 y 8
        Dim fechaCorte As Date = fechaDeCorte
        Try
            'de tipo de titulo tipo 1 era (1, 6, 8), a pedido por correo del 16/09/2022 se ordena la validación del algunos datos para tipo de título 1.
            'De tipo 1 se modifica a tipo 5, por solicitud por correo.
            If (inversion.coTipoTitulo.Trim = 1 Or inversion.coTipoTitulo.Trim = 5 Or inversion.coTipoTitulo.Trim = 8) Then
                If Not String.IsNullOrEmpty(inversion.feVencimiento) Then ''solo cuando es deferente de nulo
                    Dim mensaj As String = ""
                    Dim FechaVencOK As DateTime
                    mensaj = ValidarFecha(inversion.feVencimiento, numLinea, "Fecha de Vencimiento", FechaVencOK)
                    If mensaj = "" Then
                        ' A maturity on or before the cut date is still accepted when every day
                        ' from the maturity up to the day before the cut date is a Saturday, a
                        ' Sunday or a date in tablaFeriados. Example: with the cut date on Monday
                        ' the 10th and the maturity on Saturday the 8th, the 8th and 9th are
                        ' weekend days, so no error is raised. A maturity equal to the cut date
                        ' skips the loop and is accepted.
                        If fechaCorte >= FechaVencOK Then
                            Dim fechavalida As Boolean = True
                            Dim fechaAux As Date = FechaVencOK
                            While fechaCorte > fechaAux
                                ' Weekday counts from Sunday by default, so Sunday is 1 and
                                ' Saturday is 7.
                                If Weekday(fechaAux) <> 1 And Weekday(fechaAux) <> 7 Then 'día feriado de Sunday es 1 y Saturday 7
                                    If Not EsFeriado(fechaAux, ControlAdminXML.tablaFeriados) Then fechavalida = False
                                End If
                                fechaAux = DateAdd(DateInterval.Day, 1, fechaAux)
                            End While
                            If Not fechavalida Then 'fecha de vencimiento es menor a la de corte
                                mensajes = mensajes & " - Línea " & numLinea & ": " & "La Fecha de Vencimiento (" & FechaVencOK.ToString("dd-MM-yyyy") & ") debe ser mayor a la Fecha de Corte (" & fechaCorte.ToString("dd-MM-yyyy") & ")." & vbCrLf & vbCrLf
                            End If
                        End If
                    Else
                        mensajes = mensajes & " - Línea " & numLinea & ": " & "La Fecha de Vencimiento (" & Convert.ToDateTime(inversion.feVencimiento.Trim()).ToString("dd-MM-yyyy") & ") no es válida." & vbCrLf & vbCrLf
                    End If
                Else
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "La Fecha de Vencimiento es un campo requerido." & vbCrLf & vbCrLf
                End If
            Else
                If Not String.IsNullOrEmpty(inversion.feVencimiento) Then
                    'El campo debe venir null
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "La Fecha de Vencimiento debe estar vacío." & vbCrLf & vbCrLf
                End If
            End If

        Catch ex As Exception
            mensajes = mensajes & " - Línea " & nuLinea & ": " & "La Fecha de Vencimiento no tiene un valor de correcto de fecha." & vbCrLf & vbCrLf
        End Try


        If inversion.moValorInversion.Trim <> "" Then
            Dim moValorInversion As Decimal
            ' Decimal.TryParse uses the current culture, so which decimal separator is accepted
            ' depends on the machine's regional settings.
            If Decimal.TryParse(inversion.moValorInversion.Trim, moValorInversion) Then
                'validar la cantidad de digitos enteros, menor o igual a 18
                Dim cantErrores As Short = 0
                ' Each failed digit check lowers cantErrores below zero, so the greater-than-zero
                ' test runs only when both the 3-decimal and the 18-integer-digit limits hold.
                ' Example: 1234567.1234 has four decimals and fails.
                If ControlInversionesEmpresas.TieneMasDeNDecimales(moValorInversion, 3) Then
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "El Valor de la Inversión debe ser un valor entre 1 y 3 dígitos en su parte decimal." & vbCrLf & vbCrLf
                    cantErrores = cantErrores - 1
                End If
                If ControlInversionesEmpresas.TieneMasDeNDigitosEnteros(moValorInversion, 18) Then
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "El Valor de la Inversión debe ser un valor entre 1 y 18 dígitos en su parte entera." & vbCrLf & vbCrLf
                    cantErrores = cantErrores - 1
                End If
                If cantErrores >= 0 Then
                    If moValorInversion <= 0 Then
                        mensajes = mensajes & " - Línea " & numLinea & ": " & "El Valor de la Inversión debe ser mayor que cero." & vbCrLf & vbCrLf
                    End If
                End If
            Else
                Dim DiagnosticoRegionalDecimal = CultureInfo.ObtenerDiagnosticoRegionalDecimal(inversion.moValorInversion.Trim)
                mensajes = mensajes & " - Línea " & numLinea & ": " & "El Valor de la Inversión debe ser un valor numérico." & DiagnosticoRegionalDecimal & vbCrLf & vbCrLf
            End If
        Else
            mensajes = mensajes & " - Línea " & numLinea & ": " & "El Valor de la Inversión es un campo requerido" & vbCrLf & vbCrLf
        End If
        ' The products value is optional. Zero is allowed and negatives are not, and it shares the
        ' 3-decimal and 18-digit limits with the investment value.
        If inversion.moValorProductos.Trim <> "" Then
            Dim moValorProductos As Decimal
            If Decimal.TryParse(inversion.moValorProductos.Trim, moValorProductos) Then
                'validar la cantidad de digitos enteros, menor o igual a 18
                If ControlInversionesEmpresas.TieneMasDeNDecimales(moValorProductos, 3) Then
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "El Valor de los Productos debe ser un valor entre 1 y 3 dígitos en su parte decimal." & vbCrLf & vbCrLf
                End If
                If ControlInversionesEmpresas.TieneMasDeNDigitosEnteros(moValorProductos, 18) Then
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "El Valor de los Productos debe ser un valor entre 1 y 18 dígitos en su parte entera." & vbCrLf & vbCrLf
                End If
                If moValorProductos < 0 Then
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "El Valor de los Productos no puede ser negativo." & vbCrLf & vbCrLf
                End If
            Else
                Dim DiagnosticoRegionalDecimal As String = CultureInfo.ObtenerDiagnosticoRegionalDecimal(inversion.moValorProductos.Trim)
                mensajes = mensajes & " - Línea " & numLinea & ": " & "El Valor de los Productos debe ser un valor numérico." & DiagnosticoRegionalDecimal & vbCrLf & vbCrLf
            End If
        End If

        Dim cc2 As New List(Of clsCuentaContable)
        cc2 = ControlAdminXML.listaCuentasContables

        ''Se implementa la validación de las cuentoas contables: modelo y producto de acuerdo
        ''con el niveles en el catálogo y la cuenta no está en la tabla de catálogos, 
        ''sino en la de cuentas contables.
        If inversion.coCuentaModelo.Trim <> "" Then
            If IsNumeric(inversion.coCuentaModelo.Trim) And ULong.TryParse(inversion.coCuentaModelo.Trim, cuentaParsed) Then
                cuentaParsed = CULng(inversion.coCuentaModelo)
                If inversion.coCuentaModelo.Trim.Length >= 1 And inversion.coCuentaModelo.Trim.Length <= 8 Then
                    ' Model accounts must be level-5 entries of catalog BG_GF whose code starts
                    ' with 12 or 16 but not with 128 or 129. The numeric prefixes are compared as
                    ' text, so 1601 passes the prefix filter and 1281 does not.
                    cc2 = cc2.FindAll(Function(cc) cc.NuNivel = NU_NIVEL_5 And cc.CoCatalogo = CATALOGO_BG_GF And (cc.CoCuenta.ToString.StartsWith("12") Or cc.CoCuenta.ToString.StartsWith("16")) And Not cc.CoCuenta.ToString.StartsWith(128) And Not cc.CoCuenta.ToString.StartsWith(129))
                    If cc2.Exists(Function(cc) cc.CoCuenta = cuentaParsed) Then
                    Else
                        mensajes = mensajes & " - Línea " & numLinea & ": " & "El Cuenta Contable (" & inversion.coCuentaModelo.Trim & ") debe estar dentro de los códigos de cuentas autorizados" & vbCrLf & vbCrLf
                    End If
                Else
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "La Cuenta Contable debe ser menor o igual a 8 caracteres" & vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & " - Línea " & numLinea & ": " & "La Cuenta Contable debe ser un campo numérico" & vbCrLf & vbCrLf
            End If
        Else
            mensajes = mensajes & " - Línea " & numLinea & ": " & "La Cuenta Contable es un campo requerido" & vbCrLf & vbCrLf
        End If

        ' The filter above replaced cc2 with a subset, so the full list is reloaded before the
        ' product account is checked.
        cc2 = ControlAdminXML.listaCuentasContables
        If inversion.coCuentaProductos.Trim <> "" Then
            ' Only title type 1 may carry a product account, and it must be a level-6 BG_GF
            ' account starting with 128. For any other type a non-empty value is an error.
            If inversion.coTipoTitulo.Trim = "1" Then 'Periodo12
                If IsNumeric(inversion.coCuentaProductos.Trim) And ULong.TryParse(inversion.coCuentaProductos.Trim, cuentaParsed) Then
                    cuentaParsed = CULng(inversion.coCuentaProductos)
                    If inversion.coCuentaProductos.Trim.Length >= 1 And inversion.coCuentaProductos.Trim.Length <= 8 Then
                        cc2 = cc2.FindAll(Function(cc) cc.NuNivel = NU_NIVEL_6 And cc.CoCatalogo = CATALOGO_BG_GF _
                            And cc.CoCuenta.ToString.StartsWith(128))
                        If cc2.Exists(Function(cc) cc.CoCuenta = cuentaParsed) Then
                        Else
                            mensajes = mensajes & " - Línea " & numLinea & ": " & "El Cuenta Contable del Producto (" & inversion.coCuentaProductos.Trim & ") debe estar dentro de los códigos de cuentas autorizados" & vbCrLf & vbCrLf
                        End If
                    Else
                        mensajes = mensajes & " - Línea " & numLinea & ": " & "La Cuenta Contable del Producto debe ser menor o igual a 8 caracteres" & vbCrLf & vbCrLf
                    End If
                Else
                    mensajes = mensajes & " - Línea " & numLinea & ": " & "La Cuenta Contable del Producto debe ser un campo numérico" & vbCrLf & vbCrLf
                End If
            Else
                mensajes = mensajes & " - Línea " & numLinea & ": " & "La Cuenta Contable del Producto no es un campo requerido" & vbCrLf & vbCrLf
            End If
        Else
            ' With no product account, a products value above zero is an error. Zero, or text that
            ' does not parse, is not reported here.
            If inversion.moValorProductos <> "" Then
                Dim moValorProductos As Decimal
                If (Decimal.TryParse(inversion.moValorProductos, moValorProductos)) Then
                    If (moValorProductos > 0) Then
                        mensajes = mensajes & " - Línea " & numLinea & ": " & "La Cuenta Contable del Producto es un campo requerido si el Monto del Valor de lso Productos es mayor que cero" & vbCrLf & vbCrLf
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Efectua el cálculo del cálculo si la fecha consultada es feriado en Costa Rica
    ''' </summary>
    ''' <param name="fecha">Datetime con la fecha por validar si aplica el feriado</param>
    ''' <param name="valores">Lista de los valores de los feriados, asociado al Id y el valor Fe_feriado</param>
    ''' <returns>True si es feriado, el valores del Id y del Fe_Feriado, False si no es feriado</returns>
    ''' <remarks></remarks>
    Public Function EsFeriado(ByRef fecha As DateTime, ByRef valores() As clsFechaFeriado) As Boolean
        Dim i As Short
        Dim encontrado As Boolean = False
        ' The list is scanned up to its first Nothing entry. Dates are compared with =, so a
        ' holiday matches only when its FeFeriado, time of day included, equals the date being
        ' walked.
        Do While valores(i) IsNot Nothing And encontrado = False
            If fecha = valores(i).FeFeriado Then
                encontrado = True
            End If
            i = i + 1
        Loop
        Return encontrado
    End Function

    ''' <summary>
    ''' Copies the text fields into an EntidadInversion and flags empty ones as null, so the XML
    ''' writer leaves them out. A maturity that parses in neither format is also flagged null.
    ''' Values are copied without trimming.
    ''' </summary>
    Public Function validarTipoDatos(ByVal inversion As EntidadInversionesTexto, ByVal numLinea As Short, ByRef mensajes As String) As EntidadInversion
        Dim inversionOK As New EntidadInversion
        numLinea = numLinea + 1

        If inversion.coTipoTitulo = "" Then
            inversionOK.IsCoTipoTituloNull = True
        Else
            inversionOK.coTipoTitulo = inversion.coTipoTitulo
            inversionOK.IsCoTipoTituloNull = False
        End If

        If inversion.nmEmisor = "" Then
            inversionOK.IsNmEmisorNull = True
        Else
            inversionOK.nmEmisor = inversion.nmEmisor
            inversionOK.IsNmEmisorNull = False
        End If
        If inversion.nmInstrumento = "" Then
            inversionOK.IsNmInstrumentoNull = True
        Else
            inversionOK.nmInstrumento = inversion.nmInstrumento
            inversionOK.IsNmInstrumentoNull = False
        End If
        If inversion.coMoneda = "" Then
            inversionOK.IsCoMonedaNull = True
        Else
            inversionOK.coMoneda = inversion.coMoneda
            inversionOK.IsCoMonedaNull = False
        End If
        If inversion.feVencimiento = "" Then
            inversionOK.IsFeVencimientoNull = True
        Else
            Dim formats() As String = {FORMATO_FECHA_IE, FORMATO_FECHA_IE2}
            Dim feVencimientoInversionOK As DateTime
            If DateTime.TryParseExact(inversion.feVencimiento, formats, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, feVencimientoInversionOK) Then
                inversionOK.feVencimiento = feVencimientoInversionOK
                inversionOK.IsFeVencimientoNull = False
            Else
                inversionOK.IsFeVencimientoNull = True
            End If
        End If
        If inversion.moValorInversion = "" Then
            inversionOK.IsMoValorInversionNull = True
        Else
            inversionOK.moValorInversion = inversion.moValorInversion
            inversionOK.IsMoValorInversionNull = False
        End If
        If inversion.moValorProductos = "" Then
            inversionOK.IsMoValorProductosNull = True
        Else
            inversionOK.moValorProductos = inversion.moValorProductos
            inversionOK.IsMoValorProductosNull = False
        End If
        If inversion.coISIN = "" Then
            inversionOK.IsCoISINNull = True
        Else
            inversionOK.coISIN = inversion.coISIN
            inversionOK.IsCoISINNull = False
        End If
        If inversion.coCuentaModelo = "" Then
            inversionOK.IsCoCuentaModeloNull = True
        Else
            inversionOK.coCuentaModelo = inversion.coCuentaModelo
            inversionOK.IsCoCuentaModeloNull = False
        End If
        If inversion.coCuentaProductos = "" Then
            inversionOK.IsCoCuentaProductosNull = True
        Else
            inversionOK.coCuentaProductos = inversion.coCuentaProductos
            inversionOK.IsCoCuentaProductosNull = False
        End If
        Return inversionOK

    End Function


#End Region 'FIN REGION VALIDACIONES

#Region "XML"


    ''' <summary>
    ''' doble clic nuevamente, formulario de carga de xml con acumulativo de info del informe
    ''' se crea un documento iterando sobre los nodos del treeview
    ''' </summary>
    ''' <param name="rutaDestino">La ruta en la que va a guardarse el archivo
    ''' desde el formulario que lo genera.</param>
    ''' <param name="nodos">nodos a procesar para generar el archivo, contiene las entidades
    ''' bien formadas que servirán para exportar y generar el xml</param>
    ''' <param name="feInversion"></param>
    ''' <returns>El xml completo listo para almacenar en disco.</returns>
    ''' <remarks></remarks>
    Public Function ProcesarArbol(ByRef rutaDestino As String, ByRef nodos As Object, ByRef feInversion As Date, ByRef finalXML As XmlDocument, ByRef NombreArch As String) As String
        Dim Detalle As String
        Dim inversionXML As XmlDocument = Nothing
        ' Only the first root node's children are processed. NombreArch is built inside
        ' rutaDestino, but no file is written here; the document is handed back through finalXML.
        If nodos.count > 0 Then
            Detalle = ProcesarArbolInversiones(nodos(0).Nodes, inversionXML, feInversion)
            ' Appends a trailing backslash so that the file name lands inside the folder.
            If Mid(rutaDestino, Len(rutaDestino)) <> "\" Then
                rutaDestino = rutaDestino & "\"
            End If
            NombreArch = rutaDestino & "IE_" & ControlAdminXML.CoParticipante & "_" & ControlAdminXML.CoRolParticipante & "_" & CoPeriodicidadIE & "_" & NuPeriodoIE & "_" & NuAnoIE & ".xml"
            finalXML = inversionXML ''almacenar el resultado en la variable del nivel superior.
        Else
            Detalle = "No ha sido creado ningún proyecto."
        End If
        Return Detalle
    End Function

    Public Function GenerarEncabezadoXML(ByRef CoReg As String, ByRef CoRol As Short, ByRef feInversion As Date, ByRef CoPeriodicidad As Short) As XmlNode
        Dim inversionXML As New XmlDocument
        Dim laNode As XmlNode
        Dim lText As XmlNode
        Dim lElement As XmlNode

        ' The header is built in its own XmlDocument, so it must be brought in with ImportNode
        ' before being appended to another document.
        laNode = inversionXML.CreateNode(XmlNodeType.Element, "ENCABEZADO", "")
        Dim aNode As XmlNode

        '<FECHA>
        lText = inversionXML.CreateNode(XmlNodeType.Text, "FECHA", "")
        lText.InnerText = feInversion.ToString("yyyy-MM-dd")
        lElement = inversionXML.CreateNode(XmlNodeType.Element, "FECHA", "")
        lElement.AppendChild(lText)
        laNode.AppendChild(lElement)

        '<VERSION>
        lText = inversionXML.CreateNode(XmlNodeType.Text, "VERSION", "")
        lText.InnerText = VERSION_INVERSION
        lElement = inversionXML.CreateNode(XmlNodeType.Element, "VERSION", "")
        lElement.AppendChild(lText)
        laNode.AppendChild(lElement)

        '<PERIODICIDAD>
        lText = inversionXML.CreateNode(XmlNodeType.Text, "PERIODICIDAD", "")
        lText.InnerText = CoPeriodicidad
        lElement = inversionXML.CreateNode(XmlNodeType.Element, "PERIODICIDAD", "")
        lElement.AppendChild(lText)
        laNode.AppendChild(lElement)

        ' PERIODO is the calendar quarter of feInversion, from 1 to 4; for example, 15 August
        ' gives 3. It comes from the date, while the file name uses NuPeriodoIE.
        Dim intPeriodo As Integer = DatePart("q", feInversion, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)  '<PERIODO>
        lText = inversionXML.CreateNode(XmlNodeType.Text, "PERIODO", "")
        lText.InnerText = intPeriodo
        lElement = inversionXML.CreateNode(XmlNodeType.Element, "PERIODO", "")
        lElement.AppendChild(lText)
        laNode.AppendChild(lElement)

        '<ANIO>
        lText = inversionXML.CreateNode(XmlNodeType.Text, "ANIO", "")
        lText.InnerText = feInversion.Year
        lElement = inversionXML.CreateNode(XmlNodeType.Element, "ANIO", "")
        lElement.AppendChild(lText)
        laNode.AppendChild(lElement)

        '<ENCARGADO>
        aNode = inversionXML.CreateNode(XmlNodeType.Element, "ENCARGADO", "")

        '<CO_REGULADO>
        lText = inversionXML.CreateNode(XmlNodeType.Text, "CO_REGULADO", "")
        lText.InnerText = Trim(CoReg)
        lElement = inversionXML.CreateNode(XmlNodeType.Element, "CO_REGULADO", "")
        lElement.AppendChild(lText)
        aNode.AppendChild(lElement)

        '<TIPO_REGULADO>
        lText = inversionXML.CreateNode(XmlNodeType.Text, "TIPO_REGULADO", "")
        lText.InnerText = Trim(CoRol)
        lElement = inversionXML.CreateNode(XmlNodeType.Element, "TIPO_REGULADO", "")
        lElement.AppendChild(lText)
        aNode.AppendChild(lElement)

        laNode.AppendChild(aNode) '</ENCARGADO>
        Return laNode

    End Function

    Public Function GenerarReguladoXML(ByRef CoReg As String, ByRef CoRol As Short, Optional ByRef documento As XmlDocument = Nothing) As XmlNode
        Dim inversionXML As XmlDocument
        If documento Is Nothing Then
            inversionXML = New XmlDocument
        Else
            inversionXML = documento
        End If

        Dim aNode As XmlNode
        Dim lText As XmlNode
        Dim lElement As XmlNode


        ' The nodes are created in the given document, so the caller can append them without
        ' importing. Without a document, a new one owns them.
        aNode = inversionXML.CreateNode(XmlNodeType.Element, "REGULADO", "")

        lText = inversionXML.CreateNode(XmlNodeType.Text, "CO_REGULADO", "")
        lText.InnerText = Trim(CoReg)
        lElement = inversionXML.CreateNode(XmlNodeType.Element, "CO_REGULADO", "")
        lElement.AppendChild(lText)
        aNode.AppendChild(lElement)
        '<TIPO_REGULADO>
        lText = inversionXML.CreateNode(XmlNodeType.Text, "TIPO_REGULADO", "")
        lText.InnerText = Trim(CoRol)
        lElement = inversionXML.CreateNode(XmlNodeType.Element, "TIPO_REGULADO", "")
        lElement.AppendChild(lText)
        aNode.AppendChild(lElement)
        Return aNode
    End Function

    Public Function GenerarReguladoXMLInversiones(ByRef CoReg As String, ByRef CoRol As Short, ByRef VeR As String, Optional ByRef ReqCap As String = "", Optional ByRef documento As XmlDocument = Nothing) As XmlNode
        Dim aNode As XmlNode

        Dim regFinal As XmlDocument
        If (documento Is Nothing) Then
            regFinal = New XmlDocument
        Else
            regFinal = documento
        End If
        ' The returned REGULADO node belongs to regFinal, which is documento when one is given.
        aNode = GenerarReguladoXML(CoReg, CoRol, regFinal)


        Return aNode

    End Function

    Public Sub ProcesarPaqInversiones2XML(ByRef coPaq As Short, ByRef paqInversion As EntidadPaqInversion, ByRef paqueteXML As XmlNode, Optional ByRef documento As XmlDocument = Nothing)
        Dim nodoLinea As XmlNode
        Dim ne As XmlNode
        Dim ne2 As XmlNode
        Dim paqXml As XmlDocument
        If documento Is Nothing Then
            paqXml = New XmlDocument
        Else
            paqXml = documento
        End If

        '<PAQUETE>
        paqueteXML = paqXml.CreateNode(XmlNodeType.Element, "PAQUETE", "")
        '<CO_PAQUETE>
        ne = paqXml.CreateNode(XmlNodeType.Text, "CO_PAQUETE", "")
        ne.InnerText = coPaq
        ne2 = paqXml.CreateNode(XmlNodeType.Element, "CO_PAQUETE", "")
        ne2.AppendChild(ne)
        paqueteXML.AppendChild(ne2)

        ' Elements are written in a fixed order, and any field flagged null is left out of its
        ' LINEA_INVERSION.
        For Each linea In paqInversion.Lineas
            nodoLinea = paqXml.CreateNode(XmlNodeType.Element, "LINEA_INVERSION", "")
            '<LINEA_INVERSION_co_tipo_titulo>
            If Not linea.IsCoTipoTituloNull Then
                ne = paqXml.CreateNode(XmlNodeType.Text, "CO_TIPO_TITULO", "")
                ne.InnerText = linea.coTipoTitulo
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "CO_TIPO_TITULO", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If

            If Not linea.IsCoISINNull Then
                ne = paqXml.CreateNode(XmlNodeType.Text, "CO_ISIN", "")
                ne.InnerText = linea.coISIN
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "CO_ISIN", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If

            If Not linea.IsNmEmisorNull Then 'nmemisor
                ne = paqXml.CreateNode(XmlNodeType.Text, "NM_EMISOR", "")
                ne.InnerText = linea.nmEmisor
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "NM_EMISOR", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If
            If Not linea.IsNmInstrumentoNull Then 'nminstrumento
                ne = paqXml.CreateNode(XmlNodeType.Text, "NM_INSTRUMENTO", "")
                ne.InnerText = linea.nmInstrumento
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "NM_INSTRUMENTO", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If
            If Not linea.IsCoMonedaNull Then 'codmoneda
                ne = paqXml.CreateNode(XmlNodeType.Text, "CO_MONEDA", "")
                ne.InnerText = linea.coMoneda
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "CO_MONEDA", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If
            If Not linea.IsFeVencimientoNull Then 'fevencimiento
                ne = paqXml.CreateNode(XmlNodeType.Text, "FE_VENCIMIENTO", "")
                ' Dates are written in ISO form, yyyy-MM-dd.
                ne.InnerText = linea.feVencimiento.ToString("yyyy-MM-dd")
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "FE_VENCIMIENTO", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If
            If Not linea.IsMoValorInversionNull Then
                ne = paqXml.CreateNode(XmlNodeType.Text, "MO_VALOR_INVERSION", "")
                ne.InnerText = linea.moValorInversion
                ' The Decimal is written without group separators in the current culture, and a
                ' decimal comma is turned into a dot, so 1500,25 is written as "1500.25".
                ne.InnerText = ne.InnerText.Replace(",", ".")
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "MO_VALOR_INVERSION", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If
            If Not linea.IsMoValorProductosNull Then
                ne = paqXml.CreateNode(XmlNodeType.Text, "MO_VALOR_PRODUCTOS", "")
                ne.InnerText = linea.moValorProductos
                ne.InnerText = ne.InnerText.Replace(",", ".")
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "MO_VALOR_PRODUCTOS", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If
            If Not linea.IsCoCuentaModeloNull Then
                ne = paqXml.CreateNode(XmlNodeType.Text, "CO_CUENTA_MODELO", "")
                ne.InnerText = linea.coCuentaModelo
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "CO_CUENTA_MODELO", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If
            If Not linea.IsCoCuentaProductosNull Then
                ne = paqXml.CreateNode(XmlNodeType.Text, "CO_CUENTA_PRODUCTOS", "")
                ne.InnerText = linea.coCuentaProductos
                ne2 = paqXml.CreateNode(XmlNodeType.Element, "CO_CUENTA_PRODUCTOS", "")
                ne2.AppendChild(ne)
                nodoLinea.AppendChild(ne2)
            End If

            paqueteXML.AppendChild(nodoLinea)
        Next
        paqXml = Nothing

    End Sub
    ''' <summary>
    ''' Procesa los nodos de un proyecto de inversiones y retorna
    ''' un XML generado a partir de ellos.
    ''' </summary>
    ''' <param name="nodos">Los elementos de un documento justo a partir de la posición del
    ''' columna de los archivos de los diferentes tipos de instrumentos de VALORES.
    ''' </param> 
    ''' <param name="inversionXML">El XmlDocument padre en donde serán insertados los nodos.
    ''' Se envía por referencia se asume un valor nulo inical. Retornará el padre en
    ''' caso de no ser insertado fuera del método primario.</param>
    ''' <param name="feInversion"></param>
    ''' <returns>El nuevo documento XmlDocument con los datos insertados.</returns>
    ''' <remarks></remarks>
    Public Function ProcesarArbolInversiones(ByRef nodos As System.Windows.Forms.TreeNodeCollection, ByRef inversionXML As XmlDocument, ByRef feInversion As Date) As String
        Dim ne As XmlNode
        Dim nodoRegulado As XmlNode
        Dim rutaArchIE As String
        Dim CoPaq As Short
        Dim nPaqs As String
        Dim CoRegulado As String
        Dim detalle As String = String.Empty
        Dim coRol As Short
        Dim paqInversion As EntidadPaqInversion = Nothing
        Dim ValorRiesgo As String
        Dim RCapital As String
        ' inversionXML is always replaced by a new document, whatever the caller passed in.
        inversionXML = New XmlDocument
        Dim procInstrucXML As XmlProcessingInstruction = inversionXML.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'")
        inversionXML.AppendChild(procInstrucXML)
        Dim finalNode As XmlNode = inversionXML.CreateNode(XmlNodeType.Element, "INVERSIONESEMPRESAS", "")

        Dim encabNode As XmlNode = GenerarEncabezadoXML(ControlAdminXML.CoParticipante, ControlAdminXML.CoRolParticipante, feInversion, CoPeriodicidadIE)
        finalNode.AppendChild(inversionXML.ImportNode(encabNode, True))
        ControlBitacora.CrearBitacoraXMLInversiones("\ConvertidorXML.log", "Todos los archivos del proyecto")
        'creación de un nodo NODOREGULADO, a efectos de ubicar dentro del mismo identificadores relativos al proyecto de inversiones.
        For i As Short = 0 To nodos.Count - 1 'luego recorrer los nodos secundarios que contienen los paquetes
            ' Package nodes are recognized by "idPaquete" in their Name, and their children are
            ' read by position. Child 0 is "Ubicación: " plus the file path, and child 1 holds the
            ' line count after its first colon. Child 2 holds the value at risk, and child 3 the
            ' capital requirement for roles 4 and 5.
            If InStr(nodos(i).Name, "idPaquete") > 0 Then ''buscar los nodos de paquetes para procesar, siempre tendrán esa característica textual 
                rutaArchIE = Mid(nodos(i).Nodes(0).Text, Len("Ubicación: ") + 1)
                nPaqs = nodos(i).Nodes(1).Text.Split(":")(1).Trim
                Dim res As Object
                ' With a count of zero the file is not read and an empty package is written.
                If CInt(nPaqs) > 0 Then
                    res = validarArchivoIE(rutaArchIE, feInversion, paqInversion)
                Else
                    res = True
                    paqInversion = New EntidadPaqInversion
                End If

                'para efectuar la carga interior de paquetes
                If res = True Then
                    Dim nmArch() As String
                    ' Splitting the Name on "_" gives the package code at index 1 and the
                    ' regulated code at index 2. CShort throws when index 1 is not a number.
                    nmArch = nodos(i).Name.Split("_")
                    CoRegulado = nmArch(2)
                    CoPaq = CShort(nmArch(1))

                    ProcesarPaqInversiones2XML(CoPaq, paqInversion, ne, inversionXML)
                    coRol = ControlAdminXML.getRolRegulado(CoRegulado)

                    ValorRiesgo = ""
                    RCapital = ""
                    'se migra el VeR y Req de Capital del XML al regulado
                    ValorRiesgo = Mid(nodos(i).Nodes(0).NextNode.NextNode.Text, Len("Valor en Riesgo: ") + 1)
                    If coRol = RolRegulado.Puesto Or coRol = RolRegulado.SAFI Then
                        'También aplica para Valores.
                        RCapital = Mid(nodos(i).Nodes(0).NextNode.NextNode.NextNode.Text, Len("Requerimiento de Capital: ") + 1)

                    End If
                    nodoRegulado = GenerarReguladoXMLInversiones(CoRegulado, coRol, ValorRiesgo, RCapital, inversionXML)
                    nodoRegulado.AppendChild(ne)

                    finalNode.AppendChild(inversionXML.ImportNode(nodoRegulado, True))
                Else
                    Dim errPaq As String = vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf _
                    & " Errores en operaciones de " & rutaArchIE & vbCrLf
                    detalle = detalle & errPaq
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", errPaq)


                End If

            End If
        Next
        ' The root element is appended last, after all its children are in place.
        inversionXML.AppendChild(finalNode)
        Return detalle
    End Function

    Public Function GenerarReporteXMLInversiones(ByRef inversionXML As XmlDocument, ByRef nombre As String) As String
        Dim res As String
        Dim lista As String
        Dim i, j As Short
        Dim nodo As XmlNode
        Dim nodoPaq As XmlNode

        Dim listaNodos As XmlNodeList = inversionXML.DocumentElement.ChildNodes
        lista = ""
        i = 0
        For Each nodo In listaNodos
            ' Only REGULADO children are counted, so the header is skipped. Each one is expected
            ' to hold CO_REGULADO first and PAQUETE last, and only its LINEA_INVERSION children
            ' are counted.
            If nodo.Name = "REGULADO" Then
                i = i + 1
                lista = lista & " - Regulado o Producto: " & nodo.ChildNodes.Item(0).ChildNodes.Item(0).InnerText & vbCrLf & vbCrLf
                j = 0
                For Each nodoPaq In nodo.ChildNodes.Item(nodo.ChildNodes.Count - 1).ChildNodes
                    If nodoPaq.Name = "CO_PAQUETE" Then
                        lista = lista & "  Código de Paquete: " & nodoPaq.ChildNodes.Item(0).InnerText & vbCrLf
                    ElseIf nodoPaq.Name = "LINEA_INVERSION" Then
                        j = j + 1
                    End If
                Next
                lista = lista & "  Número de Inversiones presentes: " & j & vbCrLf & vbCrLf
            End If
        Next
        res = "Archivo: " & nombre & vbCrLf & vbCrLf
        res = res & "Número de archivos de inversiones exportadas: " & i & vbCrLf & vbCrLf
        res = res & lista
        Return res
    End Function
#End Region
    ''' <summary>
    ''' Establece la fecha de corte utilizada en la validación de las fechas
    ''' </summary>
    ''' <param name="fechaCorte"></param>
    ''' <remarks></remarks>
    Public Sub establecerFechaCorte(ByVal fechaCorte As String)
        ' Convert.ToDateTime reads the text in the current culture and throws when it is not a
        ' date. This must run before validarArchivoIE so that maturity checks compare against this
        ' date.
        fechaDeCorte = System.Convert.ToDateTime(fechaCorte)
    End Sub
    Public Function ObtenerStreamDesdeArchivo(rutaArchivo As String) As IO.Stream
        If Not File.Exists(rutaArchivo) Then
            Throw New FileNotFoundException("El archivo especificado no existe.", rutaArchivo)
        End If
        ' FileShare.Read admits other readers, but opening fails with IOException while another
        ' process holds the file open for writing.
        Return New FileStream(rutaArchivo, FileMode.Open, FileAccess.Read, FileShare.Read)
    End Function
    Public Sub ProcesarArchivoExcel(rutaArchivo As String)
        Dim archivo As IO.Stream = ObtenerStreamDesdeArchivo(rutaArchivo)
        Dim paquete As New ExcelPackage(archivo)
        archivo.Close()
        Dim nombreArchivoLog As String = rutaArchivo
        Dim libro As ExcelWorkbook = paquete.Workbook
        ' Only the first worksheet is read. Dimension covers the used range, and rows and columns
        ' are walked from 1.
        Dim hoja As ExcelWorksheet = libro.Worksheets.First()
        Dim totalColumnas As Integer = hoja.Dimension.[End].Column
        Dim totalFilas As Integer = hoja.Dimension.[End].Row
        ' Each call replaces s with the lines of this workbook.
        s = New IO.MemoryStream
        Dim escritor As New StreamWriter(s)
        For fila As Integer = 1 To totalFilas
            For columna As Integer = 1 To totalColumnas
                ' Every column but the last writes its text plus a tab, and an empty cell writes
                ' only a tab, while the last writes only its text, so every row yields
                ' totalColumnas fields, as a text line does.
                If columna = totalColumnas Then
                    If hoja.Cells(fila, columna).Value IsNot Nothing Then
                        ' Text is the cell's displayed, formatted value, so dates reach
                        ' ValidarFecha in the format shown in the sheet.
                        escritor.Write(hoja.Cells(fila, columna).Text)
                    End If
                Else
                    If hoja.Cells(fila, columna).Value IsNot Nothing Then
                        escritor.Write(hoja.Cells(fila, columna).Text & vbTab)
                    Else
                        escritor.Write(vbTab)
                    End If
                End If
            Next
            escritor.WriteLine()
        Next
        ' The writer is flushed but left open, because closing it would also close s. s is left
        ' positioned at its end, and validarArchivoIE rewinds it before reading.
        escritor.Flush()
        paquete.Dispose()
    End Sub
End Module
