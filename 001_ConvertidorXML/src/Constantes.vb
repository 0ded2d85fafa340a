' Holds the program's shared constants: log and configuration file paths, fixed file names and
' extensions, XML node ids, array size limits, role codes, labels and message templates. Nothing
' here runs; other modules read these values, and GetTagsVersiones appends RUTA_CONF to the
' application directory to load its version list.
Imports System
Imports System.Windows.Forms

Module Constantes

    ''' <summary>
    ''' These begin with a backslash, like the Conf paths below, which is the form needed to append
    ''' them straight onto a directory path such as the application directory.
    ''' </summary>
    Public Const ARCH_RESULTADOS_TXT As String = "\ConvertidorTXT.log"
    Public Const ARCH_RESULTADOS_XML As String = "\ConvertidorXML.log"
    Public Const MaxProductos As Short = 50

    ''' <summary>
    ''' Bare file names, with no leading backslash, unlike the log and Conf paths.
    ''' </summary>
    Public Const ARCHIVOLISTAINMUEBLE As String = "LISTADO_INMUEBLES.txt"
    Public Const ARCHIVOLISTAINQUILINO As String = "LISTADO_INQUILINOS.txt"
    Public Const prefijoInmobiliaria As String = "IM"
    ''' <summary>
    ''' The extensions are not all in one letter case: .TXT, .XLSX and .CSV are upper case while
    ''' .xml is lower case, so matching a real file name against them depends on how the comparison
    ''' treats case.
    ''' </summary>
    Public Const extensionTXT As String = ".TXT"
    Public Const extensionXML As String = ".xml"
    Public Const idNodoPadre As String = "idPadre"
    Public Const idNodoPaquete As String = "idPaquete"
    Public Const idNodoInfo As String = "idInfo"
    Public Const VERSION_CARTERA As Short = 1

    Public Const PERIODICIDAD_IM As Short = 4

    Public Const ENC_LINEA As String = " - Línea "
    Public Const ENC_ADVERTENCIA_INMUEBLES As String = " - En Archivo de Inmuebles"
    Public Const ENC_ADVERTENCIA_INQUILINOS As String = " - En Archivo de Inquilinos"
    ''' <summary>
    ''' Two CR-LF pairs, so text ending with this leaves a blank line after it.
    ''' </summary>
    Public Const FIN_LINEA As String = vbCrLf + vbCrLf

    ''' Ruta de archivo de configuración
    Public Const RUTA_CONF As String = "\Conf\ConvertidorCarteras.config"
    ''' Ruta de archivo de reguldados
    Public Const RUTA_REGULADOS As String = "\Conf\Regulados.config"
    ''' Ruta de archivo de esquema xsd de reguldados
    Public Const RUTA_ESQUEMA_REGULADOS_CONF As String = "\Conf\Regulados.xsd"
    ''' Ruta del archivo de ayuda
    Public Const RUTA_AYUDA As String = "\Ayuda\ConvertidorXML.chm"
    ''' Carpeta temporal
    Public Const FOLDER_TEMP As String = "Temp"
    ''' <summary>
    ''' Evaluates to Temp\Regulados.config, with no leading backslash, so it joins onto a directory
    ''' differently from the backslash-prefixed paths above.
    ''' </summary>
    Public Const RUTA_TEMP_REGULADOS As String = FOLDER_TEMP & "\Regulados.config"

    '''''''''''''''''''''Cantidades maximas filas
    Public Const MAX_ARREGLO_PEQ As Short = 370
    ''' <summary>
    ''' Declared Short, so any of these row limits must stay at or below 32767 unless the type
    ''' changes.
    ''' </summary>
    Public Const MAX_ARREGLO_MED As Short = 5000
    Public Const MAX_ARREGLO_GRA As Short = 10000

    '''''''''''''' Constantes para la rol de la persona Jurídica en la jurídica .. fuente:  SelectRolesXCliente
    Public Const RolSAFI As Short = 5
    ''' <summary>
    ''' Role codes are compared as numbers, so each must stay distinct; all the role values in this
    ''' module currently differ.
    ''' </summary>
    Public Const RolFIDUCIARIO As Short = 12
    Public Const RolPUESTOBOLSA As Short = 4
    Public Const RolCUSTODIO As Short = 18
    Public Const RolFIDEICPROY As Short = 28
    Public Const RolFIDEICTITULARIZ As Short = 29
    Public Const RolUNIVERSALIDAD As Short = 30
    Public Const RolEMISORNOFINANC As Short = 1 'Jurídica o Natural

    Public Const RolSOCIEDADTITULARIZADORA As Short = 26
    Public Const RolSOCIEDADFIDUCIARIA As Short = 27

    Public Const RolORGANIZADORMERCADO As Short = 19
    Public Const RolCENTRALANOTACIONENCUENTA As Short = 31

    Public Const separadorCmbo As String = ":"

    ''''''''''' LABELs de nodos principales
    Public Const DescNODORUTA As String = "Ubicación: " 'No usado en general, usado para justificarlo en el xls
    ''' <summary>
    ''' Each label ends in a space so a value can be appended directly after it.
    ''' </summary>
    Public Const DescNODOPAQUETE As String = "Paquete de información código "
    Public Const DescNODO_VER As String = "Valor en Riesgo: "
    Public Const DescNODO_REQCAPITAL As String = "Requerimiento de Capital: "
    'Pre-juntainventarios
    Public Const UBICACIONINMUEBLE As String = "Ubicación Archivo Inmuebles: "
    Public Const UBICACIONINQUILINO As String = "Ubicación Archivo Inquilino: "
    Public Const UBICACIONMOROSIDAD As String = "Ubicación Archivo Morosidad: "
    Public Const UBICACIONMOROSIDADVACIO As String = "Se declara que no hay Morosidad en el período"

    'Juntainventarios
    Public Const KEYPARTINMUEBLE As String = "Inmuebles"
    Public Const KEYPARTINQUILINO As String = "Inquilinos"
    Public Const KEYPARTMOROSIDAD As String = "Morosidad"
    Public Const KEYPARTPAQUETE As String = "Paq"

    ''' <summary>
    ''' Two-letter information-type codes; GetTagsVersiones with a prefix keeps version entries
    ''' whose Id starts with the given text regardless of case.
    ''' </summary>
    Public Const TIPOINFOINMOBILIARIA As String = "IM"
    Public Const TIPOINFOCARTERAS As String = "IC"
    Public Const TIPOINFODOCUMENTAL As String = "ID"

    Public Const TIPOINFOPOSICABIERTAS As String = "PA"
    Public Const TIPOINFOAUXILIARCUSTODIA As String = "AC"
    Public Const TIPOINFO_ROII As String = "OI"
    Public Const TIPOINFOINVERSIONESEMPRESAS As String = "IE"
    ''' <summary>
    ''' In these templates each ? marks a place for a value; INMUEBLEFALTANTE has two such places
    ''' and the other four have three.
    ''' </summary>
    Public Const VALIDACIONINMUEBLES As String = "El ? código ? no pertenece al fondo ? seleccionado"
    Public Const INMUEBLEFALTANTE As String = "Falta datos del inmueble código ? para el fondo ? seleccionado"
    Public Const ASOCIACIONINMOBILIARIA As String = "El Inquilino código ? no renta el inmueble código ? para ?"
    Public Const INQUILINOFALTANTE As String = "Falta información de renta del Inquilino código ? del inmueble código ? para ?"
    Public Const ASOCIACIONINMOBILIARIAMOROSO As String = "El Inquilino Moroso código ? no renta el inmueble código ? para ?"

    Public Const DECIMALES_MONTO As Short = 2
    Public Const DECIMALES_PORCENTAGES As Short = 3

    'Públicas Bloomberg para archivo de morosidad
    Public Const ROL_INMOBILIARIO1 As Short = 8

    ' Constantes para la extensión del archivo Office
    Public Const extensionXLSX As String = ".XLSX"
    Public Const extensionCSV As String = ".CSV"

    ' Constantes para el RolGRUPOFINANCIERO (id 6)
    Public Const RolGRUPOFINANCIERO As Short = 6


End Module
