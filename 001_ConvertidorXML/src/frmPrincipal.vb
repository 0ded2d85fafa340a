#Region "Referencias de l libreria"
Imports System.Windows.Forms
Imports OfficeOpenXml
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmPrincipal

    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to this dialog. Any event wiring
    ''' must be done with AddHandler.
    ''' </summary>
    Public AbrirConfDlgOpen As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' Like AbrirConfDlgOpen, this dialog is Public and not WithEvents, so code outside the form
    ''' can reach it but Handles clauses cannot.
    ''' </summary>
    Public AbrirCartDlgOpen As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' Progress bar for the Auxiliar por Custodia tab only. The other tabs have no equivalent
    ''' control declared here.
    ''' </summary>
    Friend WithEvents ProgressBarAC As System.Windows.Forms.ProgressBar
    Friend WithEvents PanelRegulado As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents _Tabs_TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Checkbox for the ROII tab, separate from IE_chk_usar_excel. Each tab reads its own checkbox.
    ''' </summary>
    Friend WithEvents ROII_chk_usar_excel As System.Windows.Forms.CheckBox
    Friend WithEvents ROII_dtpicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents GIFLoadingAC As System.Windows.Forms.PictureBox
    Friend WithEvents _TMInmuebles_Button11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _TMInmuebles_Button12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _Tabs_TabPage6 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Checkbox for the Inversiones tab. Keep it independent of ROII_chk_usar_excel.
    ''' </summary>
    Friend WithEvents IE_chk_usar_excel As System.Windows.Forms.CheckBox
    Friend WithEvents _TBInversiones_Button7 As System.Windows.Forms.ToolStripButton

#Region "Declaraciones relacionadas con API"
    ''' <summary>
    ''' The "A" entry point takes ANSI strings, and a Declare with no charset keyword also marshals
    ''' as ANSI, so the two agree. Per Win32, a return value above 32 means success and 32 or below
    ''' is an error code. Any path or argument passed in must be representable in the system code
    ''' page.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" _
    (ByVal Hwnd As Integer, ByVal lpOperation As String, _
    ByVal lpFile As String, ByVal lpParameters As String, _
    ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    ''' <summary>
    ''' Win32 value for nShowCmd that activates and shows the window at its normal size and
    ''' position.
    ''' </summary>
    Private Const SW_SHOWNORMAL As Integer = 1

#End Region

#Region "Constantes"
    ''' <summary>
    ''' These indices point into an ImageList's image collection by position. Inserting, removing or
    ''' reordering images shifts every icon drawn with these constants, and no error is raised.
    ''' </summary>
    Private Const icoPaquete As Short = 5               ' Indice de imagen en controles image.
    Private Const icoFolderOpen As Short = 2            ' Indice de imagen en controles image.
    Private Const icoFolderFull As Short = 1            ' Indice de imagen en controles image.
    Private Const icoFile As Short = 4                  ' Indice de imagen en controles image.
    Private Const icoFileWritten As Short = 3           ' Indice de imagen en controles image.
    ''' <summary>
    ''' For example, 12.34567 rounded to 3 places gives 12.346.
    ''' </summary>
    Private Const NUMERODECIMALES As Short = 3          ' Numero de decimales en que se redondea un numero.
#End Region

#Region "Variables de Clase"
    Private GdirOrigen As String                        ' Directorio de origen.
    Private GdirDestino As String                       ' Directorio de destino.

    ''' <summary>
    ''' Int16 caps each counter at 32767. Under VB's default integer overflow checking, incrementing
    ''' past that raises OverflowException instead of wrapping.
    ''' </summary>
    Private numHijos As Int16                           ' Contador de hijos en el treeview para los nodos.
    ''' <summary>
    ''' Kept separate from numHijos so the Documentos tree numbers its nodes independently of the
    ''' other trees.
    ''' </summary>
    Private numHijosDoc As Int16                           ' Contador de hijos en el treeview para los nodos 2a de Documentos.
    Private numHijosPA As Int16                           ' Contador de hijos en el treeview para los nodos 2a de Participantes.
    Private numHijosAuxiliarCustodia As Int16                ' Contador de hijos en el treeview para los nodos Auxiliar por Custodia.

#End Region


End Class
