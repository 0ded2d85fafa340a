' Handles the main form's validation, conversion and start-up work by collecting values from its
' controls and passing them to controller objects: ControlCarterasFondos for portfolios,
' ControlCarterasInmobiliarias for real-estate and tenant files, ControlInfoDocumental for
' documents, ControlBitacora for logs. Validation failures show the ConvertidorTXT log instead of
' a message. Conversion reads a tree of included files (ArbolXML or ArbolIM), has the controller
' build an XmlDocument and a target file name, writes it after asking before overwriting, then
' writes the ConvertidorXML log, shows it and clears the package. Form load sets the UI culture,
' checks the framework and configuration, and may let the user choose a custom configuration file.
' It then loads custom parameters, enables tabs from the shared package counters and restores the
' last origin and destination paths.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports Microsoft.Win32
Imports System.Text

Partial Friend Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only validates the portfolio file and converts nothing. The date stored in FechaDeCartera
    ''' here is the same shared field that iProcesarArchivo later passes to ProcesarArbol.
    ''' </summary>
    Private Sub iValidarArchivoCarteras()
        If ArchOrigenTxt.Text = "" Then
            MsgBox("Debe especificar un archivo de origen para validar.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        End If
        ' Dir returns an empty string when no file matches the path, so a missing source file
        ' stops here before the controller is called.
        If Dir(ArchOrigenTxt.Text, FileAttribute.Normal) = "" Then
            MsgBox("El archivo de origen no existe. Por favor especifique un archivo válido.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        End If

        FechaDeCartera = FechaCartera.Value

        ' A False result gives no message box; the details are expected in the ConvertidorTXT log,
        ' which is shown instead.
        If ControlCarterasFondos.ValidarArchivo(ArchOrigenTxt.Text, FechaDeCartera, 0, Nothing) Then
            MsgBox("La validación del archivo de Carteras ha sido exitosa.", MsgBoxStyle.Information, "Resultado")
        Else
            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
        End If
    End Sub

    ''' <summary>
    ''' Combines the month and day of the selected period item with the year held in
    ''' NuAnoProyectoIM; for example, a period value with month 12 and day 31 becomes day 31 of
    ''' month 12 in that year. A day that does not exist in the target year, such as day 29 of month
    ''' 2 in a non-leap year, makes the Date constructor throw.
    ''' </summary>
    Private Function getFechaCorteCorrectaIMSeleccionada() As Date
        Dim dtaux As Date = CType(PeriodoIMCmbo.SelectedItem.Value, Date)
        Return New Date(NuAnoProyectoIM, dtaux.Month, dtaux.Day)
    End Function


    ''' <summary>
    ''' The checks run in a fixed order: file, year, period, responsible. Only the first missing
    ''' value is reported, and the controller is called only when all four are present.
    ''' </summary>
    Private Sub iValidarArchivoInmuebles()
        Dim pNuNumLineasInmuebles As Short
        Dim pcoResponsable As String = ""

        If ArchOrigenTxt.Text <> "" Then
            If AnoIMCmbo.Text = "" Then
                MsgBox("Debe escoger el Año al que corresponde la información inmobiliaria.", MsgBoxStyle.Exclamation, "Advertencia")
            ElseIf PeriodoIMCmbo.Text = "" Then
                MsgBox("Debe escoger un Periodo de envío.", MsgBoxStyle.Exclamation, "Advertencia")
            ElseIf FondosInmobiliariosCmbo.Text <> "" Then
                ' The responsible code is the trimmed text before the first colon, so "ABC :
                ' Fondo" yields "ABC". If there is no colon, InStr returns 0 and Mid gets a length
                ' of -1, which raises an ArgumentException.
                pcoResponsable = Trim(Mid(FondosInmobiliariosCmbo.Text, 1, InStr(FondosInmobiliariosCmbo.Text, ":") - 1))
                ' Must run before the next line, because getFechaCorteCorrectaIMSeleccionada reads
                ' NuAnoProyectoIM to build the cut-off date. A non-numeric year text makes this
                ' conversion throw.
                NuAnoProyectoIM = CType(AnoIMCmbo.Text, Int16)
                If ControlCarterasInmobiliarias.ValidarArchivoInmuebles(getFechaCorteCorrectaIMSeleccionada(), pcoResponsable, ArchOrigenTxt.Text, pNuNumLineasInmuebles, Nothing) Then
                    MsgBox("La validación del Archivo de Inmuebles ha sido exitosa.", MsgBoxStyle.Information, "Resultado")
                Else
                    ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
                End If
            Else
                MsgBox("Debe escoger un Responsable (SAFI o Fondo) para la Información de Inmuebles a validar.", MsgBoxStyle.Exclamation, "Advertencia")
            End If
        Else
            MsgBox("Debe especificar un archivo de Información de Inmuebles para validar.", MsgBoxStyle.Exclamation, "Atención")
        End If
    End Sub

    ''' <summary>
    ''' Same flow as iValidarArchivoInmuebles, but tenants need only the source file and the
    ''' responsible; no year, period or cut-off date is involved.
    ''' </summary>
    Private Sub iValidarArchivoInquilinos()
        Dim pNuNumLineasInquilinos As Short
        Dim pcoResponsable As String = ""

        If ArchOrigenTxt.Text <> "" Then
            If FondosInmobiliariosCmbo.Text <> "" Then
                ' Same extraction as for properties: the text before the first colon, trimmed,
                ' with the same exception when the combo text has no colon.
                pcoResponsable = Trim(Mid(FondosInmobiliariosCmbo.Text, 1, InStr(FondosInmobiliariosCmbo.Text, ":") - 1))
                If ControlCarterasInmobiliarias.ValidarArchivoInquilinos(pcoResponsable, ArchOrigenTxt.Text, pNuNumLineasInquilinos, Nothing) Then
                    MsgBox("La validación del Archivo de Inquilinos ha sido exitosa.", MsgBoxStyle.Information, "Resultado")
                Else
                    ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
                End If
            Else
                MsgBox("Debe escoger un Responsable (SAFI o Fondo) para la Información de Inquilinos a validar.", MsgBoxStyle.Exclamation, "Advertencia")
            End If
        Else
            MsgBox("Debe especificar un archivo de Información de Inquilinos para validar.", MsgBoxStyle.Exclamation, "Atención")
        End If
    End Sub

    ''' <summary>
    ''' Builds the real-estate package XML. Unlike the portfolio flow, it does not look at
    ''' ArchOrigenTxt; the files come only from the ArbolIM tree. The periodicity, period number and
    ''' year are shared fields set elsewhere in the form.
    ''' </summary>
    Private Sub iProcesarArchivoInmobiliario()
        Dim ErrProc As String = ""
        Dim NArchNuevo As String = ""
        Dim xmlDocument As XmlDocument = Nothing

        If DirDestinoTxt.Text = "" Then
            MsgBox("Debe especificar un directorio destino.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        End If

        If Directory.Exists(DirDestinoTxt.Text) = False Then
            MsgBox("El directorio destino no existe. Por favor, especifique un directorio válido", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        End If

        ' The tree must have a root node, and the next check requires at least one file node under
        ' that first root.
        If ArbolIM.Nodes.Count <= 0 Then
            MsgBox("No ha incluido ninguna archivo de Información de Inmuebles, Inquilinos o Morosidad al paquete.", MsgBoxStyle.Exclamation, "Resultado")
            Exit Sub
        End If

        If ArbolIM.Nodes(0).Nodes.Count <= 0 Then
            MsgBox("No ha incluido ninguna archivo de Información de Inmuebles, Inquilinos o Morosidad al paquete.", MsgBoxStyle.Exclamation, "Resultado")
            Exit Sub
        End If
        ' An empty returned string means success. On success xmlDocument and NArchNuevo, which
        ' start as Nothing and empty, are expected to be filled by ProcesarArbol, because they are
        ' used right afterwards.
        ErrProc = ControlCarterasInmobiliarias.ProcesarArbol(getFechaCorteCorrectaIMSeleccionada(), CoPeriodicidadProyectoIM, NuPeriodoProyectoIM, NuAnoProyectoIM, Trim(DirDestinoTxt.Text), ArbolIM.Nodes, xmlDocument, NArchNuevo)

        If ErrProc = "" Then
            If File.Exists(NArchNuevo) Then
                ' If the user declines, nothing is saved, no log is written and the package stays
                ' in the tree.
                If MsgBox("El archivo destino ya existe, ¿desea sobreescribirlo?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then

                    ' XmlDocument.Save takes its encoding from the document's XML declaration,
                    ' whereas the portfolio flow writes OuterXml through a UTF-8 StreamWriter.
                    xmlDocument.Save(NArchNuevo)
                    ' The log file is created first so that the report from GenerarReporteXML can
                    ' be appended to it. The package is cleared only after the save and the log
                    ' have been written.
                    ControlBitacora.CrearBitacoraIMXML("\ConvertidorXML.log", NArchNuevo)
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", ControlCarterasInmobiliarias.GenerarReporteXML(xmlDocument, NArchNuevo))
                    ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                    iBorrarPaqueteIM()
                End If
            Else
                xmlDocument.Save(NArchNuevo)
                ControlBitacora.CrearBitacoraIMXML("\ConvertidorXML.log", NArchNuevo)
                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", ControlCarterasInmobiliarias.GenerarReporteXML(xmlDocument, NArchNuevo))
                ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                iBorrarPaqueteIM()
            End If
        Else
            ' The error text from ProcesarArbol is not displayed; the ConvertidorXML log is shown
            ' instead.
            ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Writes the property list and the tenant list from the controller into LISTADO_INMUEBLES.txt
    ''' and LISTADO_INQUILINOS.txt in a folder the user picks. Cancelling the dialog leaves sFolder
    ''' empty and ends the method. Both lists are fetched before any file prompt appears.
    ''' </summary>
    Public Sub iExportarEstructuraInmobiliaria()
        Dim sFolder As String
        If FolderDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            sFolder = FolderDlg.SelectedPath
        Else
            sFolder = ""
        End If
        If sFolder = "" Then Exit Sub

        sFolder = sFolder.Trim
        ' Mid(sFolder, Len(sFolder)) returns the last character. A folder path gets a trailing
        ' backslash appended, while a drive root that already ends in one is left unchanged.
        If Mid(sFolder, Len(sFolder)) <> "\" Then sFolder = sFolder & "\"

        Dim ListadoInmueblesfilename As String
        Dim ListadoInquilinosfilename As String
        Dim ListadoInmuebles = ControlCarterasInmobiliarias.ObtenerListaInmuebles
        Dim ListadoInquilinos = ControlCarterasInmobiliarias.ObtenerListaInquilinos

        ListadoInmueblesfilename = sFolder & "LISTADO_INMUEBLES.txt"
        ListadoInquilinosfilename = sFolder & "LISTADO_INQUILINOS.txt"

        Dim writer As System.IO.StreamWriter

        ' When both files exist, one prompt covers both, and answering No writes neither.
        If System.IO.File.Exists(ListadoInmueblesfilename) And System.IO.File.Exists(ListadoInquilinosfilename) Then
            If MsgBox("Los archivos de la lista de Inmuebles e Inquilinos ya existen, ¿desea sobreescribirlos?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then
                ' Passing False opens the file in overwrite mode instead of appending.
                writer = New System.IO.StreamWriter(ListadoInmueblesfilename, False)
                writer.Write((ListadoInmuebles))
                writer.Close()

                writer = New System.IO.StreamWriter(ListadoInquilinosfilename, False)
                writer.Write((ListadoInquilinos))
                writer.Close()
            End If
        ElseIf System.IO.File.Exists(ListadoInmueblesfilename) And Not System.IO.File.Exists(ListadoInquilinosfilename) Then

            If MsgBox("El archivo de la lista de Inmuebles ya existe, ¿desea sobreescribirlo?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then
                writer = New System.IO.StreamWriter(ListadoInmueblesfilename, False)
                writer.Write((ListadoInmuebles))
                writer.Close()
            End If

            writer = New System.IO.StreamWriter(ListadoInquilinosfilename, False)
            writer.Write((ListadoInquilinos))
            writer.Close()
        ElseIf Not System.IO.File.Exists(ListadoInmueblesfilename) And System.IO.File.Exists(ListadoInquilinosfilename) Then

            If MsgBox("El archivo de la lista de Inquilinos ya existe, ¿desea sobreescribirlo?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then
                writer = New System.IO.StreamWriter(ListadoInquilinosfilename, False)
                writer.Write((ListadoInquilinos))
                writer.Close()
            End If

            writer = New System.IO.StreamWriter(ListadoInmueblesfilename, False)
            writer.Write((ListadoInmuebles))
            writer.Close()
        Else
            writer = New System.IO.StreamWriter(ListadoInmueblesfilename, False)
            writer.Write((ListadoInmuebles))
            writer.Close()
            writer = New System.IO.StreamWriter(ListadoInquilinosfilename, False)
            writer.Write((ListadoInquilinos))
            writer.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns False and shows a message when the file is missing; otherwise the result of
    ''' ValidarDocumento is returned. descripcion is passed straight on to that call.
    ''' </summary>
    Public Function iValidarArchivoDocumental(rutaNombreArchivo As String, ByRef descripcion As String) As Boolean
        iValidarArchivoDocumental = True

        If Dir(rutaNombreArchivo, FileAttribute.Normal) = "" Then
            MsgBox("El archivo de origen no existe. Por favor especifique un archivo válido.", MsgBoxStyle.Exclamation, "Atención")
            Return False
        Else
            iValidarArchivoDocumental = ControlInfoDocumental.ValidarDocumento(rutaNombreArchivo, descripcion)
        End If
    End Function

    ''' <summary>
    ''' Converts the portfolio package. It requires both a source file and an existing destination
    ''' directory, and at least one portfolio node under the first root of ArbolXML. The cut-off
    ''' date used is the FechaDeCartera stored by iValidarArchivoCarteras.
    ''' </summary>
    Private Sub iProcesarArchivo()
        Dim ErrProc As String
        Dim NArchNuevo As String = String.Empty
        Dim xmlDocument As XmlDocument = Nothing
        Dim writer As System.IO.StreamWriter

        ' Or evaluates both sides, and either empty text is enough to stop.
        If ArchOrigenTxt.Text = "" Or DirDestinoTxt.Text = "" Then
            MsgBox("Debe especificar un archivo de origen y un directorio destino.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        End If

        If Directory.Exists(DirDestinoTxt.Text) = True Then
            ArbolXML.ExpandAll()
            If ArbolXML.Nodes.Count > 0 Then
                If ArbolXML.Nodes(0).Nodes.Count > 0 Then
                    ErrProc = ControlCarterasFondos.ProcesarArbol(Trim(DirDestinoTxt.Text), ArbolXML.Nodes, FechaDeCartera, xmlDocument, NArchNuevo)
                    If ErrProc = "" Then
                        If File.Exists(NArchNuevo) Then
                            If MsgBox("El archivo destino ya existe, ¿desea sobreescribirlo?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then
                                ' Encoding.UTF8 writes a byte-order mark at the start of the file.
                                ' OuterXml carries no indentation, so the output is a single
                                ' unformatted XML string.
                                writer = New System.IO.StreamWriter(NArchNuevo, False, System.Text.Encoding.UTF8)
                                writer.Write((xmlDocument.OuterXml))
                                writer.Close()
                                ' Same order as the real-estate flow: create the log, append the
                                ' report, show it, then clear the package.
                                ControlBitacora.CrearBitacoraXMLCarteras("\ConvertidorXML.log", NArchNuevo)
                                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", ControlCarterasFondos.GenerarReporteXMLCarteras(xmlDocument, NArchNuevo))
                                ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                                iBorrarPaquete()
                            End If
                        Else
                            writer = New System.IO.StreamWriter(NArchNuevo, False, System.Text.Encoding.UTF8)
                            writer.Write((xmlDocument.OuterXml))
                            writer.Close()

                            ControlBitacora.CrearBitacoraXMLCarteras("\ConvertidorXML.log", NArchNuevo)
                            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", ControlCarterasFondos.GenerarReporteXMLCarteras(xmlDocument, NArchNuevo))
                            ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                            iBorrarPaquete()
                        End If
                    Else
                        ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                        Exit Sub
                    End If
                Else
                    MsgBox("No ha incluido ninguna cartera al proyecto.", MsgBoxStyle.Exclamation, "Resultado")
                    Exit Sub
                End If
            Else
                MsgBox("No ha incluido ninguna cartera al proyecto.", MsgBoxStyle.Exclamation, "Resultado")
                Exit Sub
            End If

        Else
            MsgBox("El directorio destino no existe. Por favor, especifique un directorio válido.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Tab 1 is enabled only when versionConfiguracion is nonzero and numerodePaquetesIM is
    ''' positive. Traced cases: version 0 with 2 packages disables the tab and explains why; version
    ''' 0 with 0 packages, or version 1 with 0 packages, disables it silently; version 1 with 3
    ''' packages enables it.
    ''' </summary>
    Private Sub VerificarIMTAB()
        If versionConfiguracion = 0 And numerodePaquetesIM > 0 Then
            ' Selecting tab 0 after disabling keeps the disabled tab from staying on screen.
            Tabs.TabPages.Item(1).Enabled = False
            Tabs.SelectedIndex = 0
            MsgBox("Según la configuración base actual usted no debe enviar aún información Inmobiliaria por lo que se  ha desahabilitado la pestaña de Fondos Inmobiliarios", MsgBoxStyle.Information, "Información")
        ElseIf versionConfiguracion = 0 Or numerodePaquetesIM = 0 Then
            Tabs.TabPages.Item(1).Enabled = False
            Tabs.SelectedIndex = 0
        Else
            Tabs.TabPages.Item(1).Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Tab 2 follows numerodePaquetesID. In both branches the selection returns to tab 0.
    ''' </summary>
    Private Sub VerificarIDTAB()
        If numerodePaquetesID > 0 Then
            Tabs.TabPages.Item(2).Enabled = True
            Tabs.SelectedIndex = 0
        Else
            Tabs.TabPages.Item(2).Enabled = False
            Tabs.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Tab 3 follows numerodePaquetesPA, and the selection is reset to tab 0.
    ''' </summary>
    Private Sub VerificarPATAB()
        If numerodePaquetesPA > 0 Then
            Tabs.TabPages.Item(3).Enabled = True
            Tabs.SelectedIndex = 0
        Else
            Tabs.TabPages.Item(3).Enabled = False
            Tabs.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Tab 4 follows numerodePaquetesAC, and the selection is reset to tab 0.
    ''' </summary>
    Private Sub VerificarACTAB()
        If numerodePaquetesAC > 0 Then
            Tabs.TabPages.Item(4).Enabled = True
            Tabs.SelectedIndex = 0
        Else
            Tabs.TabPages.Item(4).Enabled = False
            Tabs.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Tab 0 follows numerodePaquetesIC. The selection is set to tab 0 even when that tab has just
    ''' been disabled.
    ''' </summary>
    Private Sub VerificarICTAB()
        If numerodePaquetesIC > 0 Then
            Tabs.TabPages.Item(0).Enabled = True
            Tabs.SelectedIndex = 0
        Else
            Tabs.TabPages.Item(0).Enabled = False
            Tabs.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Tab 6 follows numerodePaquetesIE, and the selection is reset to tab 0.
    ''' </summary>
    Private Sub VerificarIETAB()
        If numerodePaquetesIE > 0 Then
            Tabs.TabPages.Item(6).Enabled = True
            Tabs.SelectedIndex = 0
        Else
            Tabs.TabPages.Item(6).Enabled = False
            Tabs.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the other tab checks, for tab 5 and numerodePaquetesOI, written as a single
    ''' Boolean assignment.
    ''' </summary>
    Private Sub VerificarROII_TAB()
        Tabs.TabPages.Item(5).Enabled = numerodePaquetesOI > 0
        Tabs.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Tab indices map as 0 IC, 1 IM, 2 ID, 3 PA, 4 AC, 5 OI, 6 IE. Each check except the enabled
    ''' branch of VerificarIMTAB resets the selection to tab 0, so after the last call tab 0 is
    ''' always selected.
    ''' </summary>
    Private Sub VerificarTabs()
        VerificarICTAB()
        VerificarIMTAB()
        VerificarIDTAB()
        VerificarPATAB()
        VerificarACTAB()
        VerificarROII_TAB()
        VerificarIETAB()
    End Sub

    ''' <summary>
    ''' Replaces any earlier list with a new one holding these 13 role constants in this order. A
    ''' List does not reject repeats, so equal constants would appear twice.
    ''' </summary>
    Private Sub CargarListaRolesParticipantesPermitidos()
        ListaRolesParticipantesPermitidos = New List(Of Short)
        ListaRolesParticipantesPermitidos.Add(RolSAFI)
        ListaRolesParticipantesPermitidos.Add(RolCUSTODIO)
        ListaRolesParticipantesPermitidos.Add(RolFIDUCIARIO)
        ListaRolesParticipantesPermitidos.Add(RolPUESTOBOLSA)
        ListaRolesParticipantesPermitidos.Add(RolFIDEICTITULARIZ)
        ListaRolesParticipantesPermitidos.Add(RolFIDEICPROY)
        ListaRolesParticipantesPermitidos.Add(RolUNIVERSALIDAD)
        ListaRolesParticipantesPermitidos.Add(RolEMISORNOFINANC)
        ListaRolesParticipantesPermitidos.Add(RolSOCIEDADTITULARIZADORA)
        ListaRolesParticipantesPermitidos.Add(RolSOCIEDADFIDUCIARIA)
        ListaRolesParticipantesPermitidos.Add(RolGRUPOFINANCIERO)
        ListaRolesParticipantesPermitidos.Add(RolORGANIZADORMERCADO)
        ListaRolesParticipantesPermitidos.Add(RolCENTRALANOTACIONENCUENTA)
    End Sub

    Private Sub frmPrincipal_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim ErrConf As String

        ' Only the UI culture changes, which affects resource lookup; CurrentCulture, used for
        ' parsing and formatting such as the year conversion, is left unchanged. Passing False
        ' ignores the user's regional overrides.
        Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("es-CR", False)

        ' An empty or null registry result is treated as a missing framework; the same value is
        ' later shown in PanelAdicional.
        If String.IsNullOrEmpty(Get45PlusFromRegistry) Then
            Dim mensaje = "No tiene instalada la versión .NET Framework 4.5 o superior." &
                       "  Puede descargarlo en Microsoft.com."
            MsgBox(mensaje, vbExclamation)
            iSalir()
        End If

        CargarListaRolesParticipantesPermitidos()

        ErrConf = String.Empty

        MostrarAños()

        Dim inicializadoManualmente As Boolean
        ' ChequeoInicial returns accumulated error text, with empty meaning success, and reports
        ' through inicializadoManualmente whether a custom configuration is in use.
        Dim conf = ControlCarterasFondos.ChequeoInicial(inicializadoManualmente)

        ' Checked right after ChequeoInicial. A null or empty version collection is treated as a
        ' corrupt configuration file, and loading stops.
        If versionesNormativaIM Is Nothing OrElse versionesNormativaIM.Count = 0 Then
            MsgBox(String.Format("El archivo {0} está corrupto y no puede configurarse la etiqueta VersionesValidaciones. Versión del Convertidor: {1}.",
                                 My.Application.Info.DirectoryPath + "\Conf\ConvertidorCarteras.config",
                                 Application.ProductVersion),
                   MsgBoxStyle.Critical, "Configuración")

            iSalir()
            Exit Sub
        End If

        ' On configuration errors the form takes a recovery path and then leaves Load at the Exit
        ' Sub below. That skips custom parameters, the date defaults and the last-used paths.
        If conf <> "" Then
            MsgBox("Se detectaron los siguientes errores de inicialización: " & vbCrLf & conf, MsgBoxStyle.Critical, "Configuración")
            If inicializadoManualmente Then
                MsgBox("Hay un problema con su archivo de configuración personalizado." & vbCrLf & "Descárguelo de la Ventanilla Virtual, guárdelo en su computador y selecciónelo a continuación.", MsgBoxStyle.Exclamation, "Configuración")
                AbrirConfDlgOpen.ShowDialog()
                ' The chosen configuration path is placed in ArchOrigenTxt temporarily and cleared
                ' again after a successful update. If the dialog is cancelled the text stays
                ' empty, and the else branch reports that the program cannot start.
                ArchOrigenTxt.Text = AbrirConfDlgOpen.FileName

                If ArchOrigenTxt.Text <> "" Then
                    If ControlAdminXML.ActualizarConfiguracion(AbrirConfDlgOpen.FileName, ErrConf, ReguladoCmbo, ReguladoDocCmbo, PaqueteCmbo, PaqueteDocCmbo, PeriodoDocCmbo, FondosInmobiliariosCmbo, PaqueteIMCmbo, PeriodoIMCmbo, ReguladoPACmbo, PaquetePACmbo, ReguladoAuxiliarCustodiaCmbo, PaqueteAuxiliarCustodiaCmbo, PaqueteIECombo, PeriodoIECombo, AnoIECombo, ProductosIECombo, Me) Then
                        ArchOrigenTxt.Text = ""
                        MsgBox("El archivo de configuración ha sido actualizado.")
                    Else
                        MsgBox(ErrConf)
                        iSalir()
                    End If
                Else
                    MsgBox("El ConvertidorXML no puede iniciar si no cuenta con la configuración personalizada." & vbCrLf & "El ConvertidorXML se cerrará a continuación.", MsgBoxStyle.Exclamation, "Para su información")
                    iSalir()
                End If
                VerificarTabs()
                MostrarNombreParticipante(DeParticipante)
            Else
                iSalir()
            End If
            Exit Sub
        End If

        numHijos = 1

        ' CargarInversionesEmpresas fills the IE combos only when the custom parameters were read
        ' successfully.
        If LeerParamsPersonalizados(ReguladoCmbo, ReguladoDocCmbo, PaqueteCmbo, PaqueteDocCmbo, PeriodoDocCmbo, FondosInmobiliariosCmbo, PaqueteIMCmbo, PeriodoIMCmbo, ReguladoPACmbo, PaquetePACmbo, ReguladoAuxiliarCustodiaCmbo, PaqueteAuxiliarCustodiaCmbo, Me) Then
            CargarInversionesEmpresas(PaqueteIECombo, PeriodoIECombo, AnoIECombo, ProductosIECombo, "")
        End If

        VerificarTabs()

        MostrarNombreParticipante(DeParticipante)
        ' Now includes the time of day, not only the date.
        FechaCartera.Value = (Now)
        DTPFechaPA.Value = (Now)

        ' Reads the last origin and destination paths after the tabs are set up; any failure is
        ' handled inside LeerParamsConf.
        LeerParamsConf()

        ' With exactly one IM package, it is selected automatically and its periods are loaded
        ' using the text before the first colon. For example, "P01:Paquete" passes "P01"; a text
        ' without a colon passes the whole text.
        If PaqueteIMCmbo.Items.Count = 1 Then
            PaqueteIMCmbo.SelectedIndex = 0
            ControlAdminXML.LlenarPeriodosIM(PeriodoIMCmbo, Split(PaqueteIMCmbo.Text, ":")(0))
        End If

    End Sub

    Private Sub MostrarNombreParticipante(pDeParticipante As String)
        ' The entity name and the framework value returned by the registry check are shown in the
        ' status panels.
        PanelRegulado.Text = "Entidad: " & pDeParticipante
        PanelAdicional.Text = ".Net Framework: " & Get45PlusFromRegistry
    End Sub

    Private Sub LeerParamsConf()

        ' Any runtime error below jumps to err_, and values assigned before the error are kept.
        ' For example, if getUltimaRutaDestino fails, GdirOrigen and the dialog's initial
        ' directory are already set.
        On Error GoTo err_

        GdirOrigen = getUltimaRutaOrigen()
        AbrirCartDlgOpen.InitialDirectory = GdirOrigen
        GdirDestino = getUltimaRutaDestino()
        DirDestinoTxt.Text = GdirDestino
        ' Leaving here stops a successful run from falling through into the error message.
        Exit Sub
err_:
        MsgBox("No se pudo leer el archivo de configuración", MsgBoxStyle.Exclamation, "Parámetros")

    End Sub


End Class
