''' <summary>
''' Writes plain-text log files in the user's temporary folder for each kind of report the program
''' reviews or converts to XML, and opens them for reading. Each CrearBitacora method builds the
''' path by joining the Temp environment variable to the given file name, creates or overwrites that
''' file, and writes a fixed header. The header holds a dash rule, a title, a timestamp and the name
''' of the file that was reviewed or generated. AdjuntarTextoBitacora then appends more text to the
''' same path, and MostrarBitacora opens it in Notepad. Callers are therefore expected to create the
''' header first, append results, and show the log last, passing the same file name to all three;
''' the file name is the only link between the calls, since no state is kept.
''' </summary>
Module ControlBitacora
    'Capitulo VI
    'VI.2
    'HU-SGV-DGC-DCEV-005
    Public Sub CrearBitacoraTXTOperacionesInternacionales(archivoLog As String, ArchivoRevision As String)
        Dim sFic As String
        ' The Temp value and the file name are joined with no separator, so archivoLog must start
        ' with a backslash: with Temp as C:\Temp, "\rev.log" gives C:\Temp\rev.log, while
        ' "rev.log" gives C:\Temprev.log. If the variable is not set, the result is just the file
        ' name, resolved against the current directory.
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        ' This constructor creates the file when absent and truncates it when present, so calling
        ' a Crear method after text was appended wipes the earlier log. Any failure here, such as
        ' a missing folder or a file held open elsewhere, raises an exception to the caller, as
        ' these methods have no error handling.
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA REVISIÓN" & vbCrLf)
        ' No line break follows the timestamp, so the "Archivo ..." text of the next Write
        ' continues on the same line after it. The format gives a two-digit day and month, a
        ' four-digit year and a 24-hour clock, and the slashes take the date separator of the
        ' current culture.
        swAdjuntaLog.Write("     Realizado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo de Operaciones Internacionales: " & ArchivoRevision & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    ''' <summary>
    ''' Same pattern as the revision log above, but titled as a generation result and labelled with
    ''' the name of the produced XML file.
    ''' </summary>
    Public Sub CrearBitacoraXMLOperacionesInternacionales(archivoLog As String, ArchivoGenerado As String)
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA GENERACIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Generado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo XML de Operaciones Internacionales: " & ArchivoGenerado & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    'VI.1 Archivo de carteras
    Public Sub CrearBitacoraTXTCarteras(archivoLog As String, ArchivoRevision As String)
        ' Identical to the international-operations revision log except for the "Archivo de
        ' Carteras" label.
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA REVISIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Realizado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo de Carteras: " & ArchivoRevision & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    'Capitulo XIV 
    'XIV.1 Archivo de Detalle de inmobiliarias
    Public Sub CrearBitacoraInmobiliariaTXT(archivoLog As String, ArchivoRevision As String, sonInmuebles As Boolean)
        ' Unlike the other revision logs, this one also records the program version, and a Boolean
        ' picks which of two file labels is printed.
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        ' True writes the "Inmuebles" label and False the "Inquilinos" label; every other header
        ' line is the same in both branches.
        If sonInmuebles Then
            'escribimos el texto
            swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
            swAdjuntaLog.Write("     RESULTADO DE LA REVISIÓN" & vbCrLf)
            swAdjuntaLog.Write("     Realizado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
            swAdjuntaLog.Write("     Archivo de Inmuebles: " & ArchivoRevision & vbCrLf)
            ' Application.ProductVersion is read from the running assembly, so the log shows which
            ' build performed the review.
            swAdjuntaLog.Write("     Versión de ConvertidorXML utilizada: " & Application.ProductVersion & vbCrLf)
            swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        Else
            'escribimos el texto
            swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
            swAdjuntaLog.Write("     RESULTADO DE LA REVISIÓN" & vbCrLf)
            swAdjuntaLog.Write("     Realizado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
            swAdjuntaLog.Write("     Archivo de Inquilinos: " & ArchivoRevision & vbCrLf)
            swAdjuntaLog.Write("     Versión de ConvertidorXML utilizada: " & Application.ProductVersion & vbCrLf)
            swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        End If

        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    'XIV.2
    Public Sub CrearBitacoraIMXML(archivoLog As String, ArchivoGenerado As String)
        ' Generation log for the real-estate information XML; it takes no flag and writes no
        ' version line, unlike the revision log for the same chapter.
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA GENERACIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Generado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo XML de Información Inmobiliaria: " & ArchivoGenerado & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    'Capitulo XV
    'XV.2 Archivo de Carteras
    Public Sub CrearBitacoraXMLCarteras(archivoLog As String, ArchivoGenerado As String)
        ' Generation log for the portfolio XML, pairing with CrearBitacoraTXTCarteras for the
        ' review step.
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA GENERACIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Generado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo XML de Carteras: " & ArchivoGenerado & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    'Capitulo XVI
    'XVI.1 Auxiliar de Custodia
    Public Sub CrearBitacoraTXTAuxiliarCustodia(archivoLog As String, ArchivoRevision As String)
        ' Revision log for custody auxiliary files; its generation counterpart is
        ' CrearBitacoraXMLAuxiliarCustodia further down.
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA REVISIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Realizado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo Auxiliar de Custodia: " & ArchivoRevision & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    'Capitulo XVI
    'XVI.2 Archivo Documental
    Public Sub CrearBitacoraTXTDocumental(archivoLog As String, ArchivoRevision As String)
        ' Revision log for the documentary file; CrearBitacoraXMLDocumental below writes the
        ' matching generation log.
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA REVISIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Realizado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo Documental: " & ArchivoRevision & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    ''' <summary>
    ''' Generation log for the documents XML, following the same overwrite-then-header pattern.
    ''' </summary>
    Public Sub CrearBitacoraXMLDocumental(archivoLog As String, ArchivoGenerado As String)
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA GENERACIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Generado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo XML de Documentos: " & ArchivoGenerado & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    ''' <summary>
    ''' Revision log for open forward positions; CrearBitacoraXMLPA is its generation counterpart.
    ''' </summary>
    Public Sub CrearBitacoraTXTPA(archivoLog As String, ArchivoRevision As String)
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA REVISIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Realizado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo de Posiciones Abiertas a Plazo: " & ArchivoRevision & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    ''' <summary>
    ''' Generation log for the open forward positions XML.
    ''' </summary>
    Public Sub CrearBitacoraXMLPA(archivoLog As String, ArchivoGenerado As String)
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA GENERACIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Generado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo XML de Posiciones Abiertas a Plazo: " & ArchivoGenerado & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    ''' <summary>
    ''' Generation log for the custody auxiliary XML, matching the revision log
    ''' CrearBitacoraTXTAuxiliarCustodia above.
    ''' </summary>
    Public Sub CrearBitacoraXMLAuxiliarCustodia(archivoLog As String, ArchivoGenerado As String)
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA GENERACIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Generado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo XML de Auxiliar de Custodia: " & ArchivoGenerado & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub

    Public Sub AdjuntarTextoBitacoraAC(archivo As String, texto As String)
    End Sub


    ''' <summary>
    ''' Adds text to the end of the log, or creates the file if it is missing; the text is written
    ''' exactly as given, so the caller must include its own vbCrLf line breaks. The file name needs
    ''' the same leading backslash as in the Crear call.
    ''' </summary>
    Public Sub AdjuntarTextoBitacora(archivo As String, texto As String)
        Try
            Dim sFic As String
            sFic = Environment.GetEnvironmentVariable("Temp") & archivo
            Dim swAdjuntaLog As IO.StreamWriter
            ' True selects append mode; with False this call would erase the header written by the
            ' Crear method.
            swAdjuntaLog = New IO.StreamWriter(sFic, True)
            swAdjuntaLog.Write(texto)
            swAdjuntaLog.Close()
        Catch
            ' The caller is not told of the failure: after the message the method returns normally
            ' and the text is not in the log.
            MsgBox("No se pudo manipular el archivo de Bitácoras.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub


    Public Sub MostrarBitacora(archivo As String)
        Try
            ' The path is wrapped in double quotes (each "" inside the literal yields one quote)
            ' so a Temp folder with spaces reaches Notepad as one argument. Wait is False, so
            ' control returns at once while Notepad stays open.
            Shell("Notepad.exe """ & Environment.GetEnvironmentVariable("Temp") & archivo & """", AppWinStyle.NormalFocus, False)
        Catch
            ' Shell raises an exception when Notepad cannot be started; the user sees this message
            ' and the method ends without opening anything.
            MsgBox("No se pudo abrir el Bloc de Notas de Windows.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End Try

    End Sub

    'BITÁCORA PARA EL ARCHIVO DE INVERSIONES DE EMPRESAS
    Public Sub CrearBitacoraXMLInversiones(archivoLog As String, ArchivoGenerado As String)
        ' Generation log for the company investments XML; its review counterpart is
        ' CrearBitacoraInversionesTXT below.
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA GENERACIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Generado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo XML de Inversiones: " & ArchivoGenerado & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub
    ''' <summary>
    ''' Revision log for the company investments file, with the same header layout as the other TXT
    ''' revision logs and no version line.
    ''' </summary>
    Public Sub CrearBitacoraInversionesTXT(archivoLog As String, ArchivoRevision As String)
        Dim sFic As String
        sFic = Environment.GetEnvironmentVariable("Temp") & archivoLog
        Dim swAdjuntaLog As IO.StreamWriter
        swAdjuntaLog = New IO.StreamWriter(sFic)
        'escribimos el texto
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        swAdjuntaLog.Write("     RESULTADO DE LA REVISIÓN" & vbCrLf)
        swAdjuntaLog.Write("     Realizado el: " & Now.ToString("dd/MM/yyyy HH:mm:ss"))
        swAdjuntaLog.Write("     Archivo de Inversiones de Empresas: " & ArchivoRevision & vbCrLf)
        swAdjuntaLog.Write("-------------------------------------------------------------------------------------------" & vbCrLf)
        'cerramos el archivo
        swAdjuntaLog.Close()
    End Sub
End Module
