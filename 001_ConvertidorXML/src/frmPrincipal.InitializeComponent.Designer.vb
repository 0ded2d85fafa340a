Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form
#Region "Código generado por el Diseñador de Windows Forms "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame5 = New System.Windows.Forms.GroupBox
        Me.FechaCartera = New System.Windows.Forms.DateTimePicker
        Me.Frame15 = New System.Windows.Forms.GroupBox
        Me.DTPFechaPA = New System.Windows.Forms.DateTimePicker
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.DTPFechaAuxiliarCustodia = New System.Windows.Forms.DateTimePicker
        Me.ROII_chk_usar_excel = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.ROII_dtpicker = New System.Windows.Forms.DateTimePicker
        Me.IE_chk_usar_excel = New System.Windows.Forms.CheckBox
        Me.AbrirConfDlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.TBPrincipal = New System.Windows.Forms.ToolStrip
        Me.Imagenes = New System.Windows.Forms.ImageList(Me.components)
        Me._TBPrincipal_Button1 = New System.Windows.Forms.ToolStripSeparator
        Me._TBPrincipal_Button2 = New System.Windows.Forms.ToolStripButton
        Me._TBPrincipal_Button3 = New System.Windows.Forms.ToolStripSeparator
        Me._TBPrincipal_Button4 = New System.Windows.Forms.ToolStripButton
        Me._TBPrincipal_Button5 = New System.Windows.Forms.ToolStripSeparator
        Me._TBPrincipal_Button6 = New System.Windows.Forms.ToolStripButton
        Me._TBPrincipal_Button7 = New System.Windows.Forms.ToolStripSeparator
        Me._TBPrincipal_Button8 = New System.Windows.Forms.ToolStripButton
        Me.Tabs = New System.Windows.Forms.TabControl
        Me._Tabs_TabPage0 = New System.Windows.Forms.TabPage
        Me.TBFondos = New System.Windows.Forms.ToolStrip
        Me._TBFondos_Button1 = New System.Windows.Forms.ToolStripButton
        Me._TBFondos_Button2 = New System.Windows.Forms.ToolStripButton
        Me._TBFondos_Button3 = New System.Windows.Forms.ToolStripButton
        Me._TBFondos_Button4 = New System.Windows.Forms.ToolStripButton
        Me._TBFondos_Button5 = New System.Windows.Forms.ToolStripButton
        Me._TBFondos_Button6 = New System.Windows.Forms.ToolStripButton
        Me._TBFondos_Button7 = New System.Windows.Forms.ToolStripSeparator
        Me._TBFondos_Button8 = New System.Windows.Forms.ToolStripButton
        Me.ArbolXML = New System.Windows.Forms.TreeView
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.ReguladoCmbo = New System.Windows.Forms.ComboBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.PaqueteCmbo = New System.Windows.Forms.ComboBox
        Me.Frame11 = New System.Windows.Forms.GroupBox
        Me.txtReqCapital = New System.Windows.Forms.TextBox
        Me.txtValorRiesgo = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._Tabs_TabPage1 = New System.Windows.Forms.TabPage
        Me.Frame10 = New System.Windows.Forms.GroupBox
        Me.AnoIMCmbo = New System.Windows.Forms.ComboBox
        Me.Frame2b = New System.Windows.Forms.GroupBox
        Me.PeriodoIMCmbo = New System.Windows.Forms.ComboBox
        Me.Frame6b = New System.Windows.Forms.GroupBox
        Me.FondosInmobiliariosCmbo = New System.Windows.Forms.ComboBox
        Me.Frame8b = New System.Windows.Forms.GroupBox
        Me.PaqueteIMCmbo = New System.Windows.Forms.ComboBox
        Me.TMInmuebles = New System.Windows.Forms.ToolStrip
        Me.Imagenes2 = New System.Windows.Forms.ImageList(Me.components)
        Me._TMInmuebles_Button1 = New System.Windows.Forms.ToolStripButton
        Me._TMInmuebles_Button2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me._TMInmuebles_Button3 = New System.Windows.Forms.ToolStripButton
        Me._TMInmuebles_Button4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me._TMInmuebles_Button5 = New System.Windows.Forms.ToolStripButton
        Me._TMInmuebles_Button6 = New System.Windows.Forms.ToolStripButton
        Me._TMInmuebles_Button11 = New System.Windows.Forms.ToolStripButton
        Me._TMInmuebles_Button12 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me._TMInmuebles_Button7 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me._TMInmuebles_Button8 = New System.Windows.Forms.ToolStripButton
        Me._TMInmuebles_Button9 = New System.Windows.Forms.ToolStripSeparator
        Me._TMInmuebles_Button10 = New System.Windows.Forms.ToolStripButton
        Me.ArbolIM = New System.Windows.Forms.TreeView
        Me._Tabs_TabPage2 = New System.Windows.Forms.TabPage
        Me.TBDocumentos = New System.Windows.Forms.ToolStrip
        Me._TBDocumentos_Button1 = New System.Windows.Forms.ToolStripButton
        Me._TBDocumentos_Button2 = New System.Windows.Forms.ToolStripButton
        Me._TBDocumentos_Button3 = New System.Windows.Forms.ToolStripButton
        Me._TBDocumentos_Button4 = New System.Windows.Forms.ToolStripButton
        Me._TBDocumentos_Button5 = New System.Windows.Forms.ToolStripButton
        Me.ArbolDocs = New System.Windows.Forms.TreeView
        Me.Frame6 = New System.Windows.Forms.GroupBox
        Me.PaqueteDocCmbo = New System.Windows.Forms.ComboBox
        Me.Frame7 = New System.Windows.Forms.GroupBox
        Me.ReguladoDocCmbo = New System.Windows.Forms.ComboBox
        Me.Frame8 = New System.Windows.Forms.GroupBox
        Me.PeriodoDocCmbo = New System.Windows.Forms.ComboBox
        Me.Frame9 = New System.Windows.Forms.GroupBox
        Me.AnoDocCmbo = New System.Windows.Forms.ComboBox
        Me._Tabs_TabPage3 = New System.Windows.Forms.TabPage
        Me.TBPosAbiertas = New System.Windows.Forms.ToolStrip
        Me._TBPosAbiertas_Button1 = New System.Windows.Forms.ToolStripButton
        Me._TBPosAbiertas_Button2 = New System.Windows.Forms.ToolStripButton
        Me._TBPosAbiertas_Button3 = New System.Windows.Forms.ToolStripButton
        Me._TBPosAbiertas_Button4 = New System.Windows.Forms.ToolStripButton
        Me._TBPosAbiertas_Button5 = New System.Windows.Forms.ToolStripButton
        Me._TBPosAbiertas_Button6 = New System.Windows.Forms.ToolStripButton
        Me._TBPosAbiertas_Button7 = New System.Windows.Forms.ToolStripButton
        Me.ArbolPA = New System.Windows.Forms.TreeView
        Me.Frame13 = New System.Windows.Forms.GroupBox
        Me.ReguladoPACmbo = New System.Windows.Forms.ComboBox
        Me.Frame14 = New System.Windows.Forms.GroupBox
        Me.PaquetePACmbo = New System.Windows.Forms.ComboBox
        Me._Tabs_TabPage4 = New System.Windows.Forms.TabPage
        Me.GIFLoadingAC = New System.Windows.Forms.PictureBox
        Me.ProgressBarAC = New System.Windows.Forms.ProgressBar
        Me.TBAuxiliarCustodia = New System.Windows.Forms.ToolStrip
        Me._TBAuxiliarCustodia_Button1 = New System.Windows.Forms.ToolStripButton
        Me._TBAuxiliarCustodia_Button2 = New System.Windows.Forms.ToolStripButton
        Me._TBAuxiliarCustodia_Button3 = New System.Windows.Forms.ToolStripButton
        Me._TBAuxiliarCustodia_Button4 = New System.Windows.Forms.ToolStripButton
        Me._TBAuxiliarCustodia_Button5 = New System.Windows.Forms.ToolStripButton
        Me._TBAuxiliarCustodia_Button7 = New System.Windows.Forms.ToolStripButton
        Me.ArbolAuxiliarCustodia = New System.Windows.Forms.TreeView
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ReguladoAuxiliarCustodiaCmbo = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.PaqueteAuxiliarCustodiaCmbo = New System.Windows.Forms.ComboBox
        Me._Tabs_TabPage5 = New System.Windows.Forms.TabPage
        Me.ArbolROII = New System.Windows.Forms.TreeView
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.ROII_rolIntermediarioCmbo = New System.Windows.Forms.ComboBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.ROII_reguladoCmbo = New System.Windows.Forms.ComboBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.ROII_paqueteCmbo = New System.Windows.Forms.ComboBox
        Me.ROII_toolstrip = New System.Windows.Forms.ToolStrip
        Me.ROII_crearPaquete = New System.Windows.Forms.ToolStripButton
        Me.ROII_borrarPaquete = New System.Windows.Forms.ToolStripButton
        Me.ROII_validarPaquete = New System.Windows.Forms.ToolStripButton
        Me.ROII_incluirArchivo = New System.Windows.Forms.ToolStripButton
        Me.ROII_excluirArchivo = New System.Windows.Forms.ToolStripButton
        Me.ROII_generarXML = New System.Windows.Forms.ToolStripButton
        Me._Tabs_TabPage6 = New System.Windows.Forms.TabPage
        Me.ArbolIE = New System.Windows.Forms.TreeView
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.AnoIECombo = New System.Windows.Forms.ComboBox
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.ProductosIECombo = New System.Windows.Forms.ComboBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.PeriodoIECombo = New System.Windows.Forms.ComboBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.PaqueteIECombo = New System.Windows.Forms.ComboBox
        Me.TBInversiones = New System.Windows.Forms.ToolStrip
        Me._TBInversiones_Button1 = New System.Windows.Forms.ToolStripButton
        Me._TBInversiones_Button2 = New System.Windows.Forms.ToolStripButton
        Me._TBInversiones_Button3 = New System.Windows.Forms.ToolStripButton
        Me._TBInversiones_Button4 = New System.Windows.Forms.ToolStripButton
        Me._TBInversiones_Button5 = New System.Windows.Forms.ToolStripButton
        Me._TBInversiones_Button7 = New System.Windows.Forms.ToolStripButton
        Me._TBInversiones_Button6 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.AbrirCartDlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.BuscarTxtBtnNEW = New System.Windows.Forms.Button
        Me.ArchOrigenTxt = New System.Windows.Forms.TextBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.BuscarDirBtnNEW = New System.Windows.Forms.Button
        Me.DirDestinoTxt = New System.Windows.Forms.TextBox
        Me.BottomBar = New System.Windows.Forms.StatusStrip
        Me.PanelRegulado = New System.Windows.Forms.ToolStripStatusLabel
        Me.PanelAdicional = New System.Windows.Forms.ToolStripStatusLabel
        Me.LogoNorrevanImg = New System.Windows.Forms.PictureBox
        Me.FolderDlg = New System.Windows.Forms.FolderBrowserDialog
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Frame5.SuspendLayout()
        Me.Frame15.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TBPrincipal.SuspendLayout()
        Me.Tabs.SuspendLayout()
        Me._Tabs_TabPage0.SuspendLayout()
        Me.TBFondos.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame11.SuspendLayout()
        Me._Tabs_TabPage1.SuspendLayout()
        Me.Frame10.SuspendLayout()
        Me.Frame2b.SuspendLayout()
        Me.Frame6b.SuspendLayout()
        Me.Frame8b.SuspendLayout()
        Me.TMInmuebles.SuspendLayout()
        Me._Tabs_TabPage2.SuspendLayout()
        Me.TBDocumentos.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me.Frame9.SuspendLayout()
        Me._Tabs_TabPage3.SuspendLayout()
        Me.TBPosAbiertas.SuspendLayout()
        Me.Frame13.SuspendLayout()
        Me.Frame14.SuspendLayout()
        Me._Tabs_TabPage4.SuspendLayout()
        CType(Me.GIFLoadingAC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TBAuxiliarCustodia.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me._Tabs_TabPage5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.ROII_toolstrip.SuspendLayout()
        Me._Tabs_TabPage6.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.TBInversiones.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.BottomBar.SuspendLayout()
        CType(Me.LogoNorrevanImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.FechaCartera)
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.Color.Blue
        Me.Frame5.Location = New System.Drawing.Point(8, 32)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(225, 41)
        Me.Frame5.TabIndex = 9
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Fecha de las Carteras"
        Me.ToolTip1.SetToolTip(Me.Frame5, "Último día HÁBIL del período")
        '
        'FechaCartera
        '
        Me.FechaCartera.Location = New System.Drawing.Point(6, 18)
        Me.FechaCartera.Name = "FechaCartera"
        Me.FechaCartera.Size = New System.Drawing.Size(208, 23)
        Me.FechaCartera.TabIndex = 11
        '
        'Frame15
        '
        Me.Frame15.BackColor = System.Drawing.SystemColors.Control
        Me.Frame15.Controls.Add(Me.DTPFechaPA)
        Me.Frame15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame15.ForeColor = System.Drawing.Color.Blue
        Me.Frame15.Location = New System.Drawing.Point(8, 29)
        Me.Frame15.Name = "Frame15"
        Me.Frame15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame15.Size = New System.Drawing.Size(225, 41)
        Me.Frame15.TabIndex = 43
        Me.Frame15.TabStop = False
        Me.Frame15.Text = "Fecha de corte del reporte"
        Me.ToolTip1.SetToolTip(Me.Frame15, "Último día NATURAL del período")
        '
        'DTPFechaPA
        '
        Me.DTPFechaPA.Location = New System.Drawing.Point(6, 15)
        Me.DTPFechaPA.Name = "DTPFechaPA"
        Me.DTPFechaPA.Size = New System.Drawing.Size(207, 23)
        Me.DTPFechaPA.TabIndex = 45
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.DTPFechaAuxiliarCustodia)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox3.Location = New System.Drawing.Point(8, 28)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(225, 41)
        Me.GroupBox3.TabIndex = 48
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Fecha de corte del reporte"
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Último día NATURAL del período")
        '
        'DTPFechaAuxiliarCustodia
        '
        Me.DTPFechaAuxiliarCustodia.Location = New System.Drawing.Point(6, 15)
        Me.DTPFechaAuxiliarCustodia.Name = "DTPFechaAuxiliarCustodia"
        Me.DTPFechaAuxiliarCustodia.Size = New System.Drawing.Size(207, 23)
        Me.DTPFechaAuxiliarCustodia.TabIndex = 45
        '
        'ROII_chk_usar_excel
        '
        Me.ROII_chk_usar_excel.AutoSize = True
        Me.ROII_chk_usar_excel.Location = New System.Drawing.Point(357, 6)
        Me.ROII_chk_usar_excel.Name = "ROII_chk_usar_excel"
        Me.ROII_chk_usar_excel.Size = New System.Drawing.Size(191, 20)
        Me.ROII_chk_usar_excel.TabIndex = 49
        Me.ROII_chk_usar_excel.Text = "** Utilizar un archivo Excel"
        Me.ToolTip1.SetToolTip(Me.ROII_chk_usar_excel, "Indica que el archivo a incluir es un archivo Excel.")
        Me.ROII_chk_usar_excel.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox6.Controls.Add(Me.ROII_dtpicker)
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox6.Location = New System.Drawing.Point(7, 28)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox6.Size = New System.Drawing.Size(225, 41)
        Me.GroupBox6.TabIndex = 52
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Fecha de corte (Negociación)"
        Me.ToolTip1.SetToolTip(Me.GroupBox6, "Último día NATURAL del período")
        '
        'ROII_dtpicker
        '
        Me.ROII_dtpicker.Location = New System.Drawing.Point(6, 15)
        Me.ROII_dtpicker.Name = "ROII_dtpicker"
        Me.ROII_dtpicker.Size = New System.Drawing.Size(207, 23)
        Me.ROII_dtpicker.TabIndex = 45
        '
        'IE_chk_usar_excel
        '
        Me.IE_chk_usar_excel.AutoSize = True
        Me.IE_chk_usar_excel.Location = New System.Drawing.Point(234, 5)
        Me.IE_chk_usar_excel.Name = "IE_chk_usar_excel"
        Me.IE_chk_usar_excel.Size = New System.Drawing.Size(191, 20)
        Me.IE_chk_usar_excel.TabIndex = 50
        Me.IE_chk_usar_excel.Text = "** Utilizar un archivo Excel"
        Me.ToolTip1.SetToolTip(Me.IE_chk_usar_excel, "Habilita la carga de archivos de Excel.")
        Me.IE_chk_usar_excel.UseVisualStyleBackColor = True
        '
        'AbrirConfDlgOpen
        '
        Me.AbrirConfDlgOpen.Filter = "Archivo comprimido (*.zip)|*.zip|Documento de configuración (*.config)|*.config"
        Me.AbrirConfDlgOpen.Title = "Seleccione el archivo de configuración"
        '
        'TBPrincipal
        '
        Me.TBPrincipal.ImageList = Me.Imagenes
        Me.TBPrincipal.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TBPrincipal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._TBPrincipal_Button1, Me._TBPrincipal_Button2, Me._TBPrincipal_Button3, Me._TBPrincipal_Button4, Me._TBPrincipal_Button5, Me._TBPrincipal_Button6, Me._TBPrincipal_Button7, Me._TBPrincipal_Button8})
        Me.TBPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.TBPrincipal.Name = "TBPrincipal"
        Me.TBPrincipal.Size = New System.Drawing.Size(910, 25)
        Me.TBPrincipal.TabIndex = 14
        '
        'Imagenes
        '
        Me.Imagenes.ImageStream = CType(resources.GetObject("Imagenes.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Imagenes.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Imagenes.Images.SetKeyName(0, "")
        Me.Imagenes.Images.SetKeyName(1, "")
        Me.Imagenes.Images.SetKeyName(2, "")
        Me.Imagenes.Images.SetKeyName(3, "")
        Me.Imagenes.Images.SetKeyName(4, "")
        Me.Imagenes.Images.SetKeyName(5, "")
        Me.Imagenes.Images.SetKeyName(6, "")
        Me.Imagenes.Images.SetKeyName(7, "")
        Me.Imagenes.Images.SetKeyName(8, "")
        Me.Imagenes.Images.SetKeyName(9, "")
        Me.Imagenes.Images.SetKeyName(10, "")
        Me.Imagenes.Images.SetKeyName(11, "")
        Me.Imagenes.Images.SetKeyName(12, "")
        Me.Imagenes.Images.SetKeyName(13, "")
        Me.Imagenes.Images.SetKeyName(14, "")
        Me.Imagenes.Images.SetKeyName(15, "")
        Me.Imagenes.Images.SetKeyName(16, "")
        Me.Imagenes.Images.SetKeyName(17, "")
        Me.Imagenes.Images.SetKeyName(18, "")
        Me.Imagenes.Images.SetKeyName(19, "")
        Me.Imagenes.Images.SetKeyName(20, "")
        Me.Imagenes.Images.SetKeyName(21, "")
        Me.Imagenes.Images.SetKeyName(22, "")
        Me.Imagenes.Images.SetKeyName(23, "")
        Me.Imagenes.Images.SetKeyName(24, "")
        Me.Imagenes.Images.SetKeyName(25, "")
        '
        '_TBPrincipal_Button1
        '
        Me._TBPrincipal_Button1.AutoSize = False
        Me._TBPrincipal_Button1.Name = "_TBPrincipal_Button1"
        Me._TBPrincipal_Button1.Size = New System.Drawing.Size(24, 22)
        '
        '_TBPrincipal_Button2
        '
        Me._TBPrincipal_Button2.AutoSize = False
        Me._TBPrincipal_Button2.ImageIndex = 2
        Me._TBPrincipal_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPrincipal_Button2.Name = "_TBPrincipal_Button2"
        Me._TBPrincipal_Button2.Size = New System.Drawing.Size(24, 22)
        Me._TBPrincipal_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPrincipal_Button2.ToolTipText = "Actualizar archivo de configuración..."
        '
        '_TBPrincipal_Button3
        '
        Me._TBPrincipal_Button3.AutoSize = False
        Me._TBPrincipal_Button3.Name = "_TBPrincipal_Button3"
        Me._TBPrincipal_Button3.Size = New System.Drawing.Size(24, 22)
        '
        '_TBPrincipal_Button4
        '
        Me._TBPrincipal_Button4.AutoSize = False
        Me._TBPrincipal_Button4.ImageIndex = 9
        Me._TBPrincipal_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPrincipal_Button4.Name = "_TBPrincipal_Button4"
        Me._TBPrincipal_Button4.Size = New System.Drawing.Size(24, 22)
        Me._TBPrincipal_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPrincipal_Button4.ToolTipText = "Acerca de..."
        '
        '_TBPrincipal_Button5
        '
        Me._TBPrincipal_Button5.AutoSize = False
        Me._TBPrincipal_Button5.Name = "_TBPrincipal_Button5"
        Me._TBPrincipal_Button5.Size = New System.Drawing.Size(24, 22)
        '
        '_TBPrincipal_Button6
        '
        Me._TBPrincipal_Button6.AutoSize = False
        Me._TBPrincipal_Button6.ImageIndex = 24
        Me._TBPrincipal_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPrincipal_Button6.Name = "_TBPrincipal_Button6"
        Me._TBPrincipal_Button6.Size = New System.Drawing.Size(24, 22)
        Me._TBPrincipal_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPrincipal_Button6.ToolTipText = "Ayuda"
        '
        '_TBPrincipal_Button7
        '
        Me._TBPrincipal_Button7.AutoSize = False
        Me._TBPrincipal_Button7.Name = "_TBPrincipal_Button7"
        Me._TBPrincipal_Button7.Size = New System.Drawing.Size(24, 22)
        '
        '_TBPrincipal_Button8
        '
        Me._TBPrincipal_Button8.AutoSize = False
        Me._TBPrincipal_Button8.ImageIndex = 0
        Me._TBPrincipal_Button8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPrincipal_Button8.Name = "_TBPrincipal_Button8"
        Me._TBPrincipal_Button8.Size = New System.Drawing.Size(24, 22)
        Me._TBPrincipal_Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPrincipal_Button8.ToolTipText = "Salir"
        '
        'Tabs
        '
        Me.Tabs.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.Tabs.Controls.Add(Me._Tabs_TabPage0)
        Me.Tabs.Controls.Add(Me._Tabs_TabPage1)
        Me.Tabs.Controls.Add(Me._Tabs_TabPage2)
        Me.Tabs.Controls.Add(Me._Tabs_TabPage3)
        Me.Tabs.Controls.Add(Me._Tabs_TabPage4)
        Me.Tabs.Controls.Add(Me._Tabs_TabPage5)
        Me.Tabs.Controls.Add(Me._Tabs_TabPage6)
        Me.Tabs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tabs.ImageList = Me.Imagenes
        Me.Tabs.ItemSize = New System.Drawing.Size(42, 18)
        Me.Tabs.Location = New System.Drawing.Point(8, 97)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(901, 465)
        Me.Tabs.TabIndex = 7
        '
        '_Tabs_TabPage0
        '
        Me._Tabs_TabPage0.Controls.Add(Me.TBFondos)
        Me._Tabs_TabPage0.Controls.Add(Me.ArbolXML)
        Me._Tabs_TabPage0.Controls.Add(Me.Frame5)
        Me._Tabs_TabPage0.Controls.Add(Me.Frame4)
        Me._Tabs_TabPage0.Controls.Add(Me.Frame2)
        Me._Tabs_TabPage0.Controls.Add(Me.Frame11)
        Me._Tabs_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._Tabs_TabPage0.Name = "_Tabs_TabPage0"
        Me._Tabs_TabPage0.Size = New System.Drawing.Size(893, 439)
        Me._Tabs_TabPage0.TabIndex = 0
        Me._Tabs_TabPage0.Text = "Carteras de Fondos, SAFIs y Puestos"
        Me._Tabs_TabPage0.UseVisualStyleBackColor = True
        '
        'TBFondos
        '
        Me.TBFondos.ImageList = Me.Imagenes
        Me.TBFondos.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TBFondos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._TBFondos_Button1, Me._TBFondos_Button2, Me._TBFondos_Button3, Me._TBFondos_Button4, Me._TBFondos_Button5, Me._TBFondos_Button6, Me._TBFondos_Button7, Me._TBFondos_Button8})
        Me.TBFondos.Location = New System.Drawing.Point(0, 0)
        Me.TBFondos.Name = "TBFondos"
        Me.TBFondos.Size = New System.Drawing.Size(893, 25)
        Me.TBFondos.TabIndex = 13
        '
        '_TBFondos_Button1
        '
        Me._TBFondos_Button1.AutoSize = False
        Me._TBFondos_Button1.ImageIndex = 5
        Me._TBFondos_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBFondos_Button1.Name = "_TBFondos_Button1"
        Me._TBFondos_Button1.Size = New System.Drawing.Size(24, 22)
        Me._TBFondos_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBFondos_Button1.ToolTipText = "Crear nuevo paquete"
        '
        '_TBFondos_Button2
        '
        Me._TBFondos_Button2.AutoSize = False
        Me._TBFondos_Button2.ImageIndex = 14
        Me._TBFondos_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBFondos_Button2.Name = "_TBFondos_Button2"
        Me._TBFondos_Button2.Size = New System.Drawing.Size(24, 22)
        Me._TBFondos_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBFondos_Button2.ToolTipText = "Borrar Paquete"
        '
        '_TBFondos_Button3
        '
        Me._TBFondos_Button3.AutoSize = False
        Me._TBFondos_Button3.ImageIndex = 10
        Me._TBFondos_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBFondos_Button3.Name = "_TBFondos_Button3"
        Me._TBFondos_Button3.Size = New System.Drawing.Size(24, 22)
        Me._TBFondos_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBFondos_Button3.ToolTipText = "Validar archivo"
        '
        '_TBFondos_Button4
        '
        Me._TBFondos_Button4.AutoSize = False
        Me._TBFondos_Button4.ImageIndex = 6
        Me._TBFondos_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBFondos_Button4.Name = "_TBFondos_Button4"
        Me._TBFondos_Button4.Size = New System.Drawing.Size(24, 22)
        Me._TBFondos_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBFondos_Button4.ToolTipText = "Incluir archivo de carteras"
        '
        '_TBFondos_Button5
        '
        Me._TBFondos_Button5.AutoSize = False
        Me._TBFondos_Button5.ImageIndex = 7
        Me._TBFondos_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBFondos_Button5.Name = "_TBFondos_Button5"
        Me._TBFondos_Button5.Size = New System.Drawing.Size(24, 22)
        Me._TBFondos_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBFondos_Button5.ToolTipText = "Excluir archivo de carteras"
        '
        '_TBFondos_Button6
        '
        Me._TBFondos_Button6.AutoSize = False
        Me._TBFondos_Button6.ImageIndex = 8
        Me._TBFondos_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBFondos_Button6.Name = "_TBFondos_Button6"
        Me._TBFondos_Button6.Size = New System.Drawing.Size(24, 22)
        Me._TBFondos_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBFondos_Button6.ToolTipText = "Guardar y exportar paquete XML"
        '
        '_TBFondos_Button7
        '
        Me._TBFondos_Button7.AutoSize = False
        Me._TBFondos_Button7.Name = "_TBFondos_Button7"
        Me._TBFondos_Button7.Size = New System.Drawing.Size(24, 22)
        '
        '_TBFondos_Button8
        '
        Me._TBFondos_Button8.AutoSize = False
        Me._TBFondos_Button8.ImageIndex = 25
        Me._TBFondos_Button8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBFondos_Button8.Name = "_TBFondos_Button8"
        Me._TBFondos_Button8.Size = New System.Drawing.Size(24, 22)
        Me._TBFondos_Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBFondos_Button8.ToolTipText = "Ver listado de Custodios válidos"
        '
        'ArbolXML
        '
        Me.ArbolXML.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ArbolXML.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArbolXML.FullRowSelect = True
        Me.ArbolXML.ImageIndex = 0
        Me.ArbolXML.ImageList = Me.Imagenes
        Me.ArbolXML.Location = New System.Drawing.Point(8, 167)
        Me.ArbolXML.Name = "ArbolXML"
        Me.ArbolXML.SelectedImageIndex = 0
        Me.ArbolXML.Size = New System.Drawing.Size(860, 259)
        Me.ArbolXML.TabIndex = 8
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.ReguladoCmbo)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.Color.Blue
        Me.Frame4.Location = New System.Drawing.Point(240, 32)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(529, 41)
        Me.Frame4.TabIndex = 11
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Participante o producto"
        '
        'ReguladoCmbo
        '
        Me.ReguladoCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.ReguladoCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReguladoCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReguladoCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ReguladoCmbo.Location = New System.Drawing.Point(8, 16)
        Me.ReguladoCmbo.Name = "ReguladoCmbo"
        Me.ReguladoCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ReguladoCmbo.Size = New System.Drawing.Size(513, 24)
        Me.ReguladoCmbo.TabIndex = 12
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.PaqueteCmbo)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.Color.Blue
        Me.Frame2.Location = New System.Drawing.Point(8, 72)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(761, 41)
        Me.Frame2.TabIndex = 15
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Paquete de información de operaciones de cartera"
        '
        'PaqueteCmbo
        '
        Me.PaqueteCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.PaqueteCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PaqueteCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaqueteCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PaqueteCmbo.Location = New System.Drawing.Point(8, 16)
        Me.PaqueteCmbo.Name = "PaqueteCmbo"
        Me.PaqueteCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PaqueteCmbo.Size = New System.Drawing.Size(745, 24)
        Me.PaqueteCmbo.TabIndex = 16
        '
        'Frame11
        '
        Me.Frame11.BackColor = System.Drawing.SystemColors.Control
        Me.Frame11.Controls.Add(Me.txtReqCapital)
        Me.Frame11.Controls.Add(Me.txtValorRiesgo)
        Me.Frame11.Controls.Add(Me.Label2)
        Me.Frame11.Controls.Add(Me.Label1)
        Me.Frame11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame11.ForeColor = System.Drawing.Color.Blue
        Me.Frame11.Location = New System.Drawing.Point(8, 119)
        Me.Frame11.Name = "Frame11"
        Me.Frame11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame11.Size = New System.Drawing.Size(761, 42)
        Me.Frame11.TabIndex = 45
        Me.Frame11.TabStop = False
        Me.Frame11.Text = "Información de Valor en Riesgo (expresado en miles)"
        '
        'txtReqCapital
        '
        Me.txtReqCapital.AcceptsReturn = True
        Me.txtReqCapital.BackColor = System.Drawing.SystemColors.Window
        Me.txtReqCapital.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReqCapital.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReqCapital.Location = New System.Drawing.Point(486, 16)
        Me.txtReqCapital.MaxLength = 0
        Me.txtReqCapital.Name = "txtReqCapital"
        Me.txtReqCapital.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReqCapital.Size = New System.Drawing.Size(255, 23)
        Me.txtReqCapital.TabIndex = 49
        '
        'txtValorRiesgo
        '
        Me.txtValorRiesgo.AcceptsReturn = True
        Me.txtValorRiesgo.BackColor = System.Drawing.SystemColors.Window
        Me.txtValorRiesgo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorRiesgo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtValorRiesgo.Location = New System.Drawing.Point(103, 16)
        Me.txtValorRiesgo.MaxLength = 0
        Me.txtValorRiesgo.Name = "txtValorRiesgo"
        Me.txtValorRiesgo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtValorRiesgo.Size = New System.Drawing.Size(258, 23)
        Me.txtValorRiesgo.TabIndex = 47
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(368, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(124, 23)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Requerimiento Capital:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(89, 23)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Valor en Riesgo: "
        '
        '_Tabs_TabPage1
        '
        Me._Tabs_TabPage1.Controls.Add(Me.Frame10)
        Me._Tabs_TabPage1.Controls.Add(Me.Frame2b)
        Me._Tabs_TabPage1.Controls.Add(Me.Frame6b)
        Me._Tabs_TabPage1.Controls.Add(Me.Frame8b)
        Me._Tabs_TabPage1.Controls.Add(Me.TMInmuebles)
        Me._Tabs_TabPage1.Controls.Add(Me.ArbolIM)
        Me._Tabs_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._Tabs_TabPage1.Name = "_Tabs_TabPage1"
        Me._Tabs_TabPage1.Size = New System.Drawing.Size(893, 439)
        Me._Tabs_TabPage1.TabIndex = 1
        Me._Tabs_TabPage1.Text = "Fondos Inmobiliarios"
        Me._Tabs_TabPage1.UseVisualStyleBackColor = True
        '
        'Frame10
        '
        Me.Frame10.BackColor = System.Drawing.SystemColors.Control
        Me.Frame10.Controls.Add(Me.AnoIMCmbo)
        Me.Frame10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame10.ForeColor = System.Drawing.Color.Blue
        Me.Frame10.Location = New System.Drawing.Point(8, 69)
        Me.Frame10.Name = "Frame10"
        Me.Frame10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame10.Size = New System.Drawing.Size(105, 41)
        Me.Frame10.TabIndex = 35
        Me.Frame10.TabStop = False
        Me.Frame10.Text = "Año"
        '
        'AnoIMCmbo
        '
        Me.AnoIMCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.AnoIMCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AnoIMCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AnoIMCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AnoIMCmbo.Location = New System.Drawing.Point(8, 16)
        Me.AnoIMCmbo.Name = "AnoIMCmbo"
        Me.AnoIMCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AnoIMCmbo.Size = New System.Drawing.Size(89, 24)
        Me.AnoIMCmbo.TabIndex = 36
        '
        'Frame2b
        '
        Me.Frame2b.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2b.Controls.Add(Me.PeriodoIMCmbo)
        Me.Frame2b.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2b.ForeColor = System.Drawing.Color.Blue
        Me.Frame2b.Location = New System.Drawing.Point(544, 29)
        Me.Frame2b.Name = "Frame2b"
        Me.Frame2b.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2b.Size = New System.Drawing.Size(225, 41)
        Me.Frame2b.TabIndex = 32
        Me.Frame2b.TabStop = False
        Me.Frame2b.Text = "Periodo del envío"
        '
        'PeriodoIMCmbo
        '
        Me.PeriodoIMCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.PeriodoIMCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PeriodoIMCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeriodoIMCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PeriodoIMCmbo.Location = New System.Drawing.Point(8, 16)
        Me.PeriodoIMCmbo.Name = "PeriodoIMCmbo"
        Me.PeriodoIMCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PeriodoIMCmbo.Size = New System.Drawing.Size(209, 24)
        Me.PeriodoIMCmbo.TabIndex = 33
        '
        'Frame6b
        '
        Me.Frame6b.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6b.Controls.Add(Me.FondosInmobiliariosCmbo)
        Me.Frame6b.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame6b.ForeColor = System.Drawing.Color.Blue
        Me.Frame6b.Location = New System.Drawing.Point(120, 69)
        Me.Frame6b.Name = "Frame6b"
        Me.Frame6b.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6b.Size = New System.Drawing.Size(649, 41)
        Me.Frame6b.TabIndex = 30
        Me.Frame6b.TabStop = False
        Me.Frame6b.Text = "Participante o producto"
        '
        'FondosInmobiliariosCmbo
        '
        Me.FondosInmobiliariosCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.FondosInmobiliariosCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FondosInmobiliariosCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FondosInmobiliariosCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FondosInmobiliariosCmbo.Location = New System.Drawing.Point(8, 16)
        Me.FondosInmobiliariosCmbo.Name = "FondosInmobiliariosCmbo"
        Me.FondosInmobiliariosCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FondosInmobiliariosCmbo.Size = New System.Drawing.Size(633, 24)
        Me.FondosInmobiliariosCmbo.TabIndex = 31
        '
        'Frame8b
        '
        Me.Frame8b.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8b.Controls.Add(Me.PaqueteIMCmbo)
        Me.Frame8b.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame8b.ForeColor = System.Drawing.Color.Blue
        Me.Frame8b.Location = New System.Drawing.Point(8, 29)
        Me.Frame8b.Name = "Frame8b"
        Me.Frame8b.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame8b.Size = New System.Drawing.Size(529, 41)
        Me.Frame8b.TabIndex = 28
        Me.Frame8b.TabStop = False
        Me.Frame8b.Text = "Paquete de información Inmobiliaria"
        '
        'PaqueteIMCmbo
        '
        Me.PaqueteIMCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.PaqueteIMCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PaqueteIMCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaqueteIMCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PaqueteIMCmbo.Location = New System.Drawing.Point(8, 16)
        Me.PaqueteIMCmbo.Name = "PaqueteIMCmbo"
        Me.PaqueteIMCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PaqueteIMCmbo.Size = New System.Drawing.Size(513, 24)
        Me.PaqueteIMCmbo.TabIndex = 29
        '
        'TMInmuebles
        '
        Me.TMInmuebles.ImageList = Me.Imagenes2
        Me.TMInmuebles.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TMInmuebles.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._TMInmuebles_Button1, Me._TMInmuebles_Button2, Me.ToolStripSeparator1, Me._TMInmuebles_Button3, Me._TMInmuebles_Button4, Me.ToolStripSeparator2, Me._TMInmuebles_Button5, Me._TMInmuebles_Button6, Me._TMInmuebles_Button11, Me._TMInmuebles_Button12, Me.ToolStripSeparator4, Me._TMInmuebles_Button7, Me.ToolStripSeparator3, Me._TMInmuebles_Button8, Me._TMInmuebles_Button9, Me._TMInmuebles_Button10})
        Me.TMInmuebles.Location = New System.Drawing.Point(0, 0)
        Me.TMInmuebles.Name = "TMInmuebles"
        Me.TMInmuebles.Size = New System.Drawing.Size(893, 27)
        Me.TMInmuebles.TabIndex = 27
        '
        'Imagenes2
        '
        Me.Imagenes2.ImageStream = CType(resources.GetObject("Imagenes2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Imagenes2.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Imagenes2.Images.SetKeyName(0, "")
        Me.Imagenes2.Images.SetKeyName(1, "")
        Me.Imagenes2.Images.SetKeyName(2, "")
        Me.Imagenes2.Images.SetKeyName(3, "")
        Me.Imagenes2.Images.SetKeyName(4, "")
        Me.Imagenes2.Images.SetKeyName(5, "")
        Me.Imagenes2.Images.SetKeyName(6, "")
        Me.Imagenes2.Images.SetKeyName(7, "")
        Me.Imagenes2.Images.SetKeyName(8, "")
        Me.Imagenes2.Images.SetKeyName(9, "")
        Me.Imagenes2.Images.SetKeyName(10, "")
        Me.Imagenes2.Images.SetKeyName(11, "")
        Me.Imagenes2.Images.SetKeyName(12, "")
        Me.Imagenes2.Images.SetKeyName(13, "")
        Me.Imagenes2.Images.SetKeyName(14, "")
        Me.Imagenes2.Images.SetKeyName(15, "")
        Me.Imagenes2.Images.SetKeyName(16, "")
        Me.Imagenes2.Images.SetKeyName(17, "")
        Me.Imagenes2.Images.SetKeyName(18, "")
        Me.Imagenes2.Images.SetKeyName(19, "")
        Me.Imagenes2.Images.SetKeyName(20, "")
        Me.Imagenes2.Images.SetKeyName(21, "")
        Me.Imagenes2.Images.SetKeyName(22, "")
        Me.Imagenes2.Images.SetKeyName(23, "")
        Me.Imagenes2.Images.SetKeyName(24, "")
        Me.Imagenes2.Images.SetKeyName(25, "")
        Me.Imagenes2.Images.SetKeyName(26, "")
        Me.Imagenes2.Images.SetKeyName(27, "")
        Me.Imagenes2.Images.SetKeyName(28, "")
        Me.Imagenes2.Images.SetKeyName(29, "")
        Me.Imagenes2.Images.SetKeyName(30, "")
        '
        '_TMInmuebles_Button1
        '
        Me._TMInmuebles_Button1.AutoSize = False
        Me._TMInmuebles_Button1.ImageIndex = 6
        Me._TMInmuebles_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TMInmuebles_Button1.Name = "_TMInmuebles_Button1"
        Me._TMInmuebles_Button1.Size = New System.Drawing.Size(24, 22)
        Me._TMInmuebles_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button1.ToolTipText = "Crear nuevo paquete"
        '
        '_TMInmuebles_Button2
        '
        Me._TMInmuebles_Button2.AutoSize = False
        Me._TMInmuebles_Button2.ImageIndex = 15
        Me._TMInmuebles_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TMInmuebles_Button2.Name = "_TMInmuebles_Button2"
        Me._TMInmuebles_Button2.Size = New System.Drawing.Size(24, 22)
        Me._TMInmuebles_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button2.ToolTipText = "Borrar Paquete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        '_TMInmuebles_Button3
        '
        Me._TMInmuebles_Button3.AutoSize = False
        Me._TMInmuebles_Button3.ImageIndex = 3
        Me._TMInmuebles_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TMInmuebles_Button3.Name = "_TMInmuebles_Button3"
        Me._TMInmuebles_Button3.Size = New System.Drawing.Size(24, 22)
        Me._TMInmuebles_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button3.ToolTipText = "Validar Archivo de Inmuebles"
        '
        '_TMInmuebles_Button4
        '
        Me._TMInmuebles_Button4.AutoSize = False
        Me._TMInmuebles_Button4.ImageIndex = 29
        Me._TMInmuebles_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TMInmuebles_Button4.Name = "_TMInmuebles_Button4"
        Me._TMInmuebles_Button4.Size = New System.Drawing.Size(24, 22)
        Me._TMInmuebles_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button4.ToolTipText = "Validar Archivo de Inquilinos"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 27)
        '
        '_TMInmuebles_Button5
        '
        Me._TMInmuebles_Button5.AutoSize = False
        Me._TMInmuebles_Button5.ImageIndex = 26
        Me._TMInmuebles_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TMInmuebles_Button5.Name = "_TMInmuebles_Button5"
        Me._TMInmuebles_Button5.Size = New System.Drawing.Size(24, 22)
        Me._TMInmuebles_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button5.ToolTipText = "Incluir archivo de inmuebles"
        '
        '_TMInmuebles_Button6
        '
        Me._TMInmuebles_Button6.AutoSize = False
        Me._TMInmuebles_Button6.ImageIndex = 28
        Me._TMInmuebles_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TMInmuebles_Button6.Name = "_TMInmuebles_Button6"
        Me._TMInmuebles_Button6.Size = New System.Drawing.Size(24, 22)
        Me._TMInmuebles_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button6.ToolTipText = "Incluir archivo de inquilinos"
        '
        '_TMInmuebles_Button11
        '
        Me._TMInmuebles_Button11.AutoSize = False
        Me._TMInmuebles_Button11.Image = CType(resources.GetObject("_TMInmuebles_Button11.Image"), System.Drawing.Image)
        Me._TMInmuebles_Button11.ImageTransparentColor = System.Drawing.Color.Transparent
        Me._TMInmuebles_Button11.Name = "_TMInmuebles_Button11"
        Me._TMInmuebles_Button11.Size = New System.Drawing.Size(23, 22)
        Me._TMInmuebles_Button11.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button11.ToolTipText = "Incluir archivo de Morosidad"
        '
        '_TMInmuebles_Button12
        '
        Me._TMInmuebles_Button12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._TMInmuebles_Button12.Image = CType(resources.GetObject("_TMInmuebles_Button12.Image"), System.Drawing.Image)
        Me._TMInmuebles_Button12.ImageTransparentColor = System.Drawing.Color.Transparent
        Me._TMInmuebles_Button12.Name = "_TMInmuebles_Button12"
        Me._TMInmuebles_Button12.Size = New System.Drawing.Size(29, 24)
        Me._TMInmuebles_Button12.ToolTipText = "Declarar cero morosidad"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 27)
        '
        '_TMInmuebles_Button7
        '
        Me._TMInmuebles_Button7.AutoSize = False
        Me._TMInmuebles_Button7.ImageIndex = 8
        Me._TMInmuebles_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TMInmuebles_Button7.Name = "_TMInmuebles_Button7"
        Me._TMInmuebles_Button7.Size = New System.Drawing.Size(24, 22)
        Me._TMInmuebles_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button7.ToolTipText = "Excluir archivo"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 27)
        '
        '_TMInmuebles_Button8
        '
        Me._TMInmuebles_Button8.AutoSize = False
        Me._TMInmuebles_Button8.ImageIndex = 9
        Me._TMInmuebles_Button8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TMInmuebles_Button8.Name = "_TMInmuebles_Button8"
        Me._TMInmuebles_Button8.Size = New System.Drawing.Size(24, 22)
        Me._TMInmuebles_Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button8.ToolTipText = "Guardar y exportar paquete XML"
        '
        '_TMInmuebles_Button9
        '
        Me._TMInmuebles_Button9.AutoSize = False
        Me._TMInmuebles_Button9.Name = "_TMInmuebles_Button9"
        Me._TMInmuebles_Button9.Size = New System.Drawing.Size(24, 22)
        '
        '_TMInmuebles_Button10
        '
        Me._TMInmuebles_Button10.AutoSize = False
        Me._TMInmuebles_Button10.ImageIndex = 30
        Me._TMInmuebles_Button10.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TMInmuebles_Button10.Name = "_TMInmuebles_Button10"
        Me._TMInmuebles_Button10.Size = New System.Drawing.Size(24, 22)
        Me._TMInmuebles_Button10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TMInmuebles_Button10.ToolTipText = "Exportar lista de inmuebles e inquilnos a un archivo."
        '
        'ArbolIM
        '
        Me.ArbolIM.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ArbolIM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArbolIM.FullRowSelect = True
        Me.ArbolIM.ImageIndex = 0
        Me.ArbolIM.ImageList = Me.Imagenes
        Me.ArbolIM.Location = New System.Drawing.Point(8, 116)
        Me.ArbolIM.Name = "ArbolIM"
        Me.ArbolIM.SelectedImageIndex = 0
        Me.ArbolIM.Size = New System.Drawing.Size(860, 341)
        Me.ArbolIM.TabIndex = 34
        '
        '_Tabs_TabPage2
        '
        Me._Tabs_TabPage2.Controls.Add(Me.TBDocumentos)
        Me._Tabs_TabPage2.Controls.Add(Me.ArbolDocs)
        Me._Tabs_TabPage2.Controls.Add(Me.Frame6)
        Me._Tabs_TabPage2.Controls.Add(Me.Frame7)
        Me._Tabs_TabPage2.Controls.Add(Me.Frame8)
        Me._Tabs_TabPage2.Controls.Add(Me.Frame9)
        Me._Tabs_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._Tabs_TabPage2.Name = "_Tabs_TabPage2"
        Me._Tabs_TabPage2.Size = New System.Drawing.Size(893, 439)
        Me._Tabs_TabPage2.TabIndex = 2
        Me._Tabs_TabPage2.Text = "Información Documental"
        Me._Tabs_TabPage2.UseVisualStyleBackColor = True
        '
        'TBDocumentos
        '
        Me.TBDocumentos.ImageList = Me.Imagenes
        Me.TBDocumentos.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TBDocumentos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._TBDocumentos_Button1, Me._TBDocumentos_Button2, Me._TBDocumentos_Button3, Me._TBDocumentos_Button4, Me._TBDocumentos_Button5})
        Me.TBDocumentos.Location = New System.Drawing.Point(0, 0)
        Me.TBDocumentos.Name = "TBDocumentos"
        Me.TBDocumentos.Size = New System.Drawing.Size(893, 25)
        Me.TBDocumentos.TabIndex = 23
        '
        '_TBDocumentos_Button1
        '
        Me._TBDocumentos_Button1.AutoSize = False
        Me._TBDocumentos_Button1.ImageIndex = 5
        Me._TBDocumentos_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBDocumentos_Button1.Name = "_TBDocumentos_Button1"
        Me._TBDocumentos_Button1.Size = New System.Drawing.Size(24, 22)
        Me._TBDocumentos_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBDocumentos_Button1.ToolTipText = "Crear nuevo paquete"
        '
        '_TBDocumentos_Button2
        '
        Me._TBDocumentos_Button2.AutoSize = False
        Me._TBDocumentos_Button2.ImageIndex = 14
        Me._TBDocumentos_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBDocumentos_Button2.Name = "_TBDocumentos_Button2"
        Me._TBDocumentos_Button2.Size = New System.Drawing.Size(24, 22)
        Me._TBDocumentos_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBDocumentos_Button2.ToolTipText = "Borrar Paquete"
        '
        '_TBDocumentos_Button3
        '
        Me._TBDocumentos_Button3.AutoSize = False
        Me._TBDocumentos_Button3.ImageIndex = 6
        Me._TBDocumentos_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBDocumentos_Button3.Name = "_TBDocumentos_Button3"
        Me._TBDocumentos_Button3.Size = New System.Drawing.Size(24, 22)
        Me._TBDocumentos_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBDocumentos_Button3.ToolTipText = "Incluir archivo de carteras"
        '
        '_TBDocumentos_Button4
        '
        Me._TBDocumentos_Button4.AutoSize = False
        Me._TBDocumentos_Button4.ImageIndex = 7
        Me._TBDocumentos_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBDocumentos_Button4.Name = "_TBDocumentos_Button4"
        Me._TBDocumentos_Button4.Size = New System.Drawing.Size(24, 22)
        Me._TBDocumentos_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBDocumentos_Button4.ToolTipText = "Excluir archivo de carteras"
        '
        '_TBDocumentos_Button5
        '
        Me._TBDocumentos_Button5.AutoSize = False
        Me._TBDocumentos_Button5.ImageIndex = 8
        Me._TBDocumentos_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBDocumentos_Button5.Name = "_TBDocumentos_Button5"
        Me._TBDocumentos_Button5.Size = New System.Drawing.Size(24, 22)
        Me._TBDocumentos_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBDocumentos_Button5.ToolTipText = "Guardar y exportar paquete XML"
        '
        'ArbolDocs
        '
        Me.ArbolDocs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ArbolDocs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArbolDocs.FullRowSelect = True
        Me.ArbolDocs.ImageIndex = 5
        Me.ArbolDocs.ImageList = Me.Imagenes
        Me.ArbolDocs.Location = New System.Drawing.Point(8, 112)
        Me.ArbolDocs.Name = "ArbolDocs"
        Me.ArbolDocs.SelectedImageIndex = 2
        Me.ArbolDocs.Size = New System.Drawing.Size(860, 345)
        Me.ArbolDocs.TabIndex = 22
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me.PaqueteDocCmbo)
        Me.Frame6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame6.ForeColor = System.Drawing.Color.Blue
        Me.Frame6.Location = New System.Drawing.Point(8, 25)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(642, 41)
        Me.Frame6.TabIndex = 17
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "Paquete de información documental"
        '
        'PaqueteDocCmbo
        '
        Me.PaqueteDocCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.PaqueteDocCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PaqueteDocCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaqueteDocCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PaqueteDocCmbo.Location = New System.Drawing.Point(8, 16)
        Me.PaqueteDocCmbo.Name = "PaqueteDocCmbo"
        Me.PaqueteDocCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PaqueteDocCmbo.Size = New System.Drawing.Size(628, 24)
        Me.PaqueteDocCmbo.TabIndex = 18
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.ReguladoDocCmbo)
        Me.Frame7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame7.ForeColor = System.Drawing.Color.Blue
        Me.Frame7.Location = New System.Drawing.Point(239, 69)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame7.Size = New System.Drawing.Size(522, 41)
        Me.Frame7.TabIndex = 19
        Me.Frame7.TabStop = False
        Me.Frame7.Text = "Participante o producto"
        '
        'ReguladoDocCmbo
        '
        Me.ReguladoDocCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.ReguladoDocCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReguladoDocCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReguladoDocCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ReguladoDocCmbo.Location = New System.Drawing.Point(6, 16)
        Me.ReguladoDocCmbo.Name = "ReguladoDocCmbo"
        Me.ReguladoDocCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ReguladoDocCmbo.Size = New System.Drawing.Size(502, 24)
        Me.ReguladoDocCmbo.TabIndex = 20
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me.PeriodoDocCmbo)
        Me.Frame8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame8.ForeColor = System.Drawing.Color.Blue
        Me.Frame8.Location = New System.Drawing.Point(8, 69)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame8.Size = New System.Drawing.Size(225, 41)
        Me.Frame8.TabIndex = 21
        Me.Frame8.TabStop = False
        Me.Frame8.Text = "Periodo del envío"
        '
        'PeriodoDocCmbo
        '
        Me.PeriodoDocCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.PeriodoDocCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PeriodoDocCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeriodoDocCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PeriodoDocCmbo.Location = New System.Drawing.Point(8, 16)
        Me.PeriodoDocCmbo.Name = "PeriodoDocCmbo"
        Me.PeriodoDocCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PeriodoDocCmbo.Size = New System.Drawing.Size(209, 24)
        Me.PeriodoDocCmbo.TabIndex = 24
        '
        'Frame9
        '
        Me.Frame9.BackColor = System.Drawing.SystemColors.Control
        Me.Frame9.Controls.Add(Me.AnoDocCmbo)
        Me.Frame9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame9.ForeColor = System.Drawing.Color.Blue
        Me.Frame9.Location = New System.Drawing.Point(656, 25)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame9.Size = New System.Drawing.Size(105, 41)
        Me.Frame9.TabIndex = 25
        Me.Frame9.TabStop = False
        Me.Frame9.Text = "Año"
        '
        'AnoDocCmbo
        '
        Me.AnoDocCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.AnoDocCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AnoDocCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AnoDocCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AnoDocCmbo.Location = New System.Drawing.Point(8, 16)
        Me.AnoDocCmbo.Name = "AnoDocCmbo"
        Me.AnoDocCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AnoDocCmbo.Size = New System.Drawing.Size(89, 24)
        Me.AnoDocCmbo.TabIndex = 26
        '
        '_Tabs_TabPage3
        '
        Me._Tabs_TabPage3.Controls.Add(Me.TBPosAbiertas)
        Me._Tabs_TabPage3.Controls.Add(Me.ArbolPA)
        Me._Tabs_TabPage3.Controls.Add(Me.Frame13)
        Me._Tabs_TabPage3.Controls.Add(Me.Frame14)
        Me._Tabs_TabPage3.Controls.Add(Me.Frame15)
        Me._Tabs_TabPage3.Location = New System.Drawing.Point(4, 22)
        Me._Tabs_TabPage3.Name = "_Tabs_TabPage3"
        Me._Tabs_TabPage3.Size = New System.Drawing.Size(893, 439)
        Me._Tabs_TabPage3.TabIndex = 3
        Me._Tabs_TabPage3.Text = "Posiciones Abiertas a Plazo"
        Me._Tabs_TabPage3.UseVisualStyleBackColor = True
        '
        'TBPosAbiertas
        '
        Me.TBPosAbiertas.ImageList = Me.Imagenes
        Me.TBPosAbiertas.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TBPosAbiertas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._TBPosAbiertas_Button1, Me._TBPosAbiertas_Button2, Me._TBPosAbiertas_Button3, Me._TBPosAbiertas_Button4, Me._TBPosAbiertas_Button5, Me._TBPosAbiertas_Button6, Me._TBPosAbiertas_Button7})
        Me.TBPosAbiertas.Location = New System.Drawing.Point(0, 0)
        Me.TBPosAbiertas.Name = "TBPosAbiertas"
        Me.TBPosAbiertas.Size = New System.Drawing.Size(893, 25)
        Me.TBPosAbiertas.TabIndex = 42
        '
        '_TBPosAbiertas_Button1
        '
        Me._TBPosAbiertas_Button1.AutoSize = False
        Me._TBPosAbiertas_Button1.ImageIndex = 5
        Me._TBPosAbiertas_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPosAbiertas_Button1.Name = "_TBPosAbiertas_Button1"
        Me._TBPosAbiertas_Button1.Size = New System.Drawing.Size(24, 22)
        Me._TBPosAbiertas_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPosAbiertas_Button1.ToolTipText = "Crear nuevo paquete de Posiciones Abiertas"
        '
        '_TBPosAbiertas_Button2
        '
        Me._TBPosAbiertas_Button2.AutoSize = False
        Me._TBPosAbiertas_Button2.ImageIndex = 14
        Me._TBPosAbiertas_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPosAbiertas_Button2.Name = "_TBPosAbiertas_Button2"
        Me._TBPosAbiertas_Button2.Size = New System.Drawing.Size(24, 22)
        Me._TBPosAbiertas_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPosAbiertas_Button2.ToolTipText = "Borrar Paquete de Posiciones Abiertas"
        '
        '_TBPosAbiertas_Button3
        '
        Me._TBPosAbiertas_Button3.AutoSize = False
        Me._TBPosAbiertas_Button3.ImageIndex = 10
        Me._TBPosAbiertas_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPosAbiertas_Button3.Name = "_TBPosAbiertas_Button3"
        Me._TBPosAbiertas_Button3.Size = New System.Drawing.Size(24, 22)
        Me._TBPosAbiertas_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPosAbiertas_Button3.ToolTipText = "Validar archivo de Posiciones Abiertas"
        '
        '_TBPosAbiertas_Button4
        '
        Me._TBPosAbiertas_Button4.AutoSize = False
        Me._TBPosAbiertas_Button4.ImageIndex = 6
        Me._TBPosAbiertas_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPosAbiertas_Button4.Name = "_TBPosAbiertas_Button4"
        Me._TBPosAbiertas_Button4.Size = New System.Drawing.Size(24, 22)
        Me._TBPosAbiertas_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPosAbiertas_Button4.ToolTipText = "Incluir archivo de Posiciones Abiertas"
        '
        '_TBPosAbiertas_Button5
        '
        Me._TBPosAbiertas_Button5.AutoSize = False
        Me._TBPosAbiertas_Button5.ImageIndex = 7
        Me._TBPosAbiertas_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPosAbiertas_Button5.Name = "_TBPosAbiertas_Button5"
        Me._TBPosAbiertas_Button5.Size = New System.Drawing.Size(24, 22)
        Me._TBPosAbiertas_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPosAbiertas_Button5.ToolTipText = "Excluir archivo de Posiciones Abiertas"
        '
        '_TBPosAbiertas_Button6
        '
        Me._TBPosAbiertas_Button6.AutoSize = False
        Me._TBPosAbiertas_Button6.ImageIndex = 4
        Me._TBPosAbiertas_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPosAbiertas_Button6.Name = "_TBPosAbiertas_Button6"
        Me._TBPosAbiertas_Button6.Size = New System.Drawing.Size(24, 22)
        Me._TBPosAbiertas_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPosAbiertas_Button6.ToolTipText = "No hay Posiciones Abiertas que reportar"
        '
        '_TBPosAbiertas_Button7
        '
        Me._TBPosAbiertas_Button7.AutoSize = False
        Me._TBPosAbiertas_Button7.ImageIndex = 8
        Me._TBPosAbiertas_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBPosAbiertas_Button7.Name = "_TBPosAbiertas_Button7"
        Me._TBPosAbiertas_Button7.Size = New System.Drawing.Size(24, 22)
        Me._TBPosAbiertas_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBPosAbiertas_Button7.ToolTipText = "Guardar y exportar paquete XML"
        '
        'ArbolPA
        '
        Me.ArbolPA.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ArbolPA.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArbolPA.FullRowSelect = True
        Me.ArbolPA.ImageIndex = 0
        Me.ArbolPA.ImageList = Me.Imagenes
        Me.ArbolPA.Location = New System.Drawing.Point(8, 119)
        Me.ArbolPA.Name = "ArbolPA"
        Me.ArbolPA.SelectedImageIndex = 0
        Me.ArbolPA.Size = New System.Drawing.Size(860, 306)
        Me.ArbolPA.TabIndex = 41
        '
        'Frame13
        '
        Me.Frame13.BackColor = System.Drawing.SystemColors.Control
        Me.Frame13.Controls.Add(Me.ReguladoPACmbo)
        Me.Frame13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame13.ForeColor = System.Drawing.Color.Blue
        Me.Frame13.Location = New System.Drawing.Point(240, 29)
        Me.Frame13.Name = "Frame13"
        Me.Frame13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame13.Size = New System.Drawing.Size(529, 41)
        Me.Frame13.TabIndex = 37
        Me.Frame13.TabStop = False
        Me.Frame13.Text = "Participante o producto"
        '
        'ReguladoPACmbo
        '
        Me.ReguladoPACmbo.BackColor = System.Drawing.SystemColors.Window
        Me.ReguladoPACmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReguladoPACmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReguladoPACmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ReguladoPACmbo.Location = New System.Drawing.Point(8, 16)
        Me.ReguladoPACmbo.Name = "ReguladoPACmbo"
        Me.ReguladoPACmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ReguladoPACmbo.Size = New System.Drawing.Size(513, 24)
        Me.ReguladoPACmbo.TabIndex = 38
        '
        'Frame14
        '
        Me.Frame14.BackColor = System.Drawing.SystemColors.Control
        Me.Frame14.Controls.Add(Me.PaquetePACmbo)
        Me.Frame14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame14.ForeColor = System.Drawing.Color.Blue
        Me.Frame14.Location = New System.Drawing.Point(8, 72)
        Me.Frame14.Name = "Frame14"
        Me.Frame14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame14.Size = New System.Drawing.Size(761, 41)
        Me.Frame14.TabIndex = 39
        Me.Frame14.TabStop = False
        Me.Frame14.Text = "Paquete de Posiciones Abiertas a Plazo"
        '
        'PaquetePACmbo
        '
        Me.PaquetePACmbo.BackColor = System.Drawing.SystemColors.Window
        Me.PaquetePACmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PaquetePACmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaquetePACmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PaquetePACmbo.Location = New System.Drawing.Point(8, 16)
        Me.PaquetePACmbo.Name = "PaquetePACmbo"
        Me.PaquetePACmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PaquetePACmbo.Size = New System.Drawing.Size(745, 24)
        Me.PaquetePACmbo.TabIndex = 40
        '
        '_Tabs_TabPage4
        '
        Me._Tabs_TabPage4.Controls.Add(Me.GIFLoadingAC)
        Me._Tabs_TabPage4.Controls.Add(Me.ProgressBarAC)
        Me._Tabs_TabPage4.Controls.Add(Me.TBAuxiliarCustodia)
        Me._Tabs_TabPage4.Controls.Add(Me.ArbolAuxiliarCustodia)
        Me._Tabs_TabPage4.Controls.Add(Me.GroupBox1)
        Me._Tabs_TabPage4.Controls.Add(Me.GroupBox2)
        Me._Tabs_TabPage4.Controls.Add(Me.GroupBox3)
        Me._Tabs_TabPage4.Location = New System.Drawing.Point(4, 22)
        Me._Tabs_TabPage4.Name = "_Tabs_TabPage4"
        Me._Tabs_TabPage4.Size = New System.Drawing.Size(893, 439)
        Me._Tabs_TabPage4.TabIndex = 4
        Me._Tabs_TabPage4.Text = "Auxiliar de Custodia"
        Me._Tabs_TabPage4.UseVisualStyleBackColor = True
        '
        'GIFLoadingAC
        '
        Me.GIFLoadingAC.Image = CType(resources.GetObject("GIFLoadingAC.Image"), System.Drawing.Image)
        Me.GIFLoadingAC.Location = New System.Drawing.Point(775, 28)
        Me.GIFLoadingAC.Name = "GIFLoadingAC"
        Me.GIFLoadingAC.Size = New System.Drawing.Size(97, 84)
        Me.GIFLoadingAC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.GIFLoadingAC.TabIndex = 50
        Me.GIFLoadingAC.TabStop = False
        Me.GIFLoadingAC.Visible = False
        '
        'ProgressBarAC
        '
        Me.ProgressBarAC.Location = New System.Drawing.Point(8, 417)
        Me.ProgressBarAC.Name = "ProgressBarAC"
        Me.ProgressBarAC.Size = New System.Drawing.Size(860, 15)
        Me.ProgressBarAC.TabIndex = 49
        '
        'TBAuxiliarCustodia
        '
        Me.TBAuxiliarCustodia.ImageList = Me.Imagenes
        Me.TBAuxiliarCustodia.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TBAuxiliarCustodia.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._TBAuxiliarCustodia_Button1, Me._TBAuxiliarCustodia_Button2, Me._TBAuxiliarCustodia_Button3, Me._TBAuxiliarCustodia_Button4, Me._TBAuxiliarCustodia_Button5, Me._TBAuxiliarCustodia_Button7})
        Me.TBAuxiliarCustodia.Location = New System.Drawing.Point(0, 0)
        Me.TBAuxiliarCustodia.Name = "TBAuxiliarCustodia"
        Me.TBAuxiliarCustodia.Size = New System.Drawing.Size(893, 25)
        Me.TBAuxiliarCustodia.TabIndex = 47
        '
        '_TBAuxiliarCustodia_Button1
        '
        Me._TBAuxiliarCustodia_Button1.AutoSize = False
        Me._TBAuxiliarCustodia_Button1.ImageIndex = 5
        Me._TBAuxiliarCustodia_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBAuxiliarCustodia_Button1.Name = "_TBAuxiliarCustodia_Button1"
        Me._TBAuxiliarCustodia_Button1.Size = New System.Drawing.Size(24, 22)
        Me._TBAuxiliarCustodia_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBAuxiliarCustodia_Button1.ToolTipText = "Crear nuevo paquete de Auxiliar de Custodia"
        '
        '_TBAuxiliarCustodia_Button2
        '
        Me._TBAuxiliarCustodia_Button2.AutoSize = False
        Me._TBAuxiliarCustodia_Button2.ImageIndex = 14
        Me._TBAuxiliarCustodia_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBAuxiliarCustodia_Button2.Name = "_TBAuxiliarCustodia_Button2"
        Me._TBAuxiliarCustodia_Button2.Size = New System.Drawing.Size(24, 22)
        Me._TBAuxiliarCustodia_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBAuxiliarCustodia_Button2.ToolTipText = "Borrar Paquete de Auxiliar de Custodia"
        '
        '_TBAuxiliarCustodia_Button3
        '
        Me._TBAuxiliarCustodia_Button3.AutoSize = False
        Me._TBAuxiliarCustodia_Button3.ImageIndex = 10
        Me._TBAuxiliarCustodia_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBAuxiliarCustodia_Button3.Name = "_TBAuxiliarCustodia_Button3"
        Me._TBAuxiliarCustodia_Button3.Size = New System.Drawing.Size(24, 22)
        Me._TBAuxiliarCustodia_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBAuxiliarCustodia_Button3.ToolTipText = "Validar archivo de Auxiliar de Custodia"
        '
        '_TBAuxiliarCustodia_Button4
        '
        Me._TBAuxiliarCustodia_Button4.AutoSize = False
        Me._TBAuxiliarCustodia_Button4.ImageIndex = 6
        Me._TBAuxiliarCustodia_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBAuxiliarCustodia_Button4.Name = "_TBAuxiliarCustodia_Button4"
        Me._TBAuxiliarCustodia_Button4.Size = New System.Drawing.Size(24, 22)
        Me._TBAuxiliarCustodia_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBAuxiliarCustodia_Button4.ToolTipText = "Incluir archivo de Auxiliar de Custodia"
        '
        '_TBAuxiliarCustodia_Button5
        '
        Me._TBAuxiliarCustodia_Button5.AutoSize = False
        Me._TBAuxiliarCustodia_Button5.ImageIndex = 7
        Me._TBAuxiliarCustodia_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBAuxiliarCustodia_Button5.Name = "_TBAuxiliarCustodia_Button5"
        Me._TBAuxiliarCustodia_Button5.Size = New System.Drawing.Size(24, 22)
        Me._TBAuxiliarCustodia_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBAuxiliarCustodia_Button5.ToolTipText = "Excluir archivo de Auxiliar de Custodia"
        '
        '_TBAuxiliarCustodia_Button7
        '
        Me._TBAuxiliarCustodia_Button7.AutoSize = False
        Me._TBAuxiliarCustodia_Button7.ImageIndex = 8
        Me._TBAuxiliarCustodia_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBAuxiliarCustodia_Button7.Name = "_TBAuxiliarCustodia_Button7"
        Me._TBAuxiliarCustodia_Button7.Size = New System.Drawing.Size(24, 22)
        Me._TBAuxiliarCustodia_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBAuxiliarCustodia_Button7.ToolTipText = "Guardar y exportar paquete XML"
        '
        'ArbolAuxiliarCustodia
        '
        Me.ArbolAuxiliarCustodia.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ArbolAuxiliarCustodia.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArbolAuxiliarCustodia.FullRowSelect = True
        Me.ArbolAuxiliarCustodia.ImageIndex = 0
        Me.ArbolAuxiliarCustodia.ImageList = Me.Imagenes
        Me.ArbolAuxiliarCustodia.Location = New System.Drawing.Point(8, 118)
        Me.ArbolAuxiliarCustodia.Name = "ArbolAuxiliarCustodia"
        Me.ArbolAuxiliarCustodia.SelectedImageIndex = 0
        Me.ArbolAuxiliarCustodia.Size = New System.Drawing.Size(860, 314)
        Me.ArbolAuxiliarCustodia.TabIndex = 46
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.ReguladoAuxiliarCustodiaCmbo)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(240, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(529, 41)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Participante"
        '
        'ReguladoAuxiliarCustodiaCmbo
        '
        Me.ReguladoAuxiliarCustodiaCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.ReguladoAuxiliarCustodiaCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReguladoAuxiliarCustodiaCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReguladoAuxiliarCustodiaCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ReguladoAuxiliarCustodiaCmbo.Location = New System.Drawing.Point(8, 16)
        Me.ReguladoAuxiliarCustodiaCmbo.Name = "ReguladoAuxiliarCustodiaCmbo"
        Me.ReguladoAuxiliarCustodiaCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ReguladoAuxiliarCustodiaCmbo.Size = New System.Drawing.Size(513, 24)
        Me.ReguladoAuxiliarCustodiaCmbo.TabIndex = 38
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.PaqueteAuxiliarCustodiaCmbo)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox2.Location = New System.Drawing.Point(8, 71)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(761, 41)
        Me.GroupBox2.TabIndex = 45
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Paquete de Auxiliar de Custodia"
        '
        'PaqueteAuxiliarCustodiaCmbo
        '
        Me.PaqueteAuxiliarCustodiaCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.PaqueteAuxiliarCustodiaCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PaqueteAuxiliarCustodiaCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaqueteAuxiliarCustodiaCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PaqueteAuxiliarCustodiaCmbo.Location = New System.Drawing.Point(8, 16)
        Me.PaqueteAuxiliarCustodiaCmbo.Name = "PaqueteAuxiliarCustodiaCmbo"
        Me.PaqueteAuxiliarCustodiaCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PaqueteAuxiliarCustodiaCmbo.Size = New System.Drawing.Size(745, 24)
        Me.PaqueteAuxiliarCustodiaCmbo.TabIndex = 40
        '
        '_Tabs_TabPage5
        '
        Me._Tabs_TabPage5.Controls.Add(Me.ArbolROII)
        Me._Tabs_TabPage5.Controls.Add(Me.GroupBox7)
        Me._Tabs_TabPage5.Controls.Add(Me.GroupBox4)
        Me._Tabs_TabPage5.Controls.Add(Me.GroupBox5)
        Me._Tabs_TabPage5.Controls.Add(Me.GroupBox6)
        Me._Tabs_TabPage5.Controls.Add(Me.ROII_chk_usar_excel)
        Me._Tabs_TabPage5.Controls.Add(Me.ROII_toolstrip)
        Me._Tabs_TabPage5.Location = New System.Drawing.Point(4, 22)
        Me._Tabs_TabPage5.Name = "_Tabs_TabPage5"
        Me._Tabs_TabPage5.Size = New System.Drawing.Size(893, 439)
        Me._Tabs_TabPage5.TabIndex = 5
        Me._Tabs_TabPage5.Text = "Operaciones Internacionales"
        Me._Tabs_TabPage5.UseVisualStyleBackColor = True
        '
        'ArbolROII
        '
        Me.ArbolROII.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ArbolROII.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArbolROII.FullRowSelect = True
        Me.ArbolROII.ImageIndex = 5
        Me.ArbolROII.ImageList = Me.Imagenes
        Me.ArbolROII.Location = New System.Drawing.Point(12, 123)
        Me.ArbolROII.Name = "ArbolROII"
        Me.ArbolROII.SelectedImageIndex = 5
        Me.ArbolROII.Size = New System.Drawing.Size(860, 306)
        Me.ArbolROII.TabIndex = 54
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox7.Controls.Add(Me.ROII_rolIntermediarioCmbo)
        Me.GroupBox7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox7.Location = New System.Drawing.Point(540, 76)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox7.Size = New System.Drawing.Size(338, 41)
        Me.GroupBox7.TabIndex = 53
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Rol"
        '
        'ROII_rolIntermediarioCmbo
        '
        Me.ROII_rolIntermediarioCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.ROII_rolIntermediarioCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ROII_rolIntermediarioCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ROII_rolIntermediarioCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ROII_rolIntermediarioCmbo.Location = New System.Drawing.Point(8, 16)
        Me.ROII_rolIntermediarioCmbo.Name = "ROII_rolIntermediarioCmbo"
        Me.ROII_rolIntermediarioCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ROII_rolIntermediarioCmbo.Size = New System.Drawing.Size(323, 24)
        Me.ROII_rolIntermediarioCmbo.TabIndex = 38
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox4.Controls.Add(Me.ROII_reguladoCmbo)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox4.Location = New System.Drawing.Point(6, 76)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox4.Size = New System.Drawing.Size(529, 41)
        Me.GroupBox4.TabIndex = 50
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Participante"
        '
        'ROII_reguladoCmbo
        '
        Me.ROII_reguladoCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.ROII_reguladoCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ROII_reguladoCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ROII_reguladoCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ROII_reguladoCmbo.Location = New System.Drawing.Point(8, 16)
        Me.ROII_reguladoCmbo.Name = "ROII_reguladoCmbo"
        Me.ROII_reguladoCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ROII_reguladoCmbo.Size = New System.Drawing.Size(513, 24)
        Me.ROII_reguladoCmbo.TabIndex = 38
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox5.Controls.Add(Me.ROII_paqueteCmbo)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox5.Location = New System.Drawing.Point(249, 30)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox5.Size = New System.Drawing.Size(548, 41)
        Me.GroupBox5.TabIndex = 51
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Paquete"
        '
        'ROII_paqueteCmbo
        '
        Me.ROII_paqueteCmbo.BackColor = System.Drawing.SystemColors.Window
        Me.ROII_paqueteCmbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ROII_paqueteCmbo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ROII_paqueteCmbo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ROII_paqueteCmbo.Location = New System.Drawing.Point(8, 16)
        Me.ROII_paqueteCmbo.Name = "ROII_paqueteCmbo"
        Me.ROII_paqueteCmbo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ROII_paqueteCmbo.Size = New System.Drawing.Size(531, 24)
        Me.ROII_paqueteCmbo.TabIndex = 40
        '
        'ROII_toolstrip
        '
        Me.ROII_toolstrip.ImageList = Me.Imagenes
        Me.ROII_toolstrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ROII_toolstrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ROII_crearPaquete, Me.ROII_borrarPaquete, Me.ROII_validarPaquete, Me.ROII_incluirArchivo, Me.ROII_excluirArchivo, Me.ROII_generarXML})
        Me.ROII_toolstrip.Location = New System.Drawing.Point(0, 0)
        Me.ROII_toolstrip.Name = "ROII_toolstrip"
        Me.ROII_toolstrip.Size = New System.Drawing.Size(893, 25)
        Me.ROII_toolstrip.TabIndex = 48
        '
        'ROII_crearPaquete
        '
        Me.ROII_crearPaquete.AutoSize = False
        Me.ROII_crearPaquete.ImageIndex = 5
        Me.ROII_crearPaquete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ROII_crearPaquete.Name = "ROII_crearPaquete"
        Me.ROII_crearPaquete.Size = New System.Drawing.Size(24, 22)
        Me.ROII_crearPaquete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ROII_crearPaquete.ToolTipText = "Crear nuevo paquete de Operaciones Internacionales"
        '
        'ROII_borrarPaquete
        '
        Me.ROII_borrarPaquete.AutoSize = False
        Me.ROII_borrarPaquete.ImageIndex = 14
        Me.ROII_borrarPaquete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ROII_borrarPaquete.Name = "ROII_borrarPaquete"
        Me.ROII_borrarPaquete.Size = New System.Drawing.Size(24, 22)
        Me.ROII_borrarPaquete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ROII_borrarPaquete.ToolTipText = "Borrar Paquete de Operaciones Internacionales"
        '
        'ROII_validarPaquete
        '
        Me.ROII_validarPaquete.AutoSize = False
        Me.ROII_validarPaquete.ImageIndex = 10
        Me.ROII_validarPaquete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ROII_validarPaquete.Name = "ROII_validarPaquete"
        Me.ROII_validarPaquete.Size = New System.Drawing.Size(24, 22)
        Me.ROII_validarPaquete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ROII_validarPaquete.ToolTipText = "Validar archivo de Operaciones Internacionales"
        '
        'ROII_incluirArchivo
        '
        Me.ROII_incluirArchivo.AutoSize = False
        Me.ROII_incluirArchivo.ImageIndex = 6
        Me.ROII_incluirArchivo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ROII_incluirArchivo.Name = "ROII_incluirArchivo"
        Me.ROII_incluirArchivo.Size = New System.Drawing.Size(24, 22)
        Me.ROII_incluirArchivo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ROII_incluirArchivo.ToolTipText = "Incluir archivo de Operaciones Internacionales"
        '
        'ROII_excluirArchivo
        '
        Me.ROII_excluirArchivo.AutoSize = False
        Me.ROII_excluirArchivo.ImageIndex = 7
        Me.ROII_excluirArchivo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ROII_excluirArchivo.Name = "ROII_excluirArchivo"
        Me.ROII_excluirArchivo.Size = New System.Drawing.Size(24, 22)
        Me.ROII_excluirArchivo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ROII_excluirArchivo.ToolTipText = "Excluir archivo de Operaciones Internacionales"
        '
        'ROII_generarXML
        '
        Me.ROII_generarXML.AutoSize = False
        Me.ROII_generarXML.ImageIndex = 8
        Me.ROII_generarXML.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ROII_generarXML.Name = "ROII_generarXML"
        Me.ROII_generarXML.Size = New System.Drawing.Size(24, 22)
        Me.ROII_generarXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ROII_generarXML.ToolTipText = "Guardar y exportar paquete XML"
        '
        '_Tabs_TabPage6
        '
        Me._Tabs_TabPage6.Controls.Add(Me.IE_chk_usar_excel)
        Me._Tabs_TabPage6.Controls.Add(Me.ArbolIE)
        Me._Tabs_TabPage6.Controls.Add(Me.GroupBox10)
        Me._Tabs_TabPage6.Controls.Add(Me.GroupBox11)
        Me._Tabs_TabPage6.Controls.Add(Me.GroupBox8)
        Me._Tabs_TabPage6.Controls.Add(Me.GroupBox9)
        Me._Tabs_TabPage6.Controls.Add(Me.TBInversiones)
        Me._Tabs_TabPage6.Location = New System.Drawing.Point(4, 22)
        Me._Tabs_TabPage6.Name = "_Tabs_TabPage6"
        Me._Tabs_TabPage6.Size = New System.Drawing.Size(893, 439)
        Me._Tabs_TabPage6.TabIndex = 6
        Me._Tabs_TabPage6.Text = "Inversiones de Empresas"
        Me._Tabs_TabPage6.UseVisualStyleBackColor = True
        '
        'ArbolIE
        '
        Me.ArbolIE.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ArbolIE.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArbolIE.FullRowSelect = True
        Me.ArbolIE.ImageIndex = 0
        Me.ArbolIE.ImageList = Me.Imagenes
        Me.ArbolIE.Location = New System.Drawing.Point(8, 116)
        Me.ArbolIE.Name = "ArbolIE"
        Me.ArbolIE.SelectedImageIndex = 0
        Me.ArbolIE.Size = New System.Drawing.Size(860, 306)
        Me.ArbolIE.TabIndex = 38
        '
        'GroupBox10
        '
        Me.GroupBox10.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox10.Controls.Add(Me.AnoIECombo)
        Me.GroupBox10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox10.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox10.Location = New System.Drawing.Point(771, 29)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox10.Size = New System.Drawing.Size(105, 41)
        Me.GroupBox10.TabIndex = 37
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Año"
        '
        'AnoIECombo
        '
        Me.AnoIECombo.BackColor = System.Drawing.SystemColors.Window
        Me.AnoIECombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AnoIECombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AnoIECombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AnoIECombo.Location = New System.Drawing.Point(8, 16)
        Me.AnoIECombo.Name = "AnoIECombo"
        Me.AnoIECombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AnoIECombo.Size = New System.Drawing.Size(89, 24)
        Me.AnoIECombo.TabIndex = 36
        '
        'GroupBox11
        '
        Me.GroupBox11.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox11.Controls.Add(Me.ProductosIECombo)
        Me.GroupBox11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox11.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox11.Location = New System.Drawing.Point(8, 69)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox11.Size = New System.Drawing.Size(649, 41)
        Me.GroupBox11.TabIndex = 36
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Participante o producto"
        '
        'ProductosIECombo
        '
        Me.ProductosIECombo.BackColor = System.Drawing.SystemColors.Window
        Me.ProductosIECombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProductosIECombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductosIECombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ProductosIECombo.Location = New System.Drawing.Point(8, 16)
        Me.ProductosIECombo.Name = "ProductosIECombo"
        Me.ProductosIECombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProductosIECombo.Size = New System.Drawing.Size(633, 24)
        Me.ProductosIECombo.TabIndex = 31
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox8.Controls.Add(Me.PeriodoIECombo)
        Me.GroupBox8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox8.Location = New System.Drawing.Point(544, 29)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox8.Size = New System.Drawing.Size(225, 41)
        Me.GroupBox8.TabIndex = 34
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Periodo del envío"
        '
        'PeriodoIECombo
        '
        Me.PeriodoIECombo.BackColor = System.Drawing.SystemColors.Window
        Me.PeriodoIECombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PeriodoIECombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeriodoIECombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PeriodoIECombo.Location = New System.Drawing.Point(8, 16)
        Me.PeriodoIECombo.Name = "PeriodoIECombo"
        Me.PeriodoIECombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PeriodoIECombo.Size = New System.Drawing.Size(209, 24)
        Me.PeriodoIECombo.TabIndex = 33
        '
        'GroupBox9
        '
        Me.GroupBox9.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox9.Controls.Add(Me.PaqueteIECombo)
        Me.GroupBox9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox9.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox9.Location = New System.Drawing.Point(8, 29)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox9.Size = New System.Drawing.Size(529, 41)
        Me.GroupBox9.TabIndex = 33
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Paquete de Inversión de Empresa"
        '
        'PaqueteIECombo
        '
        Me.PaqueteIECombo.BackColor = System.Drawing.SystemColors.Window
        Me.PaqueteIECombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PaqueteIECombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaqueteIECombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PaqueteIECombo.Location = New System.Drawing.Point(8, 16)
        Me.PaqueteIECombo.Name = "PaqueteIECombo"
        Me.PaqueteIECombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PaqueteIECombo.Size = New System.Drawing.Size(513, 24)
        Me.PaqueteIECombo.TabIndex = 29
        '
        'TBInversiones
        '
        Me.TBInversiones.ImageList = Me.Imagenes
        Me.TBInversiones.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TBInversiones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._TBInversiones_Button1, Me._TBInversiones_Button2, Me._TBInversiones_Button3, Me._TBInversiones_Button4, Me._TBInversiones_Button5, Me._TBInversiones_Button7, Me._TBInversiones_Button6, Me.ToolStripSeparator5})
        Me.TBInversiones.Location = New System.Drawing.Point(0, 0)
        Me.TBInversiones.Name = "TBInversiones"
        Me.TBInversiones.Size = New System.Drawing.Size(893, 27)
        Me.TBInversiones.TabIndex = 14
        '
        '_TBInversiones_Button1
        '
        Me._TBInversiones_Button1.AutoSize = False
        Me._TBInversiones_Button1.ImageIndex = 5
        Me._TBInversiones_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBInversiones_Button1.Name = "_TBInversiones_Button1"
        Me._TBInversiones_Button1.Size = New System.Drawing.Size(24, 22)
        Me._TBInversiones_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBInversiones_Button1.ToolTipText = "Crear nuevo paquete"
        '
        '_TBInversiones_Button2
        '
        Me._TBInversiones_Button2.AutoSize = False
        Me._TBInversiones_Button2.ImageIndex = 14
        Me._TBInversiones_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBInversiones_Button2.Name = "_TBInversiones_Button2"
        Me._TBInversiones_Button2.Size = New System.Drawing.Size(24, 22)
        Me._TBInversiones_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBInversiones_Button2.ToolTipText = "Borrar paquete"
        '
        '_TBInversiones_Button3
        '
        Me._TBInversiones_Button3.AutoSize = False
        Me._TBInversiones_Button3.ImageIndex = 10
        Me._TBInversiones_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBInversiones_Button3.Name = "_TBInversiones_Button3"
        Me._TBInversiones_Button3.Size = New System.Drawing.Size(24, 22)
        Me._TBInversiones_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBInversiones_Button3.ToolTipText = "Validar archivo"
        '
        '_TBInversiones_Button4
        '
        Me._TBInversiones_Button4.AutoSize = False
        Me._TBInversiones_Button4.ImageIndex = 6
        Me._TBInversiones_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBInversiones_Button4.Name = "_TBInversiones_Button4"
        Me._TBInversiones_Button4.Size = New System.Drawing.Size(24, 22)
        Me._TBInversiones_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBInversiones_Button4.ToolTipText = "Incluir archivo de Inversiones Propias Empresas"
        '
        '_TBInversiones_Button5
        '
        Me._TBInversiones_Button5.AutoSize = False
        Me._TBInversiones_Button5.ImageIndex = 7
        Me._TBInversiones_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBInversiones_Button5.Name = "_TBInversiones_Button5"
        Me._TBInversiones_Button5.Size = New System.Drawing.Size(24, 22)
        Me._TBInversiones_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBInversiones_Button5.ToolTipText = "Excluir archivo"
        '
        '_TBInversiones_Button7
        '
        Me._TBInversiones_Button7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._TBInversiones_Button7.Image = CType(resources.GetObject("_TBInversiones_Button7.Image"), System.Drawing.Image)
        Me._TBInversiones_Button7.ImageTransparentColor = System.Drawing.Color.Transparent
        Me._TBInversiones_Button7.Name = "_TBInversiones_Button7"
        Me._TBInversiones_Button7.Size = New System.Drawing.Size(29, 24)
        Me._TBInversiones_Button7.ToolTipText = "Declarar que no se tienen inversiones para la empresa seleccionada ..."
        '
        '_TBInversiones_Button6
        '
        Me._TBInversiones_Button6.AutoSize = False
        Me._TBInversiones_Button6.ImageIndex = 8
        Me._TBInversiones_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._TBInversiones_Button6.Name = "_TBInversiones_Button6"
        Me._TBInversiones_Button6.Size = New System.Drawing.Size(24, 22)
        Me._TBInversiones_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._TBInversiones_Button6.ToolTipText = "Guardar paquete y exportar a XML"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.AutoSize = False
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(24, 22)
        '
        'AbrirCartDlgOpen
        '
        Me.AbrirCartDlgOpen.Filter = "Texto (*.txt)|*.txt"
        Me.AbrirCartDlgOpen.Title = "Seleccione archivo de origen"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.BuscarTxtBtnNEW)
        Me.Frame3.Controls.Add(Me.ArchOrigenTxt)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.Color.Blue
        Me.Frame3.Location = New System.Drawing.Point(8, 40)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(872, 49)
        Me.Frame3.TabIndex = 3
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Archivo a incluir"
        '
        'BuscarTxtBtnNEW
        '
        Me.BuscarTxtBtnNEW.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BuscarTxtBtnNEW.ImageIndex = 3
        Me.BuscarTxtBtnNEW.ImageList = Me.Imagenes
        Me.BuscarTxtBtnNEW.Location = New System.Drawing.Point(755, 12)
        Me.BuscarTxtBtnNEW.Name = "BuscarTxtBtnNEW"
        Me.BuscarTxtBtnNEW.Size = New System.Drawing.Size(82, 31)
        Me.BuscarTxtBtnNEW.TabIndex = 6
        Me.BuscarTxtBtnNEW.Text = "Explorar..."
        Me.BuscarTxtBtnNEW.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BuscarTxtBtnNEW.UseVisualStyleBackColor = True
        '
        'ArchOrigenTxt
        '
        Me.ArchOrigenTxt.AcceptsReturn = True
        Me.ArchOrigenTxt.BackColor = System.Drawing.SystemColors.Window
        Me.ArchOrigenTxt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArchOrigenTxt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ArchOrigenTxt.Location = New System.Drawing.Point(8, 20)
        Me.ArchOrigenTxt.MaxLength = 0
        Me.ArchOrigenTxt.Name = "ArchOrigenTxt"
        Me.ArchOrigenTxt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ArchOrigenTxt.Size = New System.Drawing.Size(716, 23)
        Me.ArchOrigenTxt.TabIndex = 4
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.BuscarDirBtnNEW)
        Me.Frame1.Controls.Add(Me.DirDestinoTxt)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.Color.Blue
        Me.Frame1.Location = New System.Drawing.Point(8, 562)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(615, 61)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Directorio de salida"
        '
        'BuscarDirBtnNEW
        '
        Me.BuscarDirBtnNEW.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BuscarDirBtnNEW.ImageIndex = 1
        Me.BuscarDirBtnNEW.ImageList = Me.Imagenes
        Me.BuscarDirBtnNEW.Location = New System.Drawing.Point(521, 15)
        Me.BuscarDirBtnNEW.Name = "BuscarDirBtnNEW"
        Me.BuscarDirBtnNEW.Size = New System.Drawing.Size(79, 31)
        Me.BuscarDirBtnNEW.TabIndex = 7
        Me.BuscarDirBtnNEW.Text = "Buscar..."
        Me.BuscarDirBtnNEW.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BuscarDirBtnNEW.UseVisualStyleBackColor = True
        '
        'DirDestinoTxt
        '
        Me.DirDestinoTxt.AcceptsReturn = True
        Me.DirDestinoTxt.BackColor = System.Drawing.SystemColors.Window
        Me.DirDestinoTxt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DirDestinoTxt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DirDestinoTxt.Location = New System.Drawing.Point(8, 16)
        Me.DirDestinoTxt.MaxLength = 0
        Me.DirDestinoTxt.Name = "DirDestinoTxt"
        Me.DirDestinoTxt.ReadOnly = True
        Me.DirDestinoTxt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DirDestinoTxt.Size = New System.Drawing.Size(501, 23)
        Me.DirDestinoTxt.TabIndex = 2
        '
        'BottomBar
        '
        Me.BottomBar.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BottomBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.BottomBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PanelRegulado, Me.PanelAdicional})
        Me.BottomBar.Location = New System.Drawing.Point(0, 637)
        Me.BottomBar.Name = "BottomBar"
        Me.BottomBar.Size = New System.Drawing.Size(910, 22)
        Me.BottomBar.TabIndex = 0
        '
        'PanelRegulado
        '
        Me.PanelRegulado.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.PanelRegulado.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.PanelRegulado.Name = "PanelRegulado"
        Me.PanelRegulado.Size = New System.Drawing.Size(4, 16)
        Me.PanelRegulado.ToolTipText = "Entidad para la cual está configurada la aplicación"
        '
        'PanelAdicional
        '
        Me.PanelAdicional.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.PanelAdicional.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.PanelAdicional.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelAdicional.Name = "PanelAdicional"
        Me.PanelAdicional.Size = New System.Drawing.Size(4, 22)
        '
        'LogoNorrevanImg
        '
        Me.LogoNorrevanImg.Image = CType(resources.GetObject("LogoNorrevanImg.Image"), System.Drawing.Image)
        Me.LogoNorrevanImg.Location = New System.Drawing.Point(20, -6)
        Me.LogoNorrevanImg.Name = "LogoNorrevanImg"
        Me.LogoNorrevanImg.Size = New System.Drawing.Size(209, 66)
        Me.LogoNorrevanImg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LogoNorrevanImg.TabIndex = 15
        Me.LogoNorrevanImg.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.LogoNorrevanImg)
        Me.Panel1.Location = New System.Drawing.Point(629, 566)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(255, 59)
        Me.Panel1.TabIndex = 16
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(910, 659)
        Me.Controls.Add(Me.TBPrincipal)
        Me.Controls.Add(Me.Tabs)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.BottomBar)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.Name = "frmPrincipal"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Convertidor de información a formato XML"
        Me.Frame5.ResumeLayout(False)
        Me.Frame15.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.TBPrincipal.ResumeLayout(False)
        Me.TBPrincipal.PerformLayout()
        Me.Tabs.ResumeLayout(False)
        Me._Tabs_TabPage0.ResumeLayout(False)
        Me._Tabs_TabPage0.PerformLayout()
        Me.TBFondos.ResumeLayout(False)
        Me.TBFondos.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame11.ResumeLayout(False)
        Me.Frame11.PerformLayout()
        Me._Tabs_TabPage1.ResumeLayout(False)
        Me._Tabs_TabPage1.PerformLayout()
        Me.Frame10.ResumeLayout(False)
        Me.Frame2b.ResumeLayout(False)
        Me.Frame6b.ResumeLayout(False)
        Me.Frame8b.ResumeLayout(False)
        Me.TMInmuebles.ResumeLayout(False)
        Me.TMInmuebles.PerformLayout()
        Me._Tabs_TabPage2.ResumeLayout(False)
        Me._Tabs_TabPage2.PerformLayout()
        Me.TBDocumentos.ResumeLayout(False)
        Me.TBDocumentos.PerformLayout()
        Me.Frame6.ResumeLayout(False)
        Me.Frame7.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.Frame9.ResumeLayout(False)
        Me._Tabs_TabPage3.ResumeLayout(False)
        Me._Tabs_TabPage3.PerformLayout()
        Me.TBPosAbiertas.ResumeLayout(False)
        Me.TBPosAbiertas.PerformLayout()
        Me.Frame13.ResumeLayout(False)
        Me.Frame14.ResumeLayout(False)
        Me._Tabs_TabPage4.ResumeLayout(False)
        Me._Tabs_TabPage4.PerformLayout()
        CType(Me.GIFLoadingAC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TBAuxiliarCustodia.ResumeLayout(False)
        Me.TBAuxiliarCustodia.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me._Tabs_TabPage5.ResumeLayout(False)
        Me._Tabs_TabPage5.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ROII_toolstrip.ResumeLayout(False)
        Me.ROII_toolstrip.PerformLayout()
        Me._Tabs_TabPage6.ResumeLayout(False)
        Me._Tabs_TabPage6.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.TBInversiones.ResumeLayout(False)
        Me.TBInversiones.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.BottomBar.ResumeLayout(False)
        Me.BottomBar.PerformLayout()
        CType(Me.LogoNorrevanImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
