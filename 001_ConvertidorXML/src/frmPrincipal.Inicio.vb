' Declares the main window and the program's entry point. Main starts the Windows Forms message
' loop on this form. The constructor builds the controls held in the WithEvents fields. Dispose
' frees the designer's component container when the form is closed. Every instance shares a
' version table that is loaded once, while each form gets its own controller object.
Partial Friend Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each form instance creates its own controller when it is constructed, before
    ''' InitializeComponent runs, so no control exists yet while this initializer executes.
    ''' </summary>
    Private cntrlOperInter As New NORREVAN.ROII.CntrlOperacionesInternacionales.CntrlOperacionesInternacionales

    ''' <summary>
    ''' Loaded once, the first time the class's shared members are used, and shared by every
    ''' instance. Being ReadOnly only stops the field from being reassigned; the dictionary's
    ''' entries can still be changed.
    ''' </summary>
    Public Shared ReadOnly versionesNormativaIM As Dictionary(Of String, DateTime) = Generales.getVersionesValidacionesIM

    ''' <summary>
    ''' STAThread is required because Windows Forms controls rely on a single-threaded apartment.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        ' Using the class name as a value refers to Visual Basic's default form instance, which is
        ' created on first access. Run blocks until that form closes, and the program then ends.
        System.Windows.Forms.Application.Run(frmPrincipal)
    End Sub

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because until then every one
    ''' of them is Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call. Managed components are released
        ' only in that case and never during finalization.
        If Disposing Then
            ' The container is Nothing when the designer created no components, so the check
            ' avoids a null reference.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' Calling the base class last lets the form release its window handle only after the owned
        ' components have been disposed.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' The WithEvents declarations let Handles clauses bind events to these controls. The numbered
    ''' toolbar items alternate between separators and buttons in this strip.
    ''' </summary>
    Public WithEvents _TBPrincipal_Button1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _TBPrincipal_Button2 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBPrincipal_Button3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _TBPrincipal_Button4 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBPrincipal_Button5 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _TBPrincipal_Button6 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBPrincipal_Button7 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _TBPrincipal_Button8 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Container for the items above. They only appear on it once InitializeComponent has added
    ''' them to its item collection.
    ''' </summary>
    Public WithEvents TBPrincipal As System.Windows.Forms.ToolStrip
    Public WithEvents _TBFondos_Button1 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBFondos_Button2 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBFondos_Button3 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBFondos_Button4 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBFondos_Button5 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBFondos_Button6 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBFondos_Button7 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _TBFondos_Button8 As System.Windows.Forms.ToolStripButton
    Public WithEvents TBFondos As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' TreeView used as the tree display on the first tab.
    ''' </summary>
    Public WithEvents ArbolXML As System.Windows.Forms.TreeView
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents ReguladoCmbo As System.Windows.Forms.ComboBox
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents PaqueteCmbo As System.Windows.Forms.ComboBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents txtReqCapital As System.Windows.Forms.TextBox
    Public WithEvents txtValorRiesgo As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame11 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The first tab page hosts the controls declared above it. The second tab page's controls
    ''' follow.
    ''' </summary>
    Public WithEvents _Tabs_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents AnoIMCmbo As System.Windows.Forms.ComboBox
    Public WithEvents Frame10 As System.Windows.Forms.GroupBox
    Public WithEvents PeriodoIMCmbo As System.Windows.Forms.ComboBox
    Public WithEvents Frame2b As System.Windows.Forms.GroupBox
    Public WithEvents FondosInmobiliariosCmbo As System.Windows.Forms.ComboBox
    Public WithEvents Frame6b As System.Windows.Forms.GroupBox
    Public WithEvents PaqueteIMCmbo As System.Windows.Forms.ComboBox
    Public WithEvents Frame8b As System.Windows.Forms.GroupBox
    Public WithEvents _TMInmuebles_Button1 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TMInmuebles_Button2 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TMInmuebles_Button3 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TMInmuebles_Button4 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TMInmuebles_Button5 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TMInmuebles_Button6 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TMInmuebles_Button7 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TMInmuebles_Button8 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TMInmuebles_Button9 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _TMInmuebles_Button10 As System.Windows.Forms.ToolStripButton
    Public WithEvents TMInmuebles As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' TreeView used as the tree display on the second tab, separate from ArbolXML.
    ''' </summary>
    Public WithEvents ArbolIM As System.Windows.Forms.TreeView
    Public WithEvents _Tabs_TabPage1 As System.Windows.Forms.TabPage
End Class
