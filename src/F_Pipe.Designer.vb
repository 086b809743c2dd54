Partial Class F_Pipe
    Inherits System.Windows.Forms.Form

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container()
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Me.cmbPipeStyle = New ComboBox()
        Me.cmbStructureStyle = New ComboBox()
        Me.ToolStrip1 = New ToolStrip()
        Me.tsUpdate = New ToolStripButton()
        Me.ToolStripLabel1 = New ToolStripLabel()
        Me.cmbNetwork = New ToolStripComboBox()
        Me.ToolStripLabel3 = New ToolStripLabel()
        Me.cmbSurfase = New ToolStripComboBox()
        Me.ToolStripSeparator2 = New ToolStripSeparator()
        Me.ToolStripLabel4 = New ToolStripLabel()
        Me.cmbAligment = New ToolStripComboBox()
        Me.ToolStripLabel2 = New ToolStripLabel()
        Me.cmbPView = New ToolStripComboBox()
        Me.ToolStripSeparator3 = New ToolStripSeparator()
        Me.tsMagic = New ToolStripSplitButton()
        Me.mnuView = New ToolStripMenuItem()
        Me.tsNewSelect = New ToolStripMenuItem()
        Me.ToolStripSeparator15 = New ToolStripSeparator()
        Me.ВыбратьНаЧертежеToolStripMenuItem = New ToolStripMenuItem()
        Me.tsChert = New ToolStripMenuItem()
        Me.tsDethMin = New ToolStripMenuItem()
        Me.tsDethMax = New ToolStripMenuItem()
        Me.ВТаблицеВсеТрубыToolStripMenuItem = New ToolStripMenuItem()
        Me.ВТаблицеВсеКолодцыToolStripMenuItem = New ToolStripMenuItem()
        Me.ВыделитьToolStripMenuItem = New ToolStripMenuItem()
        Me.КолодецToolStripMenuItem = New ToolStripMenuItem()
        Me.ТрубуToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator7 = New ToolStripSeparator()
        Me.ToolStripMenuItem1 = New ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New ToolStripMenuItem()
        Me.ToolStripSeparator4 = New ToolStripSeparator()
        Me.ToolStripMenuItem3 = New ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New ToolStripMenuItem()
        Me.ToolStripSeparator5 = New ToolStripSeparator()
        Me.ToolStripMenuItem6 = New ToolStripMenuItem()
        Me.ToolStripSeparator6 = New ToolStripSeparator()
        Me.ToolStripMenuItem7 = New ToolStripMenuItem()
        Me.ПоменятьСемействоИРазмерКолодцевToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator12 = New ToolStripSeparator()
        Me.ПоднятьОпуститьТрубуToolStripMenuItem = New ToolStripMenuItem()
        Me.ПоднятьОпуститьКолодецToolStripMenuItem = New ToolStripMenuItem()
        Me.НазначитьОтметкуТрубеToolStripMenuItem = New ToolStripMenuItem()
        Me.НазначитьОтметкуКолодцуToolStripMenuItem = New ToolStripMenuItem()
        Me.НазначитьОтметкуСуществующейТрубыToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator17 = New ToolStripSeparator()
        Me.КалькуляцияToolStripMenuItem = New ToolStripMenuItem()
        Me.ПереименоватьКолодецToolStripMenuItem = New ToolStripMenuItem()
        Me.РедактироватьНаПрофилеToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator19 = New ToolStripSeparator()
        Me.УдалитьСетьToolStripMenuItem = New ToolStripMenuItem()
        Me.УдалитьПоверхностьToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator20 = New ToolStripSeparator()
        Me.ОтправитьВВыборкуЖбЭлементовToolStripMenuItem = New ToolStripMenuItem()
        Me.StatusStrip1 = New StatusStrip()
        Me.lblStatus = New ToolStripStatusLabel()
        Me.tsProgress = New ToolStripProgressBar()
        Me.lblSelect = New ToolStripStatusLabel()
        Me.TableLayoutPanel1 = New TableLayoutPanel()
        Me.TableLayoutPanel2 = New TableLayoutPanel()
        Me.GroupBox3 = New GroupBox()
        Me.GroupBox4 = New GroupBox()
        Me.cmbPipeSize = New ComboBox()
        Me.GroupBox6 = New GroupBox()
        Me.cmbPstyle = New ComboBox()
        Me.grdPipe = New DataGridView()
        Me.colPIds = New DataGridViewTextBoxColumn()
        Me.pProfIDS = New DataGridViewTextBoxColumn()
        Me.colPName = New DataGridViewTextBoxColumn()
        Me.colPPrim = New DataGridViewTextBoxColumn()
        Me.colPDiam = New DataGridViewTextBoxColumn()
        Me.colPStenka = New DataGridViewTextBoxColumn()
        Me.colPFamily = New DataGridViewTextBoxColumn()
        Me.colPTip = New DataGridViewTextBoxColumn()
        Me.colPSurf = New DataGridViewTextBoxColumn()
        Me.colPAligm = New DataGridViewTextBoxColumn()
        Me.colPstyle = New DataGridViewTextBoxColumn()
        Me.colPUkon = New DataGridViewTextBoxColumn()
        Me.colSurN = New DataGridViewTextBoxColumn()
        Me.colXN = New DataGridViewTextBoxColumn()
        Me.colYN = New DataGridViewTextBoxColumn()
        Me.colPOtmN = New DataGridViewTextBoxColumn()
        Me.colPSurfN = New DataGridViewTextBoxColumn()
        Me.colSurK = New DataGridViewTextBoxColumn()
        Me.colXK = New DataGridViewTextBoxColumn()
        Me.colYK = New DataGridViewTextBoxColumn()
        Me.colPOtmK = New DataGridViewTextBoxColumn()
        Me.colPSurfK = New DataGridViewTextBoxColumn()
        Me.colPDlina2 = New DataGridViewTextBoxColumn()
        Me.colDlina3 = New DataGridViewTextBoxColumn()
        Me.colDethN = New DataGridViewTextBoxColumn()
        Me.colDethK = New DataGridViewTextBoxColumn()
        Me.cmsPipe = New ContextMenuStrip(Me.components)
        Me.ВыбратьToolStripMenuItem = New ToolStripMenuItem()
        Me.pSelect = New ToolStripMenuItem()
        Me.pDethMin = New ToolStripMenuItem()
        Me.pDethMax = New ToolStripMenuItem()
        Me.pSelectAll = New ToolStripMenuItem()
        Me.pSelAnalog = New ToolStripMenuItem()
        Me.pViev = New ToolStripMenuItem()
        Me.pSelectD = New ToolStripMenuItem()
        Me.PipeL = New ToolStripMenuItem()
        Me.ToolStripSeparator9 = New ToolStripSeparator()
        Me.pSurf = New ToolStripMenuItem()
        Me.НазначитьТрассуToolStripMenuItem1 = New ToolStripMenuItem()
        Me.ToolStripSeparator14 = New ToolStripSeparator()
        Me.pDeth = New ToolStripMenuItem()
        Me.pRevers = New ToolStripMenuItem()
        Me.pFemaly = New ToolStripMenuItem()
        Me.ПоменятьСтильToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator13 = New ToolStripSeparator()
        Me.pUpDown = New ToolStripMenuItem()
        Me.pLevel = New ToolStripMenuItem()
        Me.pLevelPipe = New ToolStripMenuItem()
        Me.TableLayoutPanel3 = New TableLayoutPanel()
        Me.grdStruct = New DataGridView()
        Me.colSIDS = New DataGridViewTextBoxColumn()
        Me.cProfIDS = New DataGridViewTextBoxColumn()
        Me.colSName = New DataGridViewTextBoxColumn()
        Me.colSSort = New DataGridViewTextBoxColumn()
        Me.colSPrim = New DataGridViewTextBoxColumn()
        Me.colSFamile = New DataGridViewTextBoxColumn()
        Me.colSTip = New DataGridViewTextBoxColumn()
        Me.colSSurf = New DataGridViewTextBoxColumn()
        Me.colSAdj = New DataGridViewTextBoxColumn()
        Me.colSAligm = New DataGridViewTextBoxColumn()
        Me.colPK = New DataGridViewTextBoxColumn()
        Me.colSSize = New DataGridViewTextBoxColumn()
        Me.colSStyle = New DataGridViewTextBoxColumn()
        Me.colSX = New DataGridViewTextBoxColumn()
        Me.colSY = New DataGridViewTextBoxColumn()
        Me.colSZ = New DataGridViewTextBoxColumn()
        Me.colGlubina = New DataGridViewTextBoxColumn()
        Me.colSRab = New DataGridViewTextBoxColumn()
        Me.colSOtstoyn = New DataGridViewTextBoxColumn()
        Me.colSRotation = New DataGridViewTextBoxColumn()
        Me.colPipeCount = New DataGridViewTextBoxColumn()
        Me.colSPerepad = New DataGridViewTextBoxColumn()
        Me.cmsStruct = New ContextMenuStrip(Me.components)
        Me.cSelect = New ToolStripMenuItem()
        Me.cSelAnalog = New ToolStripMenuItem()
        Me.cView = New ToolStripMenuItem()
        Me.cSelectAll = New ToolStripMenuItem()
        Me.ToolStripSeparator16 = New ToolStripSeparator()
        Me.cSelectD = New ToolStripMenuItem()
        Me.StructL = New ToolStripMenuItem()
        Me.tscMark = New ToolStripMenuItem()
        Me.ToolStripSeparator10 = New ToolStripSeparator()
        Me.cSurf = New ToolStripMenuItem()
        Me.НазначитьТрассуToolStripMenuItem = New ToolStripMenuItem()
        Me.НазначитьТрассуЕслиНеНазначенаToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator8 = New ToolStripSeparator()
        Me.cSurfMove = New ToolStripMenuItem()
        Me.cDeth = New ToolStripMenuItem()
        Me.cFemaly = New ToolStripMenuItem()
        Me.ПоменятьСтильКолодцаToolStripMenuItem = New ToolStripMenuItem()
        Me.УголПоворотаToolStripMenuItem = New ToolStripMenuItem()
        Me.ТекстToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator11 = New ToolStripSeparator()
        Me.cUpDown = New ToolStripMenuItem()
        Me.cLevel = New ToolStripMenuItem()
        Me.ToolStripSeparator18 = New ToolStripSeparator()
        Me.СортироватьИменаКолодцевToolStripMenuItem = New ToolStripMenuItem()
        Me.НазначитьИменаКолодцевToolStripMenuItem = New ToolStripMenuItem()
        Me.tsDescrToName = New ToolStripMenuItem()
        Me.TableLayoutPanel4 = New TableLayoutPanel()
        Me.GroupBox8 = New GroupBox()
        Me.cmbSstyle = New ComboBox()
        Me.GroupBox7 = New GroupBox()
        Me.cmbStructSize = New ComboBox()
        Me.GroupBox5 = New GroupBox()
        Me.grpPointCount = New GroupBox()
        Me.txtMPoint3 = New TextBox()
        Me.rbtnPoint3 = New RadioButton()
        Me.txtPointChr = New TextBox()
        Me.Label8 = New Label()
        Me.txtMPoint2 = New TextBox()
        Me.txtMPoint1 = New TextBox()
        Me.rbtnPoint2 = New RadioButton()
        Me.rbtnPoint1 = New RadioButton()
        Me.chkPoint = New CheckBox()
        Me.txtPointNumb = New TextBox()
        Me.Label7 = New Label()
        Me.btnPointRename = New Button()
        Me.txtPointMask = New TextBox()
        Me.Label3 = New Label()
        Me.grpUgolCount = New GroupBox()
        Me.txtUgolVal = New TextBox()
        Me.Label6 = New Label()
        Me.chkUgol = New CheckBox()
        Me.txtMUgol2 = New TextBox()
        Me.rbtnUgol4 = New RadioButton()
        Me.txtMUgol4 = New TextBox()
        Me.rbtnUgol3 = New RadioButton()
        Me.txtMUgol3 = New TextBox()
        Me.txtMUgol1 = New TextBox()
        Me.rbtnUgol2 = New RadioButton()
        Me.rbtnUgol1 = New RadioButton()
        Me.txtUgolNumb = New TextBox()
        Me.Label5 = New Label()
        Me.btnUgolRename = New Button()
        Me.txtUgolMask = New TextBox()
        Me.Label2 = New Label()
        Me.grpKolCount = New GroupBox()
        Me.chkKol = New CheckBox()
        Me.txtMK2 = New TextBox()
        Me.rbtnKol4 = New RadioButton()
        Me.txtMK4 = New TextBox()
        Me.rbtnKol3 = New RadioButton()
        Me.txtMK3 = New TextBox()
        Me.txtMK1 = New TextBox()
        Me.rbtnKol2 = New RadioButton()
        Me.rbtnKol1 = New RadioButton()
        Me.txtKolNumb = New TextBox()
        Me.Label4 = New Label()
        Me.btnKolRename = New Button()
        Me.txtKolMask = New TextBox()
        Me.Label1 = New Label()
        Me.TabControl1 = New TabControl()
        Me.TabPage1 = New TabPage()
        Me.TabPage2 = New TabPage()
        Me.TabPage3 = New TabPage()
        Me.TableLayoutPanel6 = New TableLayoutPanel()
        Me.TableLayoutPanel5 = New TableLayoutPanel()
        Me.grdLabel = New DataGridView()
        Me.colIDL = New DataGridViewTextBoxColumn()
        Me.colDescript = New DataGridViewTextBoxColumn()
        Me.colNameL = New DataGridViewTextBoxColumn()
        Me.colStartPointL = New DataGridViewTextBoxColumn()
        Me.cmsLabel = New ContextMenuStrip(Me.components)
        Me.cLabel = New ToolStripMenuItem()
        Me.ВыбратьАналогToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator1 = New ToolStripSeparator()
        Me.ВыделитьМеткиВЧертежеToolStripMenuItem = New ToolStripMenuItem()
        Me.TabPage4 = New TabPage()
        Me.SplitContainer1 = New SplitContainer()
        Me.grdAlign = New DataGridView()
        Me.Column1 = New DataGridViewCheckBoxColumn()
        Me.Column2 = New DataGridViewTextBoxColumn()
        Me.colTrassa = New DataGridViewTextBoxColumn()
        Me.colNAS = New DataGridViewTextBoxColumn()
        Me.ToolStrip2 = New ToolStrip()
        Me.ToolStripButton1 = New ToolStripButton()
        Me.ToolStripButton2 = New ToolStripButton()
        Me.ToolStripSeparator21 = New ToolStripSeparator()
        Me.ToolStripButton3 = New ToolStripButton()
        Me.ToolStripButton4 = New ToolStripButton()
        Me.grdImya = New DataGridView()
        Me.colNID = New DataGridViewTextBoxColumn()
        Me.colNImya = New DataGridViewTextBoxColumn()
        Me.colNewName = New DataGridViewTextBoxColumn()
        Me.colNTip = New DataGridViewTextBoxColumn()
        Me.colNDiam = New DataGridViewTextBoxColumn()
        Me.colNForm = New DataGridViewTextBoxColumn()
        Me.colNAlign = New DataGridViewTextBoxColumn()
        Me.colNPK = New DataGridViewTextBoxColumn()
        Me.colNUgol = New DataGridViewTextBoxColumn()
        Me.colNX = New DataGridViewTextBoxColumn()
        Me.colNY = New DataGridViewTextBoxColumn()
        Me.colNDeth = New DataGridViewTextBoxColumn()
        Me.Grp = New GroupBox()
        Me.lblIndex = New Label()
        Me.btnRename = New Button()
        Me.txtNPerehod = New TextBox()
        Me.Label11 = New Label()
        Me.txtNUgol = New TextBox()
        Me.Label10 = New Label()
        Me.txtNKol = New TextBox()
        Me.Label9 = New Label()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.grdPipe, ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsPipe.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.grdStruct, ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsStruct.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.grpPointCount.SuspendLayout()
        Me.grpUgolCount.SuspendLayout()
        Me.grpKolCount.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        CType(Me.grdLabel, ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsLabel.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.SplitContainer1, ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdAlign, ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.grdImya, ComponentModel.ISupportInitialize).BeginInit()
        Me.Grp.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbPipeStyle
        '
        Me.cmbPipeStyle.Dock = DockStyle.Fill
        Me.cmbPipeStyle.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbPipeStyle.FormattingEnabled = True
        Me.cmbPipeStyle.Location = New Point(3, 16)
        Me.cmbPipeStyle.Name = "cmbPipeStyle"
        Me.cmbPipeStyle.Size = New Size(445, 21)
        Me.cmbPipeStyle.TabIndex = 3
        '
        'cmbStructureStyle
        '
        Me.cmbStructureStyle.Dock = DockStyle.Fill
        Me.cmbStructureStyle.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbStructureStyle.FormattingEnabled = True
        Me.cmbStructureStyle.Location = New Point(3, 16)
        Me.cmbStructureStyle.Name = "cmbStructureStyle"
        Me.cmbStructureStyle.Size = New Size(369, 21)
        Me.cmbStructureStyle.TabIndex = 4
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackColor = Color.Gray
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.tsUpdate, Me.ToolStripLabel1, Me.cmbNetwork, Me.ToolStripLabel3, Me.cmbSurfase, Me.ToolStripSeparator2, Me.ToolStripLabel4, Me.cmbAligment, Me.ToolStripLabel2, Me.cmbPView, Me.ToolStripSeparator3, Me.tsMagic})
        Me.ToolStrip1.Location = New Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New Size(1164, 36)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsUpdate
        '
        Me.tsUpdate.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.tsUpdate.Image = My.Resources.Resources.refresh_over
        Me.tsUpdate.ImageTransparentColor = Color.Magenta
        Me.tsUpdate.Name = "tsUpdate"
        Me.tsUpdate.Size = New Size(23, 33)
        Me.tsUpdate.Text = "Обновить"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.ForeColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New Size(32, 33)
        Me.ToolStripLabel1.Text = "Сеть"
        '
        'cmbNetwork
        '
        Me.cmbNetwork.AutoToolTip = True
        Me.cmbNetwork.BackColor = SystemColors.Info
        Me.cmbNetwork.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbNetwork.Name = "cmbNetwork"
        Me.cmbNetwork.Size = New Size(150, 36)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.ForeColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New Size(78, 33)
        Me.ToolStripLabel3.Text = "Поверхность"
        '
        'cmbSurfase
        '
        Me.cmbSurfase.AutoToolTip = True
        Me.cmbSurfase.BackColor = SystemColors.Info
        Me.cmbSurfase.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbSurfase.Name = "cmbSurfase"
        Me.cmbSurfase.Size = New Size(150, 36)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New Size(6, 36)
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.ForeColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New Size(48, 33)
        Me.ToolStripLabel4.Text = "Трассы"
        '
        'cmbAligment
        '
        Me.cmbAligment.AutoToolTip = True
        Me.cmbAligment.BackColor = SystemColors.Info
        Me.cmbAligment.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbAligment.DropDownWidth = 100
        Me.cmbAligment.Name = "cmbAligment"
        Me.cmbAligment.Size = New Size(200, 36)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.ForeColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New Size(145, 33)
        Me.ToolStripLabel2.Text = "Экранное представление"
        '
        'cmbPView
        '
        Me.cmbPView.AutoToolTip = True
        Me.cmbPView.BackColor = SystemColors.Info
        Me.cmbPView.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbPView.Items.AddRange(New Object() {"Всё", "Геометрия", "Данные труб"})
        Me.cmbPView.Name = "cmbPView"
        Me.cmbPView.Size = New Size(100, 36)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New Size(6, 36)
        '
        'tsMagic
        '
        Me.tsMagic.BackColor = SystemColors.Info
        Me.tsMagic.DropDownItems.AddRange(New ToolStripItem() {Me.mnuView, Me.tsNewSelect, Me.ToolStripSeparator15, Me.ВыбратьНаЧертежеToolStripMenuItem, Me.ВыделитьToolStripMenuItem, Me.ToolStripSeparator7, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripSeparator4, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripSeparator5, Me.ToolStripMenuItem6, Me.ToolStripSeparator6, Me.ToolStripMenuItem7, Me.ПоменятьСемействоИРазмерКолодцевToolStripMenuItem, Me.ToolStripSeparator12, Me.ПоднятьОпуститьТрубуToolStripMenuItem, Me.ПоднятьОпуститьКолодецToolStripMenuItem, Me.НазначитьОтметкуТрубеToolStripMenuItem, Me.НазначитьОтметкуКолодцуToolStripMenuItem, Me.НазначитьОтметкуСуществующейТрубыToolStripMenuItem, Me.ToolStripSeparator17, Me.КалькуляцияToolStripMenuItem, Me.ПереименоватьКолодецToolStripMenuItem, Me.РедактироватьНаПрофилеToolStripMenuItem, Me.ToolStripSeparator19, Me.УдалитьСетьToolStripMenuItem, Me.УдалитьПоверхностьToolStripMenuItem, Me.ToolStripSeparator20, Me.ОтправитьВВыборкуЖбЭлементовToolStripMenuItem})
        Me.tsMagic.ForeColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.tsMagic.Image = My.Resources.Resources.Волшебство
        Me.tsMagic.ImageTransparentColor = Color.Magenta
        Me.tsMagic.Name = "tsMagic"
        Me.tsMagic.Size = New Size(116, 33)
        Me.tsMagic.Text = "Абра-кадабра"
        '
        'mnuView
        '
        Me.mnuView.CheckOnClick = True
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New Size(305, 22)
        Me.mnuView.Text = "Отображать только выбранные"
        '
        'tsNewSelect
        '
        Me.tsNewSelect.Checked = True
        Me.tsNewSelect.CheckOnClick = True
        Me.tsNewSelect.CheckState = CheckState.Checked
        Me.tsNewSelect.Name = "tsNewSelect"
        Me.tsNewSelect.Size = New Size(305, 22)
        Me.tsNewSelect.Text = "Новый выбор"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New Size(302, 6)
        '
        'ВыбратьНаЧертежеToolStripMenuItem
        '
        Me.ВыбратьНаЧертежеToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.tsChert, Me.tsDethMin, Me.tsDethMax, Me.ВТаблицеВсеТрубыToolStripMenuItem, Me.ВТаблицеВсеКолодцыToolStripMenuItem})
        Me.ВыбратьНаЧертежеToolStripMenuItem.Name = "ВыбратьНаЧертежеToolStripMenuItem"
        Me.ВыбратьНаЧертежеToolStripMenuItem.Size = New Size(305, 22)
        Me.ВыбратьНаЧертежеToolStripMenuItem.Text = "Выбрать"
        '
        'tsChert
        '
        Me.tsChert.Image = My.Resources.Resources._Select
        Me.tsChert.Name = "tsChert"
        Me.tsChert.Size = New Size(243, 22)
        Me.tsChert.Text = "На чертеже"
        '
        'tsDethMin
        '
        Me.tsDethMin.Name = "tsDethMin"
        Me.tsDethMin.Size = New Size(243, 22)
        Me.tsDethMin.Text = "В таблице если глубина менее"
        '
        'tsDethMax
        '
        Me.tsDethMax.Name = "tsDethMax"
        Me.tsDethMax.Size = New Size(243, 22)
        Me.tsDethMax.Text = "В таблице если глубина более"
        '
        'ВТаблицеВсеТрубыToolStripMenuItem
        '
        Me.ВТаблицеВсеТрубыToolStripMenuItem.Image = My.Resources.Resources.Select_in_grid
        Me.ВТаблицеВсеТрубыToolStripMenuItem.Name = "ВТаблицеВсеТрубыToolStripMenuItem"
        Me.ВТаблицеВсеТрубыToolStripMenuItem.Size = New Size(243, 22)
        Me.ВТаблицеВсеТрубыToolStripMenuItem.Text = "В таблице все трубы"
        '
        'ВТаблицеВсеКолодцыToolStripMenuItem
        '
        Me.ВТаблицеВсеКолодцыToolStripMenuItem.Image = My.Resources.Resources.Select_in_grid
        Me.ВТаблицеВсеКолодцыToolStripMenuItem.Name = "ВТаблицеВсеКолодцыToolStripMenuItem"
        Me.ВТаблицеВсеКолодцыToolStripMenuItem.Size = New Size(243, 22)
        Me.ВТаблицеВсеКолодцыToolStripMenuItem.Text = "В таблице все колодцы"
        '
        'ВыделитьToolStripMenuItem
        '
        Me.ВыделитьToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.КолодецToolStripMenuItem, Me.ТрубуToolStripMenuItem})
        Me.ВыделитьToolStripMenuItem.Name = "ВыделитьToolStripMenuItem"
        Me.ВыделитьToolStripMenuItem.Size = New Size(305, 22)
        Me.ВыделитьToolStripMenuItem.Text = "Показать"
        '
        'КолодецToolStripMenuItem
        '
        Me.КолодецToolStripMenuItem.Name = "КолодецToolStripMenuItem"
        Me.КолодецToolStripMenuItem.Size = New Size(121, 22)
        Me.КолодецToolStripMenuItem.Text = "Колодец"
        '
        'ТрубуToolStripMenuItem
        '
        Me.ТрубуToolStripMenuItem.Name = "ТрубуToolStripMenuItem"
        Me.ТрубуToolStripMenuItem.Size = New Size(121, 22)
        Me.ТрубуToolStripMenuItem.Text = "Трубу"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New Size(302, 6)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New Size(305, 22)
        Me.ToolStripMenuItem1.Text = "Назначить поверхность трубам"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New Size(305, 22)
        Me.ToolStripMenuItem2.Text = "Назначить поверхность колодцам"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New Size(302, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New Size(305, 22)
        Me.ToolStripMenuItem3.Text = "Подтянуть колодцы к поверхности"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New Size(305, 22)
        Me.ToolStripMenuItem4.Text = "Назначить глубину заложения труб"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New Size(305, 22)
        Me.ToolStripMenuItem5.Text = "Задать глубину отстойника"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New Size(302, 6)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New Size(305, 22)
        Me.ToolStripMenuItem6.Text = "Развернуть трубу"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New Size(302, 6)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New Size(305, 22)
        Me.ToolStripMenuItem7.Text = "Поменять семейство и размер труб"
        '
        'ПоменятьСемействоИРазмерКолодцевToolStripMenuItem
        '
        Me.ПоменятьСемействоИРазмерКолодцевToolStripMenuItem.Name = "ПоменятьСемействоИРазмерКолодцевToolStripMenuItem"
        Me.ПоменятьСемействоИРазмерКолодцевToolStripMenuItem.Size = New Size(305, 22)
        Me.ПоменятьСемействоИРазмерКолодцевToolStripMenuItem.Text = "Поменять семейство и размер колодцев"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New Size(302, 6)
        '
        'ПоднятьОпуститьТрубуToolStripMenuItem
        '
        Me.ПоднятьОпуститьТрубуToolStripMenuItem.Name = "ПоднятьОпуститьТрубуToolStripMenuItem"
        Me.ПоднятьОпуститьТрубуToolStripMenuItem.Size = New Size(305, 22)
        Me.ПоднятьОпуститьТрубуToolStripMenuItem.Text = "Поднять / опустить трубу"
        '
        'ПоднятьОпуститьКолодецToolStripMenuItem
        '
        Me.ПоднятьОпуститьКолодецToolStripMenuItem.Name = "ПоднятьОпуститьКолодецToolStripMenuItem"
        Me.ПоднятьОпуститьКолодецToolStripMenuItem.Size = New Size(305, 22)
        Me.ПоднятьОпуститьКолодецToolStripMenuItem.Text = "Поднять / опустить колодец"
        '
        'НазначитьОтметкуТрубеToolStripMenuItem
        '
        Me.НазначитьОтметкуТрубеToolStripMenuItem.Name = "НазначитьОтметкуТрубеToolStripMenuItem"
        Me.НазначитьОтметкуТрубеToolStripMenuItem.Size = New Size(305, 22)
        Me.НазначитьОтметкуТрубеToolStripMenuItem.Text = "Назначить отметку трубе"
        '
        'НазначитьОтметкуКолодцуToolStripMenuItem
        '
        Me.НазначитьОтметкуКолодцуToolStripMenuItem.Name = "НазначитьОтметкуКолодцуToolStripMenuItem"
        Me.НазначитьОтметкуКолодцуToolStripMenuItem.Size = New Size(305, 22)
        Me.НазначитьОтметкуКолодцуToolStripMenuItem.Text = "Назначить отметку колодцу"
        '
        'НазначитьОтметкуСуществующейТрубыToolStripMenuItem
        '
        Me.НазначитьОтметкуСуществующейТрубыToolStripMenuItem.Name = "НазначитьОтметкуСуществующейТрубыToolStripMenuItem"
        Me.НазначитьОтметкуСуществующейТрубыToolStripMenuItem.Size = New Size(305, 22)
        Me.НазначитьОтметкуСуществующейТрубыToolStripMenuItem.Text = "Назначить отметку существующей трубы"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New Size(302, 6)
        '
        'КалькуляцияToolStripMenuItem
        '
        Me.КалькуляцияToolStripMenuItem.Name = "КалькуляцияToolStripMenuItem"
        Me.КалькуляцияToolStripMenuItem.Size = New Size(305, 22)
        Me.КалькуляцияToolStripMenuItem.Text = "Калькуляция"
        '
        'ПереименоватьКолодецToolStripMenuItem
        '
        Me.ПереименоватьКолодецToolStripMenuItem.Name = "ПереименоватьКолодецToolStripMenuItem"
        Me.ПереименоватьКолодецToolStripMenuItem.Size = New Size(305, 22)
        Me.ПереименоватьКолодецToolStripMenuItem.Text = "Переименовать колодец"
        '
        'РедактироватьНаПрофилеToolStripMenuItem
        '
        Me.РедактироватьНаПрофилеToolStripMenuItem.Name = "РедактироватьНаПрофилеToolStripMenuItem"
        Me.РедактироватьНаПрофилеToolStripMenuItem.Size = New Size(305, 22)
        Me.РедактироватьНаПрофилеToolStripMenuItem.Text = "Редактировать на профиле"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New Size(302, 6)
        '
        'УдалитьСетьToolStripMenuItem
        '
        Me.УдалитьСетьToolStripMenuItem.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.УдалитьСетьToolStripMenuItem.Name = "УдалитьСетьToolStripMenuItem"
        Me.УдалитьСетьToolStripMenuItem.Size = New Size(305, 22)
        Me.УдалитьСетьToolStripMenuItem.Text = "Удалить сеть"
        '
        'УдалитьПоверхностьToolStripMenuItem
        '
        Me.УдалитьПоверхностьToolStripMenuItem.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.УдалитьПоверхностьToolStripMenuItem.Name = "УдалитьПоверхностьToolStripMenuItem"
        Me.УдалитьПоверхностьToolStripMenuItem.Size = New Size(305, 22)
        Me.УдалитьПоверхностьToolStripMenuItem.Text = "Удалить поверхность"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New Size(302, 6)
        '
        'ОтправитьВВыборкуЖбЭлементовToolStripMenuItem
        '
        Me.ОтправитьВВыборкуЖбЭлементовToolStripMenuItem.BackColor = Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ОтправитьВВыборкуЖбЭлементовToolStripMenuItem.Name = "ОтправитьВВыборкуЖбЭлементовToolStripMenuItem"
        Me.ОтправитьВВыборкуЖбЭлементовToolStripMenuItem.Size = New Size(305, 22)
        Me.ОтправитьВВыборкуЖбЭлементовToolStripMenuItem.Text = "Отправить в выборку ж/б элементов"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New ToolStripItem() {Me.lblStatus, Me.tsProgress, Me.lblSelect})
        Me.StatusStrip1.Location = New Point(0, 461)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New Size(1164, 22)
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New Size(120, 17)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'tsProgress
        '
        Me.tsProgress.Name = "tsProgress"
        Me.tsProgress.Size = New Size(100, 16)
        Me.tsProgress.Visible = False
        '
        'lblSelect
        '
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New Size(64, 17)
        Me.lblSelect.Text = "Выбранно"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.grdPipe, 0, 1)
        Me.TableLayoutPanel1.Dock = DockStyle.Fill
        Me.TableLayoutPanel1.Location = New Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New Size(1150, 393)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 40.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 40.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox3, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox4, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox6, 2, 0)
        Me.TableLayoutPanel2.Dock = DockStyle.Fill
        Me.TableLayoutPanel2.Location = New Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New Size(1144, 44)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbPipeStyle)
        Me.GroupBox3.Dock = DockStyle.Fill
        Me.GroupBox3.Location = New Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New Size(451, 38)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Стили труб"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmbPipeSize)
        Me.GroupBox4.Dock = DockStyle.Fill
        Me.GroupBox4.Location = New Point(460, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New Size(451, 38)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Типоразмеры"
        '
        'cmbPipeSize
        '
        Me.cmbPipeSize.Dock = DockStyle.Fill
        Me.cmbPipeSize.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbPipeSize.FormattingEnabled = True
        Me.cmbPipeSize.Location = New Point(3, 16)
        Me.cmbPipeSize.Name = "cmbPipeSize"
        Me.cmbPipeSize.Size = New Size(445, 21)
        Me.cmbPipeSize.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cmbPstyle)
        Me.GroupBox6.Dock = DockStyle.Fill
        Me.GroupBox6.Location = New Point(917, 3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New Size(224, 38)
        Me.GroupBox6.TabIndex = 2
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Стили труб"
        '
        'cmbPstyle
        '
        Me.cmbPstyle.Dock = DockStyle.Fill
        Me.cmbPstyle.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbPstyle.FormattingEnabled = True
        Me.cmbPstyle.Location = New Point(3, 16)
        Me.cmbPstyle.Name = "cmbPstyle"
        Me.cmbPstyle.Size = New Size(218, 21)
        Me.cmbPstyle.TabIndex = 0
        '
        'grdPipe
        '
        Me.grdPipe.AllowUserToAddRows = False
        Me.grdPipe.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.grdPipe.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = SystemColors.Control
        DataGridViewCellStyle2.Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle2.ForeColor = SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = DataGridViewTriState.[True]
        Me.grdPipe.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdPipe.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdPipe.Columns.AddRange(New DataGridViewColumn() {Me.colPIds, Me.pProfIDS, Me.colPName, Me.colPPrim, Me.colPDiam, Me.colPStenka, Me.colPFamily, Me.colPTip, Me.colPSurf, Me.colPAligm, Me.colPstyle, Me.colPUkon, Me.colSurN, Me.colXN, Me.colYN, Me.colPOtmN, Me.colPSurfN, Me.colSurK, Me.colXK, Me.colYK, Me.colPOtmK, Me.colPSurfK, Me.colPDlina2, Me.colDlina3, Me.colDethN, Me.colDethK})
        Me.grdPipe.ContextMenuStrip = Me.cmsPipe
        Me.grdPipe.Dock = DockStyle.Fill
        Me.grdPipe.Location = New Point(3, 53)
        Me.grdPipe.Name = "grdPipe"
        Me.grdPipe.RowHeadersWidth = 75
        Me.grdPipe.Size = New Size(1144, 337)
        Me.grdPipe.TabIndex = 1
        '
        'colPIds
        '
        DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPIds.DefaultCellStyle = DataGridViewCellStyle3
        Me.colPIds.HeaderText = "IDS"
        Me.colPIds.Name = "colPIds"
        Me.colPIds.ReadOnly = True
        Me.colPIds.Visible = False
        '
        'pProfIDS
        '
        Me.pProfIDS.HeaderText = "pProfIDS"
        Me.pProfIDS.Name = "pProfIDS"
        Me.pProfIDS.ReadOnly = True
        Me.pProfIDS.Visible = False
        '
        'colPName
        '
        DataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPName.DefaultCellStyle = DataGridViewCellStyle4
        Me.colPName.HeaderText = "Имя"
        Me.colPName.Name = "colPName"
        Me.colPName.Width = 50
        '
        'colPPrim
        '
        Me.colPPrim.HeaderText = "Описание"
        Me.colPPrim.Name = "colPPrim"
        Me.colPPrim.Width = 250
        '
        'colPDiam
        '
        DataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPDiam.DefaultCellStyle = DataGridViewCellStyle5
        Me.colPDiam.HeaderText = "Внутренний диаметр"
        Me.colPDiam.Name = "colPDiam"
        Me.colPDiam.Width = 75
        '
        'colPStenka
        '
        DataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPStenka.DefaultCellStyle = DataGridViewCellStyle6
        Me.colPStenka.HeaderText = "Толщина стенки"
        Me.colPStenka.Name = "colPStenka"
        Me.colPStenka.Width = 75
        '
        'colPFamily
        '
        Me.colPFamily.HeaderText = "Семейство"
        Me.colPFamily.Name = "colPFamily"
        Me.colPFamily.Width = 200
        '
        'colPTip
        '
        Me.colPTip.HeaderText = "Типоразмер"
        Me.colPTip.Name = "colPTip"
        Me.colPTip.Width = 300
        '
        'colPSurf
        '
        Me.colPSurf.HeaderText = "Поверхность"
        Me.colPSurf.Name = "colPSurf"
        Me.colPSurf.Width = 125
        '
        'colPAligm
        '
        Me.colPAligm.HeaderText = "Опорная трасса"
        Me.colPAligm.Name = "colPAligm"
        '
        'colPstyle
        '
        Me.colPstyle.HeaderText = "Стиль трубы"
        Me.colPstyle.Name = "colPstyle"
        '
        'colPUkon
        '
        DataGridViewCellStyle7.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPUkon.DefaultCellStyle = DataGridViewCellStyle7
        Me.colPUkon.HeaderText = "Уклон"
        Me.colPUkon.Name = "colPUkon"
        Me.colPUkon.Width = 75
        '
        'colSurN
        '
        DataGridViewCellStyle8.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSurN.DefaultCellStyle = DataGridViewCellStyle8
        Me.colSurN.HeaderText = "Начальный колодец"
        Me.colSurN.Name = "colSurN"
        '
        'colXN
        '
        DataGridViewCellStyle9.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colXN.DefaultCellStyle = DataGridViewCellStyle9
        Me.colXN.HeaderText = "X coord"
        Me.colXN.Name = "colXN"
        Me.colXN.Width = 75
        '
        'colYN
        '
        DataGridViewCellStyle10.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colYN.DefaultCellStyle = DataGridViewCellStyle10
        Me.colYN.HeaderText = "Y coord"
        Me.colYN.Name = "colYN"
        Me.colYN.Width = 75
        '
        'colPOtmN
        '
        DataGridViewCellStyle11.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPOtmN.DefaultCellStyle = DataGridViewCellStyle11
        Me.colPOtmN.HeaderText = "Отметка трубы в начале"
        Me.colPOtmN.Name = "colPOtmN"
        Me.colPOtmN.Width = 75
        '
        'colPSurfN
        '
        DataGridViewCellStyle12.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPSurfN.DefaultCellStyle = DataGridViewCellStyle12
        Me.colPSurfN.HeaderText = "Отметка земли в начале"
        Me.colPSurfN.Name = "colPSurfN"
        Me.colPSurfN.Width = 75
        '
        'colSurK
        '
        DataGridViewCellStyle13.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSurK.DefaultCellStyle = DataGridViewCellStyle13
        Me.colSurK.HeaderText = "Конечный колодец"
        Me.colSurK.Name = "colSurK"
        '
        'colXK
        '
        DataGridViewCellStyle14.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colXK.DefaultCellStyle = DataGridViewCellStyle14
        Me.colXK.HeaderText = "X coord"
        Me.colXK.Name = "colXK"
        Me.colXK.Width = 75
        '
        'colYK
        '
        DataGridViewCellStyle15.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colYK.DefaultCellStyle = DataGridViewCellStyle15
        Me.colYK.HeaderText = "Y coord"
        Me.colYK.Name = "colYK"
        Me.colYK.Width = 75
        '
        'colPOtmK
        '
        DataGridViewCellStyle16.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPOtmK.DefaultCellStyle = DataGridViewCellStyle16
        Me.colPOtmK.HeaderText = "Отметка трубы в конце"
        Me.colPOtmK.Name = "colPOtmK"
        Me.colPOtmK.Width = 75
        '
        'colPSurfK
        '
        DataGridViewCellStyle17.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPSurfK.DefaultCellStyle = DataGridViewCellStyle17
        Me.colPSurfK.HeaderText = "Отметка земли в конце"
        Me.colPSurfK.Name = "colPSurfK"
        Me.colPSurfK.Width = 75
        '
        'colPDlina2
        '
        DataGridViewCellStyle18.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPDlina2.DefaultCellStyle = DataGridViewCellStyle18
        Me.colPDlina2.HeaderText = "2D длина"
        Me.colPDlina2.Name = "colPDlina2"
        Me.colPDlina2.Width = 75
        '
        'colDlina3
        '
        DataGridViewCellStyle19.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colDlina3.DefaultCellStyle = DataGridViewCellStyle19
        Me.colDlina3.HeaderText = "3D длина"
        Me.colDlina3.Name = "colDlina3"
        Me.colDlina3.Width = 75
        '
        'colDethN
        '
        DataGridViewCellStyle20.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle20.Format = "N2"
        DataGridViewCellStyle20.NullValue = Nothing
        Me.colDethN.DefaultCellStyle = DataGridViewCellStyle20
        Me.colDethN.HeaderText = "Заглубление в начале"
        Me.colDethN.Name = "colDethN"
        Me.colDethN.Width = 90
        '
        'colDethK
        '
        DataGridViewCellStyle21.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle21.Format = "N2"
        DataGridViewCellStyle21.NullValue = Nothing
        Me.colDethK.DefaultCellStyle = DataGridViewCellStyle21
        Me.colDethK.HeaderText = "Заглубление в конце"
        Me.colDethK.Name = "colDethK"
        Me.colDethK.Width = 90
        '
        'cmsPipe
        '
        Me.cmsPipe.Items.AddRange(New ToolStripItem() {Me.ВыбратьToolStripMenuItem, Me.pViev, Me.pSelectD, Me.PipeL, Me.ToolStripSeparator9, Me.pSurf, Me.НазначитьТрассуToolStripMenuItem1, Me.ToolStripSeparator14, Me.pDeth, Me.pRevers, Me.pFemaly, Me.ПоменятьСтильToolStripMenuItem, Me.ToolStripSeparator13, Me.pUpDown, Me.pLevel, Me.pLevelPipe})
        Me.cmsPipe.Name = "cmsPipe"
        Me.cmsPipe.Size = New Size(307, 308)
        '
        'ВыбратьToolStripMenuItem
        '
        Me.ВыбратьToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.pSelect, Me.pDethMin, Me.pDethMax, Me.pSelectAll, Me.pSelAnalog})
        Me.ВыбратьToolStripMenuItem.Name = "ВыбратьToolStripMenuItem"
        Me.ВыбратьToolStripMenuItem.Size = New Size(306, 22)
        Me.ВыбратьToolStripMenuItem.Text = "Выбрать"
        '
        'pSelect
        '
        Me.pSelect.Image = My.Resources.Resources._Select
        Me.pSelect.Name = "pSelect"
        Me.pSelect.Size = New Size(243, 22)
        Me.pSelect.Text = "Выбрать на чертеже"
        '
        'pDethMin
        '
        Me.pDethMin.Name = "pDethMin"
        Me.pDethMin.Size = New Size(243, 22)
        Me.pDethMin.Text = "В таблице если глубина менее"
        '
        'pDethMax
        '
        Me.pDethMax.Name = "pDethMax"
        Me.pDethMax.Size = New Size(243, 22)
        Me.pDethMax.Text = "В таблице если глубина более"
        '
        'pSelectAll
        '
        Me.pSelectAll.Image = My.Resources.Resources.Select_in_grid
        Me.pSelectAll.Name = "pSelectAll"
        Me.pSelectAll.Size = New Size(243, 22)
        Me.pSelectAll.Text = "В таблице все трубы"
        '
        'pSelAnalog
        '
        Me.pSelAnalog.Name = "pSelAnalog"
        Me.pSelAnalog.Size = New Size(243, 22)
        Me.pSelAnalog.Text = "Аналог"
        '
        'pViev
        '
        Me.pViev.Name = "pViev"
        Me.pViev.Size = New Size(306, 22)
        Me.pViev.Text = "Показать трубу"
        '
        'pSelectD
        '
        Me.pSelectD.Name = "pSelectD"
        Me.pSelectD.Size = New Size(306, 22)
        Me.pSelectD.Text = "Выделить"
        '
        'PipeL
        '
        Me.PipeL.Name = "PipeL"
        Me.PipeL.Size = New Size(306, 22)
        Me.PipeL.Text = "Выделить метку"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New Size(303, 6)
        '
        'pSurf
        '
        Me.pSurf.Name = "pSurf"
        Me.pSurf.Size = New Size(306, 22)
        Me.pSurf.Text = "Назначить поверхность"
        '
        'НазначитьТрассуToolStripMenuItem1
        '
        Me.НазначитьТрассуToolStripMenuItem1.Name = "НазначитьТрассуToolStripMenuItem1"
        Me.НазначитьТрассуToolStripMenuItem1.Size = New Size(306, 22)
        Me.НазначитьТрассуToolStripMenuItem1.Text = "Назначить трассу"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New Size(303, 6)
        '
        'pDeth
        '
        Me.pDeth.Name = "pDeth"
        Me.pDeth.Size = New Size(306, 22)
        Me.pDeth.Text = "Назначить глубину заложения труб"
        '
        'pRevers
        '
        Me.pRevers.Name = "pRevers"
        Me.pRevers.Size = New Size(306, 22)
        Me.pRevers.Text = "Развернуть трубу"
        '
        'pFemaly
        '
        Me.pFemaly.Name = "pFemaly"
        Me.pFemaly.Size = New Size(306, 22)
        Me.pFemaly.Text = "Поменять семейство и типоразмер"
        '
        'ПоменятьСтильToolStripMenuItem
        '
        Me.ПоменятьСтильToolStripMenuItem.Name = "ПоменятьСтильToolStripMenuItem"
        Me.ПоменятьСтильToolStripMenuItem.Size = New Size(306, 22)
        Me.ПоменятьСтильToolStripMenuItem.Text = "Поменять стиль"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New Size(303, 6)
        '
        'pUpDown
        '
        Me.pUpDown.Name = "pUpDown"
        Me.pUpDown.Size = New Size(306, 22)
        Me.pUpDown.Text = "Поднять / опустить трубу"
        '
        'pLevel
        '
        Me.pLevel.Name = "pLevel"
        Me.pLevel.Size = New Size(306, 22)
        Me.pLevel.Text = "Назначить отметку трубе"
        '
        'pLevelPipe
        '
        Me.pLevelPipe.Name = "pLevelPipe"
        Me.pLevelPipe.Size = New Size(306, 22)
        Me.pLevelPipe.Text = "Назначить отметки существующей трубы"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.grdStruct, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 0, 0)
        Me.TableLayoutPanel3.Dock = DockStyle.Fill
        Me.TableLayoutPanel3.Location = New Point(3, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New RowStyle(SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New Size(1150, 393)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'grdStruct
        '
        Me.grdStruct.AllowUserToAddRows = False
        Me.grdStruct.AllowUserToDeleteRows = False
        DataGridViewCellStyle22.BackColor = Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.grdStruct.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle22
        DataGridViewCellStyle23.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle23.BackColor = SystemColors.Control
        DataGridViewCellStyle23.Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle23.ForeColor = SystemColors.WindowText
        DataGridViewCellStyle23.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle23.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle23.WrapMode = DataGridViewTriState.[True]
        Me.grdStruct.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle23
        Me.grdStruct.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdStruct.Columns.AddRange(New DataGridViewColumn() {Me.colSIDS, Me.cProfIDS, Me.colSName, Me.colSSort, Me.colSPrim, Me.colSFamile, Me.colSTip, Me.colSSurf, Me.colSAdj, Me.colSAligm, Me.colPK, Me.colSSize, Me.colSStyle, Me.colSX, Me.colSY, Me.colSZ, Me.colGlubina, Me.colSRab, Me.colSOtstoyn, Me.colSRotation, Me.colPipeCount, Me.colSPerepad})
        Me.grdStruct.ContextMenuStrip = Me.cmsStruct
        Me.grdStruct.Dock = DockStyle.Fill
        Me.grdStruct.Location = New Point(3, 53)
        Me.grdStruct.Name = "grdStruct"
        Me.grdStruct.RowHeadersWidth = 75
        Me.grdStruct.Size = New Size(1144, 337)
        Me.grdStruct.TabIndex = 2
        '
        'colSIDS
        '
        DataGridViewCellStyle24.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSIDS.DefaultCellStyle = DataGridViewCellStyle24
        Me.colSIDS.HeaderText = "IDS"
        Me.colSIDS.Name = "colSIDS"
        Me.colSIDS.ReadOnly = True
        Me.colSIDS.Visible = False
        '
        'cProfIDS
        '
        Me.cProfIDS.HeaderText = "cProfIDS"
        Me.cProfIDS.Name = "cProfIDS"
        Me.cProfIDS.ReadOnly = True
        Me.cProfIDS.Visible = False
        '
        'colSName
        '
        DataGridViewCellStyle25.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSName.DefaultCellStyle = DataGridViewCellStyle25
        Me.colSName.HeaderText = "Имя"
        Me.colSName.Name = "colSName"
        Me.colSName.Width = 50
        '
        'colSSort
        '
        Me.colSSort.HeaderText = "sort"
        Me.colSSort.Name = "colSSort"
        Me.colSSort.Visible = False
        '
        'colSPrim
        '
        Me.colSPrim.HeaderText = "Описание"
        Me.colSPrim.Name = "colSPrim"
        '
        'colSFamile
        '
        Me.colSFamile.HeaderText = "Семейство"
        Me.colSFamile.Name = "colSFamile"
        Me.colSFamile.Width = 200
        '
        'colSTip
        '
        Me.colSTip.HeaderText = "Типоразмер"
        Me.colSTip.Name = "colSTip"
        Me.colSTip.Width = 200
        '
        'colSSurf
        '
        Me.colSSurf.HeaderText = "Поверхность"
        Me.colSSurf.Name = "colSSurf"
        Me.colSSurf.Width = 125
        '
        'colSAdj
        '
        Me.colSAdj.HeaderText = "Возвышение"
        Me.colSAdj.Name = "colSAdj"
        '
        'colSAligm
        '
        Me.colSAligm.HeaderText = "Опорная трасса"
        Me.colSAligm.Name = "colSAligm"
        '
        'colPK
        '
        DataGridViewCellStyle26.Format = "ПК##0+#0.00"
        DataGridViewCellStyle26.NullValue = "null"
        Me.colPK.DefaultCellStyle = DataGridViewCellStyle26
        Me.colPK.HeaderText = "ПК"
        Me.colPK.Name = "colPK"
        Me.colPK.ReadOnly = True
        Me.colPK.Width = 75
        '
        'colSSize
        '
        DataGridViewCellStyle27.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSSize.DefaultCellStyle = DataGridViewCellStyle27
        Me.colSSize.HeaderText = "Диаметр"
        Me.colSSize.Name = "colSSize"
        Me.colSSize.Width = 75
        '
        'colSStyle
        '
        Me.colSStyle.HeaderText = "Стиль"
        Me.colSStyle.Name = "colSStyle"
        '
        'colSX
        '
        DataGridViewCellStyle28.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSX.DefaultCellStyle = DataGridViewCellStyle28
        Me.colSX.HeaderText = "X coord"
        Me.colSX.Name = "colSX"
        Me.colSX.Width = 90
        '
        'colSY
        '
        DataGridViewCellStyle29.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSY.DefaultCellStyle = DataGridViewCellStyle29
        Me.colSY.HeaderText = "Y coord"
        Me.colSY.Name = "colSY"
        Me.colSY.Width = 90
        '
        'colSZ
        '
        DataGridViewCellStyle30.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSZ.DefaultCellStyle = DataGridViewCellStyle30
        Me.colSZ.HeaderText = "Отметка"
        Me.colSZ.Name = "colSZ"
        Me.colSZ.Width = 90
        '
        'colGlubina
        '
        DataGridViewCellStyle31.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colGlubina.DefaultCellStyle = DataGridViewCellStyle31
        Me.colGlubina.HeaderText = "Глубина до трубы"
        Me.colGlubina.Name = "colGlubina"
        '
        'colSRab
        '
        DataGridViewCellStyle32.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSRab.DefaultCellStyle = DataGridViewCellStyle32
        Me.colSRab.HeaderText = "Рабочая часть"
        Me.colSRab.Name = "colSRab"
        '
        'colSOtstoyn
        '
        DataGridViewCellStyle33.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSOtstoyn.DefaultCellStyle = DataGridViewCellStyle33
        Me.colSOtstoyn.HeaderText = "Глубина отстойника"
        Me.colSOtstoyn.Name = "colSOtstoyn"
        '
        'colSRotation
        '
        DataGridViewCellStyle34.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colSRotation.DefaultCellStyle = DataGridViewCellStyle34
        Me.colSRotation.HeaderText = "Угол"
        Me.colSRotation.Name = "colSRotation"
        Me.colSRotation.Width = 50
        '
        'colPipeCount
        '
        DataGridViewCellStyle35.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colPipeCount.DefaultCellStyle = DataGridViewCellStyle35
        Me.colPipeCount.HeaderText = "Количество подключений"
        Me.colPipeCount.Name = "colPipeCount"
        '
        'colSPerepad
        '
        Me.colSPerepad.HeaderText = "Перепад труб"
        Me.colSPerepad.Name = "colSPerepad"
        '
        'cmsStruct
        '
        Me.cmsStruct.Items.AddRange(New ToolStripItem() {Me.cSelect, Me.cSelAnalog, Me.cView, Me.cSelectAll, Me.ToolStripSeparator16, Me.cSelectD, Me.StructL, Me.tscMark, Me.ToolStripSeparator10, Me.cSurf, Me.НазначитьТрассуToolStripMenuItem, Me.НазначитьТрассуЕслиНеНазначенаToolStripMenuItem, Me.ToolStripSeparator8, Me.cSurfMove, Me.cDeth, Me.cFemaly, Me.ПоменятьСтильКолодцаToolStripMenuItem, Me.УголПоворотаToolStripMenuItem, Me.ТекстToolStripMenuItem, Me.ToolStripSeparator11, Me.cUpDown, Me.cLevel, Me.ToolStripSeparator18, Me.СортироватьИменаКолодцевToolStripMenuItem, Me.НазначитьИменаКолодцевToolStripMenuItem, Me.tsDescrToName})
        Me.cmsStruct.Name = "cmsStruct"
        Me.cmsStruct.Size = New Size(277, 496)
        '
        'cSelect
        '
        Me.cSelect.Image = My.Resources.Resources._Select
        Me.cSelect.Name = "cSelect"
        Me.cSelect.Size = New Size(276, 22)
        Me.cSelect.Text = "Выбрать на чертеже"
        '
        'cSelAnalog
        '
        Me.cSelAnalog.Name = "cSelAnalog"
        Me.cSelAnalog.Size = New Size(276, 22)
        Me.cSelAnalog.Text = "Выбрать аналог"
        '
        'cView
        '
        Me.cView.Name = "cView"
        Me.cView.Size = New Size(276, 22)
        Me.cView.Text = "Показать колодец"
        '
        'cSelectAll
        '
        Me.cSelectAll.Image = My.Resources.Resources.Select_in_grid
        Me.cSelectAll.Name = "cSelectAll"
        Me.cSelectAll.Size = New Size(276, 22)
        Me.cSelectAll.Text = "В таблице все колодцы"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New Size(273, 6)
        '
        'cSelectD
        '
        Me.cSelectD.Name = "cSelectD"
        Me.cSelectD.Size = New Size(276, 22)
        Me.cSelectD.Text = "Выделить"
        '
        'StructL
        '
        Me.StructL.Name = "StructL"
        Me.StructL.Size = New Size(276, 22)
        Me.StructL.Text = "Выделить метку"
        '
        'tscMark
        '
        Me.tscMark.Name = "tscMark"
        Me.tscMark.Size = New Size(276, 22)
        Me.tscMark.Text = "Пометить"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New Size(273, 6)
        '
        'cSurf
        '
        Me.cSurf.Name = "cSurf"
        Me.cSurf.Size = New Size(276, 22)
        Me.cSurf.Text = "Назначить поверхность"
        '
        'НазначитьТрассуToolStripMenuItem
        '
        Me.НазначитьТрассуToolStripMenuItem.Name = "НазначитьТрассуToolStripMenuItem"
        Me.НазначитьТрассуToolStripMenuItem.Size = New Size(276, 22)
        Me.НазначитьТрассуToolStripMenuItem.Text = "Назначить трассу"
        '
        'НазначитьТрассуЕслиНеНазначенаToolStripMenuItem
        '
        Me.НазначитьТрассуЕслиНеНазначенаToolStripMenuItem.Name = "НазначитьТрассуЕслиНеНазначенаToolStripMenuItem"
        Me.НазначитьТрассуЕслиНеНазначенаToolStripMenuItem.Size = New Size(276, 22)
        Me.НазначитьТрассуЕслиНеНазначенаToolStripMenuItem.Text = "Назначить трассу если не назначена"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New Size(273, 6)
        '
        'cSurfMove
        '
        Me.cSurfMove.Name = "cSurfMove"
        Me.cSurfMove.Size = New Size(276, 22)
        Me.cSurfMove.Text = "Подтянуть колодцы к поверхности"
        '
        'cDeth
        '
        Me.cDeth.Name = "cDeth"
        Me.cDeth.Size = New Size(276, 22)
        Me.cDeth.Text = "Задать глубину отстойника"
        '
        'cFemaly
        '
        Me.cFemaly.Name = "cFemaly"
        Me.cFemaly.Size = New Size(276, 22)
        Me.cFemaly.Text = "Поменять семейство и типоразмер"
        '
        'ПоменятьСтильКолодцаToolStripMenuItem
        '
        Me.ПоменятьСтильКолодцаToolStripMenuItem.Name = "ПоменятьСтильКолодцаToolStripMenuItem"
        Me.ПоменятьСтильКолодцаToolStripMenuItem.Size = New Size(276, 22)
        Me.ПоменятьСтильКолодцаToolStripMenuItem.Text = "Поменять стиль колодца"
        '
        'УголПоворотаToolStripMenuItem
        '
        Me.УголПоворотаToolStripMenuItem.Name = "УголПоворотаToolStripMenuItem"
        Me.УголПоворотаToolStripMenuItem.Size = New Size(276, 22)
        Me.УголПоворотаToolStripMenuItem.Text = "Угол поворота"
        '
        'ТекстToolStripMenuItem
        '
        Me.ТекстToolStripMenuItem.Name = "ТекстToolStripMenuItem"
        Me.ТекстToolStripMenuItem.Size = New Size(276, 22)
        Me.ТекстToolStripMenuItem.Text = "+ текст"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New Size(273, 6)
        '
        'cUpDown
        '
        Me.cUpDown.Name = "cUpDown"
        Me.cUpDown.Size = New Size(276, 22)
        Me.cUpDown.Text = "Поднять / опустить колодец"
        '
        'cLevel
        '
        Me.cLevel.Name = "cLevel"
        Me.cLevel.Size = New Size(276, 22)
        Me.cLevel.Text = "Назначить отметку колодцу"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New Size(273, 6)
        '
        'СортироватьИменаКолодцевToolStripMenuItem
        '
        Me.СортироватьИменаКолодцевToolStripMenuItem.Name = "СортироватьИменаКолодцевToolStripMenuItem"
        Me.СортироватьИменаКолодцевToolStripMenuItem.Size = New Size(276, 22)
        Me.СортироватьИменаКолодцевToolStripMenuItem.Text = "Сортировать имена колодцев"
        '
        'НазначитьИменаКолодцевToolStripMenuItem
        '
        Me.НазначитьИменаКолодцевToolStripMenuItem.Name = "НазначитьИменаКолодцевToolStripMenuItem"
        Me.НазначитьИменаКолодцевToolStripMenuItem.Size = New Size(276, 22)
        Me.НазначитьИменаКолодцевToolStripMenuItem.Text = "Назначить имена колодцев"
        '
        'tsDescrToName
        '
        Me.tsDescrToName.Name = "tsDescrToName"
        Me.tsDescrToName.Size = New Size(276, 22)
        Me.tsDescrToName.Text = "Описание в имя"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox8, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox7, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox5, 0, 0)
        Me.TableLayoutPanel4.Dock = DockStyle.Fill
        Me.TableLayoutPanel4.Location = New Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New RowStyle(SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New Size(1144, 44)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cmbSstyle)
        Me.GroupBox8.Dock = DockStyle.Fill
        Me.GroupBox8.Location = New Point(765, 3)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New Size(376, 38)
        Me.GroupBox8.TabIndex = 3
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Стили колодцев"
        '
        'cmbSstyle
        '
        Me.cmbSstyle.Dock = DockStyle.Fill
        Me.cmbSstyle.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbSstyle.FormattingEnabled = True
        Me.cmbSstyle.Location = New Point(3, 16)
        Me.cmbSstyle.Name = "cmbSstyle"
        Me.cmbSstyle.Size = New Size(370, 21)
        Me.cmbSstyle.TabIndex = 0
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cmbStructSize)
        Me.GroupBox7.Dock = DockStyle.Fill
        Me.GroupBox7.Location = New Point(384, 3)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New Size(375, 38)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Типоразмеры"
        '
        'cmbStructSize
        '
        Me.cmbStructSize.Dock = DockStyle.Fill
        Me.cmbStructSize.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbStructSize.FormattingEnabled = True
        Me.cmbStructSize.Location = New Point(3, 16)
        Me.cmbStructSize.Name = "cmbStructSize"
        Me.cmbStructSize.Size = New Size(369, 21)
        Me.cmbStructSize.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmbStructureStyle)
        Me.GroupBox5.Dock = DockStyle.Fill
        Me.GroupBox5.Location = New Point(3, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New Size(375, 38)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Стили колодцев"
        '
        'grpPointCount
        '
        Me.grpPointCount.Controls.Add(Me.txtMPoint3)
        Me.grpPointCount.Controls.Add(Me.rbtnPoint3)
        Me.grpPointCount.Controls.Add(Me.txtPointChr)
        Me.grpPointCount.Controls.Add(Me.Label8)
        Me.grpPointCount.Controls.Add(Me.txtMPoint2)
        Me.grpPointCount.Controls.Add(Me.txtMPoint1)
        Me.grpPointCount.Controls.Add(Me.rbtnPoint2)
        Me.grpPointCount.Controls.Add(Me.rbtnPoint1)
        Me.grpPointCount.Controls.Add(Me.chkPoint)
        Me.grpPointCount.Controls.Add(Me.txtPointNumb)
        Me.grpPointCount.Controls.Add(Me.Label7)
        Me.grpPointCount.Controls.Add(Me.btnPointRename)
        Me.grpPointCount.Controls.Add(Me.txtPointMask)
        Me.grpPointCount.Controls.Add(Me.Label3)
        Me.grpPointCount.Dock = DockStyle.Fill
        Me.grpPointCount.Location = New Point(3, 265)
        Me.grpPointCount.Name = "grpPointCount"
        Me.grpPointCount.Size = New Size(566, 125)
        Me.grpPointCount.TabIndex = 6
        Me.grpPointCount.TabStop = False
        Me.grpPointCount.Text = "Точка"
        '
        'txtMPoint3
        '
        Me.txtMPoint3.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMPoint3.Location = New Point(216, 68)
        Me.txtMPoint3.Name = "txtMPoint3"
        Me.txtMPoint3.Size = New Size(238, 20)
        Me.txtMPoint3.TabIndex = 28
        Me.txtMPoint3.Text = "Т.-\@"
        '
        'rbtnPoint3
        '
        Me.rbtnPoint3.AutoSize = True
        Me.rbtnPoint3.Location = New Point(179, 67)
        Me.rbtnPoint3.Name = "rbtnPoint3"
        Me.rbtnPoint3.Size = New Size(31, 17)
        Me.rbtnPoint3.TabIndex = 27
        Me.rbtnPoint3.Text = "3"
        Me.rbtnPoint3.UseVisualStyleBackColor = True
        '
        'txtPointChr
        '
        Me.txtPointChr.Location = New Point(98, 68)
        Me.txtPointChr.Name = "txtPointChr"
        Me.txtPointChr.Size = New Size(54, 20)
        Me.txtPointChr.TabIndex = 26
        Me.txtPointChr.Text = "А"
        Me.txtPointChr.TextAlign = HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New Point(6, 73)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New Size(83, 13)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "Если буква \@"
        '
        'txtMPoint2
        '
        Me.txtMPoint2.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMPoint2.Location = New Point(216, 44)
        Me.txtMPoint2.Name = "txtMPoint2"
        Me.txtMPoint2.Size = New Size(238, 20)
        Me.txtMPoint2.TabIndex = 24
        Me.txtMPoint2.Text = "Т.-\d"
        '
        'txtMPoint1
        '
        Me.txtMPoint1.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMPoint1.Location = New Point(216, 18)
        Me.txtMPoint1.Name = "txtMPoint1"
        Me.txtMPoint1.Size = New Size(238, 20)
        Me.txtMPoint1.TabIndex = 23
        Me.txtMPoint1.Text = "т.-\d"
        '
        'rbtnPoint2
        '
        Me.rbtnPoint2.AutoSize = True
        Me.rbtnPoint2.Location = New Point(179, 43)
        Me.rbtnPoint2.Name = "rbtnPoint2"
        Me.rbtnPoint2.Size = New Size(31, 17)
        Me.rbtnPoint2.TabIndex = 22
        Me.rbtnPoint2.Text = "2"
        Me.rbtnPoint2.UseVisualStyleBackColor = True
        '
        'rbtnPoint1
        '
        Me.rbtnPoint1.AutoSize = True
        Me.rbtnPoint1.Checked = True
        Me.rbtnPoint1.Location = New Point(179, 17)
        Me.rbtnPoint1.Name = "rbtnPoint1"
        Me.rbtnPoint1.Size = New Size(31, 17)
        Me.rbtnPoint1.TabIndex = 21
        Me.rbtnPoint1.TabStop = True
        Me.rbtnPoint1.Text = "1"
        Me.rbtnPoint1.UseVisualStyleBackColor = True
        '
        'chkPoint
        '
        Me.chkPoint.AutoSize = True
        Me.chkPoint.Checked = True
        Me.chkPoint.CheckState = CheckState.Checked
        Me.chkPoint.Location = New Point(9, 100)
        Me.chkPoint.Name = "chkPoint"
        Me.chkPoint.Size = New Size(141, 17)
        Me.chkPoint.TabIndex = 20
        Me.chkPoint.Text = "Выбираем на профиле"
        Me.chkPoint.UseVisualStyleBackColor = True
        '
        'txtPointNumb
        '
        Me.txtPointNumb.Location = New Point(98, 42)
        Me.txtPointNumb.Name = "txtPointNumb"
        Me.txtPointNumb.Size = New Size(54, 20)
        Me.txtPointNumb.TabIndex = 19
        Me.txtPointNumb.Text = "1"
        Me.txtPointNumb.TextAlign = HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New Point(6, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New Size(86, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Текуший номер"
        '
        'btnPointRename
        '
        Me.btnPointRename.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        Me.btnPointRename.Location = New Point(460, 96)
        Me.btnPointRename.Name = "btnPointRename"
        Me.btnPointRename.Size = New Size(100, 23)
        Me.btnPointRename.TabIndex = 5
        Me.btnPointRename.Text = "Выбрать"
        Me.btnPointRename.UseVisualStyleBackColor = True
        '
        'txtPointMask
        '
        Me.txtPointMask.Location = New Point(52, 16)
        Me.txtPointMask.Name = "txtPointMask"
        Me.txtPointMask.Size = New Size(100, 20)
        Me.txtPointMask.TabIndex = 1
        Me.txtPointMask.Text = "т.-\d"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New Point(6, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New Size(40, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Маска"
        '
        'grpUgolCount
        '
        Me.grpUgolCount.Controls.Add(Me.txtUgolVal)
        Me.grpUgolCount.Controls.Add(Me.Label6)
        Me.grpUgolCount.Controls.Add(Me.chkUgol)
        Me.grpUgolCount.Controls.Add(Me.txtMUgol2)
        Me.grpUgolCount.Controls.Add(Me.rbtnUgol4)
        Me.grpUgolCount.Controls.Add(Me.txtMUgol4)
        Me.grpUgolCount.Controls.Add(Me.rbtnUgol3)
        Me.grpUgolCount.Controls.Add(Me.txtMUgol3)
        Me.grpUgolCount.Controls.Add(Me.txtMUgol1)
        Me.grpUgolCount.Controls.Add(Me.rbtnUgol2)
        Me.grpUgolCount.Controls.Add(Me.rbtnUgol1)
        Me.grpUgolCount.Controls.Add(Me.txtUgolNumb)
        Me.grpUgolCount.Controls.Add(Me.Label5)
        Me.grpUgolCount.Controls.Add(Me.btnUgolRename)
        Me.grpUgolCount.Controls.Add(Me.txtUgolMask)
        Me.grpUgolCount.Controls.Add(Me.Label2)
        Me.grpUgolCount.Dock = DockStyle.Fill
        Me.grpUgolCount.Location = New Point(3, 134)
        Me.grpUgolCount.Name = "grpUgolCount"
        Me.grpUgolCount.Size = New Size(566, 125)
        Me.grpUgolCount.TabIndex = 5
        Me.grpUgolCount.TabStop = False
        Me.grpUgolCount.Text = "Угол поворота"
        '
        'txtUgolVal
        '
        Me.txtUgolVal.Location = New Point(98, 70)
        Me.txtUgolVal.Name = "txtUgolVal"
        Me.txtUgolVal.Size = New Size(54, 20)
        Me.txtUgolVal.TabIndex = 30
        Me.txtUgolVal.Text = "1"
        Me.txtUgolVal.TextAlign = HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New Point(6, 75)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New Size(74, 13)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Значение \@"
        '
        'chkUgol
        '
        Me.chkUgol.AutoSize = True
        Me.chkUgol.Checked = True
        Me.chkUgol.CheckState = CheckState.Checked
        Me.chkUgol.Location = New Point(9, 96)
        Me.chkUgol.Name = "chkUgol"
        Me.chkUgol.Size = New Size(141, 17)
        Me.chkUgol.TabIndex = 28
        Me.chkUgol.Text = "Выбираем на профиле"
        Me.chkUgol.UseVisualStyleBackColor = True
        '
        'txtMUgol2
        '
        Me.txtMUgol2.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMUgol2.Location = New Point(216, 44)
        Me.txtMUgol2.Name = "txtMUgol2"
        Me.txtMUgol2.Size = New Size(238, 20)
        Me.txtMUgol2.TabIndex = 27
        Me.txtMUgol2.Text = "Уг.-\d\P(\@%%d)"
        '
        'rbtnUgol4
        '
        Me.rbtnUgol4.AutoSize = True
        Me.rbtnUgol4.Location = New Point(179, 95)
        Me.rbtnUgol4.Name = "rbtnUgol4"
        Me.rbtnUgol4.Size = New Size(31, 17)
        Me.rbtnUgol4.TabIndex = 26
        Me.rbtnUgol4.Text = "4"
        Me.rbtnUgol4.UseVisualStyleBackColor = True
        '
        'txtMUgol4
        '
        Me.txtMUgol4.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMUgol4.Location = New Point(216, 96)
        Me.txtMUgol4.Name = "txtMUgol4"
        Me.txtMUgol4.Size = New Size(238, 20)
        Me.txtMUgol4.TabIndex = 25
        Me.txtMUgol4.Text = "ВК-\d\Pсущ."
        '
        'rbtnUgol3
        '
        Me.rbtnUgol3.AutoSize = True
        Me.rbtnUgol3.Location = New Point(179, 69)
        Me.rbtnUgol3.Name = "rbtnUgol3"
        Me.rbtnUgol3.Size = New Size(31, 17)
        Me.rbtnUgol3.TabIndex = 24
        Me.rbtnUgol3.Text = "3"
        Me.rbtnUgol3.UseVisualStyleBackColor = True
        '
        'txtMUgol3
        '
        Me.txtMUgol3.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMUgol3.Location = New Point(216, 70)
        Me.txtMUgol3.Name = "txtMUgol3"
        Me.txtMUgol3.Size = New Size(238, 20)
        Me.txtMUgol3.TabIndex = 23
        Me.txtMUgol3.Text = "Уг.-\@"
        '
        'txtMUgol1
        '
        Me.txtMUgol1.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMUgol1.Location = New Point(216, 18)
        Me.txtMUgol1.Name = "txtMUgol1"
        Me.txtMUgol1.Size = New Size(238, 20)
        Me.txtMUgol1.TabIndex = 22
        Me.txtMUgol1.Text = "Уг.-\d\P\@%%d"
        '
        'rbtnUgol2
        '
        Me.rbtnUgol2.AutoSize = True
        Me.rbtnUgol2.Location = New Point(179, 43)
        Me.rbtnUgol2.Name = "rbtnUgol2"
        Me.rbtnUgol2.Size = New Size(31, 17)
        Me.rbtnUgol2.TabIndex = 21
        Me.rbtnUgol2.Text = "2"
        Me.rbtnUgol2.UseVisualStyleBackColor = True
        '
        'rbtnUgol1
        '
        Me.rbtnUgol1.AutoSize = True
        Me.rbtnUgol1.Checked = True
        Me.rbtnUgol1.Location = New Point(179, 17)
        Me.rbtnUgol1.Name = "rbtnUgol1"
        Me.rbtnUgol1.Size = New Size(31, 17)
        Me.rbtnUgol1.TabIndex = 20
        Me.rbtnUgol1.TabStop = True
        Me.rbtnUgol1.Text = "1"
        Me.rbtnUgol1.UseVisualStyleBackColor = True
        '
        'txtUgolNumb
        '
        Me.txtUgolNumb.Location = New Point(98, 42)
        Me.txtUgolNumb.Name = "txtUgolNumb"
        Me.txtUgolNumb.Size = New Size(54, 20)
        Me.txtUgolNumb.TabIndex = 19
        Me.txtUgolNumb.Text = "1"
        Me.txtUgolNumb.TextAlign = HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New Point(6, 47)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New Size(86, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Текуший номер"
        '
        'btnUgolRename
        '
        Me.btnUgolRename.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        Me.btnUgolRename.Location = New Point(460, 96)
        Me.btnUgolRename.Name = "btnUgolRename"
        Me.btnUgolRename.Size = New Size(100, 23)
        Me.btnUgolRename.TabIndex = 5
        Me.btnUgolRename.Text = "Выбрать"
        Me.btnUgolRename.UseVisualStyleBackColor = True
        '
        'txtUgolMask
        '
        Me.txtUgolMask.Location = New Point(52, 16)
        Me.txtUgolMask.Name = "txtUgolMask"
        Me.txtUgolMask.Size = New Size(100, 20)
        Me.txtUgolMask.TabIndex = 1
        Me.txtUgolMask.Text = "Уг.-\d"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New Point(6, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New Size(40, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Маска"
        '
        'grpKolCount
        '
        Me.grpKolCount.Controls.Add(Me.chkKol)
        Me.grpKolCount.Controls.Add(Me.txtMK2)
        Me.grpKolCount.Controls.Add(Me.rbtnKol4)
        Me.grpKolCount.Controls.Add(Me.txtMK4)
        Me.grpKolCount.Controls.Add(Me.rbtnKol3)
        Me.grpKolCount.Controls.Add(Me.txtMK3)
        Me.grpKolCount.Controls.Add(Me.txtMK1)
        Me.grpKolCount.Controls.Add(Me.rbtnKol2)
        Me.grpKolCount.Controls.Add(Me.rbtnKol1)
        Me.grpKolCount.Controls.Add(Me.txtKolNumb)
        Me.grpKolCount.Controls.Add(Me.Label4)
        Me.grpKolCount.Controls.Add(Me.btnKolRename)
        Me.grpKolCount.Controls.Add(Me.txtKolMask)
        Me.grpKolCount.Controls.Add(Me.Label1)
        Me.grpKolCount.Dock = DockStyle.Fill
        Me.grpKolCount.Location = New Point(3, 3)
        Me.grpKolCount.Name = "grpKolCount"
        Me.grpKolCount.Size = New Size(566, 125)
        Me.grpKolCount.TabIndex = 4
        Me.grpKolCount.TabStop = False
        Me.grpKolCount.Text = "Колодец"
        '
        'chkKol
        '
        Me.chkKol.AutoSize = True
        Me.chkKol.Checked = True
        Me.chkKol.CheckState = CheckState.Checked
        Me.chkKol.Location = New Point(9, 70)
        Me.chkKol.Name = "chkKol"
        Me.chkKol.Size = New Size(141, 17)
        Me.chkKol.TabIndex = 17
        Me.chkKol.Text = "Выбираем на профиле"
        Me.chkKol.UseVisualStyleBackColor = True
        '
        'txtMK2
        '
        Me.txtMK2.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMK2.Location = New Point(216, 42)
        Me.txtMK2.Name = "txtMK2"
        Me.txtMK2.Size = New Size(238, 20)
        Me.txtMK2.TabIndex = 16
        Me.txtMK2.Text = "ВК-\d ПГ"
        '
        'rbtnKol4
        '
        Me.rbtnKol4.AutoSize = True
        Me.rbtnKol4.Location = New Point(179, 93)
        Me.rbtnKol4.Name = "rbtnKol4"
        Me.rbtnKol4.Size = New Size(31, 17)
        Me.rbtnKol4.TabIndex = 15
        Me.rbtnKol4.Text = "4"
        Me.rbtnKol4.UseVisualStyleBackColor = True
        '
        'txtMK4
        '
        Me.txtMK4.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMK4.Location = New Point(216, 94)
        Me.txtMK4.Name = "txtMK4"
        Me.txtMK4.Size = New Size(238, 20)
        Me.txtMK4.TabIndex = 14
        Me.txtMK4.Text = "ВК-\d\Pсущ."
        '
        'rbtnKol3
        '
        Me.rbtnKol3.AutoSize = True
        Me.rbtnKol3.Location = New Point(179, 67)
        Me.rbtnKol3.Name = "rbtnKol3"
        Me.rbtnKol3.Size = New Size(31, 17)
        Me.rbtnKol3.TabIndex = 13
        Me.rbtnKol3.Text = "3"
        Me.rbtnKol3.UseVisualStyleBackColor = True
        '
        'txtMK3
        '
        Me.txtMK3.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMK3.Location = New Point(216, 68)
        Me.txtMK3.Name = "txtMK3"
        Me.txtMK3.Size = New Size(238, 20)
        Me.txtMK3.TabIndex = 12
        Me.txtMK3.Text = "ВК-\d\PПГ"
        '
        'txtMK1
        '
        Me.txtMK1.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtMK1.Location = New Point(216, 16)
        Me.txtMK1.Name = "txtMK1"
        Me.txtMK1.Size = New Size(238, 20)
        Me.txtMK1.TabIndex = 11
        Me.txtMK1.Text = "ВК-\d"
        '
        'rbtnKol2
        '
        Me.rbtnKol2.AutoSize = True
        Me.rbtnKol2.Location = New Point(179, 41)
        Me.rbtnKol2.Name = "rbtnKol2"
        Me.rbtnKol2.Size = New Size(31, 17)
        Me.rbtnKol2.TabIndex = 9
        Me.rbtnKol2.Text = "2"
        Me.rbtnKol2.UseVisualStyleBackColor = True
        '
        'rbtnKol1
        '
        Me.rbtnKol1.AutoSize = True
        Me.rbtnKol1.Checked = True
        Me.rbtnKol1.Location = New Point(179, 15)
        Me.rbtnKol1.Name = "rbtnKol1"
        Me.rbtnKol1.Size = New Size(31, 17)
        Me.rbtnKol1.TabIndex = 8
        Me.rbtnKol1.TabStop = True
        Me.rbtnKol1.Text = "1"
        Me.rbtnKol1.UseVisualStyleBackColor = True
        '
        'txtKolNumb
        '
        Me.txtKolNumb.Location = New Point(98, 40)
        Me.txtKolNumb.Name = "txtKolNumb"
        Me.txtKolNumb.Size = New Size(54, 20)
        Me.txtKolNumb.TabIndex = 7
        Me.txtKolNumb.Text = "1"
        Me.txtKolNumb.TextAlign = HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New Point(6, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New Size(86, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Текуший номер"
        '
        'btnKolRename
        '
        Me.btnKolRename.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        Me.btnKolRename.Location = New Point(460, 96)
        Me.btnKolRename.Name = "btnKolRename"
        Me.btnKolRename.Size = New Size(100, 23)
        Me.btnKolRename.TabIndex = 5
        Me.btnKolRename.Text = "Выбрать"
        Me.btnKolRename.UseVisualStyleBackColor = True
        '
        'txtKolMask
        '
        Me.txtKolMask.Location = New Point(52, 16)
        Me.txtKolMask.Name = "txtKolMask"
        Me.txtKolMask.Size = New Size(100, 20)
        Me.txtKolMask.TabIndex = 1
        Me.txtKolMask.Text = "ВК-\d"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New Point(6, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New Size(40, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Маска"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = DockStyle.Fill
        Me.TabControl1.Location = New Point(0, 36)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New Size(1164, 425)
        Me.TabControl1.TabIndex = 8
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TableLayoutPanel3)
        Me.TabPage1.Location = New Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New Padding(3)
        Me.TabPage1.Size = New Size(1156, 399)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Колодцы"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel1)
        Me.TabPage2.Location = New Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New Padding(3)
        Me.TabPage2.Size = New Size(1156, 399)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Трубы"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.TableLayoutPanel6)
        Me.TabPage3.Location = New Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New Size(1156, 399)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Метки"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.TableLayoutPanel5, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.grdLabel, 1, 0)
        Me.TableLayoutPanel6.Dock = DockStyle.Fill
        Me.TableLayoutPanel6.Location = New Point(0, 0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New RowStyle(SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Size = New Size(1156, 399)
        Me.TableLayoutPanel6.TabIndex = 8
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 1
        Me.TableLayoutPanel5.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.grpKolCount, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.grpPointCount, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.grpUgolCount, 0, 1)
        Me.TableLayoutPanel5.Dock = DockStyle.Fill
        Me.TableLayoutPanel5.Location = New Point(3, 3)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 3
        Me.TableLayoutPanel5.RowStyles.Add(New RowStyle(SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel5.RowStyles.Add(New RowStyle(SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel5.RowStyles.Add(New RowStyle(SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel5.Size = New Size(572, 393)
        Me.TableLayoutPanel5.TabIndex = 7
        '
        'grdLabel
        '
        Me.grdLabel.AllowUserToAddRows = False
        Me.grdLabel.AllowUserToDeleteRows = False
        DataGridViewCellStyle36.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle36.BackColor = SystemColors.Control
        DataGridViewCellStyle36.Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle36.ForeColor = SystemColors.WindowText
        DataGridViewCellStyle36.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle36.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle36.WrapMode = DataGridViewTriState.[True]
        Me.grdLabel.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle36
        Me.grdLabel.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdLabel.Columns.AddRange(New DataGridViewColumn() {Me.colIDL, Me.colDescript, Me.colNameL, Me.colStartPointL})
        Me.grdLabel.ContextMenuStrip = Me.cmsLabel
        Me.grdLabel.Dock = DockStyle.Fill
        Me.grdLabel.Location = New Point(581, 3)
        Me.grdLabel.Name = "grdLabel"
        Me.grdLabel.ReadOnly = True
        Me.grdLabel.Size = New Size(572, 393)
        Me.grdLabel.TabIndex = 8
        '
        'colIDL
        '
        Me.colIDL.HeaderText = "ID"
        Me.colIDL.Name = "colIDL"
        Me.colIDL.ReadOnly = True
        '
        'colDescript
        '
        Me.colDescript.HeaderText = "Описание элемента"
        Me.colDescript.Name = "colDescript"
        Me.colDescript.ReadOnly = True
        '
        'colNameL
        '
        Me.colNameL.HeaderText = "Стиль метки"
        Me.colNameL.Name = "colNameL"
        Me.colNameL.ReadOnly = True
        '
        'colStartPointL
        '
        Me.colStartPointL.HeaderText = "StartPoint"
        Me.colStartPointL.Name = "colStartPointL"
        Me.colStartPointL.ReadOnly = True
        '
        'cmsLabel
        '
        Me.cmsLabel.Items.AddRange(New ToolStripItem() {Me.cLabel, Me.ВыбратьАналогToolStripMenuItem, Me.ToolStripSeparator1, Me.ВыделитьМеткиВЧертежеToolStripMenuItem})
        Me.cmsLabel.Name = "cmsLabel"
        Me.cmsLabel.Size = New Size(223, 76)
        '
        'cLabel
        '
        Me.cLabel.Name = "cLabel"
        Me.cLabel.Size = New Size(222, 22)
        Me.cLabel.Text = "Выбрать метки на чертеже"
        '
        'ВыбратьАналогToolStripMenuItem
        '
        Me.ВыбратьАналогToolStripMenuItem.Name = "ВыбратьАналогToolStripMenuItem"
        Me.ВыбратьАналогToolStripMenuItem.Size = New Size(222, 22)
        Me.ВыбратьАналогToolStripMenuItem.Text = "Выбрать аналог"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New Size(219, 6)
        '
        'ВыделитьМеткиВЧертежеToolStripMenuItem
        '
        Me.ВыделитьМеткиВЧертежеToolStripMenuItem.Name = "ВыделитьМеткиВЧертежеToolStripMenuItem"
        Me.ВыделитьМеткиВЧертежеToolStripMenuItem.Size = New Size(222, 22)
        Me.ВыделитьМеткиВЧертежеToolStripMenuItem.Text = "Выделить метки в чертеже"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.SplitContainer1)
        Me.TabPage4.Controls.Add(Me.Grp)
        Me.TabPage4.Location = New Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New Padding(3)
        Me.TabPage4.Size = New Size(1156, 399)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Нумерация"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = DockStyle.Fill
        Me.SplitContainer1.Location = New Point(3, 41)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdAlign)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ToolStrip2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdImya)
        Me.SplitContainer1.Size = New Size(1150, 355)
        Me.SplitContainer1.SplitterDistance = 200
        Me.SplitContainer1.TabIndex = 2
        '
        'grdAlign
        '
        Me.grdAlign.AllowUserToAddRows = False
        Me.grdAlign.AllowUserToDeleteRows = False
        Me.grdAlign.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle37.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle37.BackColor = SystemColors.Control
        DataGridViewCellStyle37.Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle37.ForeColor = SystemColors.WindowText
        DataGridViewCellStyle37.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = DataGridViewTriState.[True]
        Me.grdAlign.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle37
        Me.grdAlign.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdAlign.Columns.AddRange(New DataGridViewColumn() {Me.Column1, Me.Column2, Me.colTrassa, Me.colNAS})
        Me.grdAlign.Dock = DockStyle.Fill
        Me.grdAlign.Location = New Point(0, 25)
        Me.grdAlign.Name = "grdAlign"
        Me.grdAlign.RowHeadersWidth = 25
        Me.grdAlign.Size = New Size(200, 330)
        Me.grdAlign.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.HeaderText = "Exp"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = DataGridViewTriState.[True]
        Me.Column1.SortMode = DataGridViewColumnSortMode.Automatic
        Me.Column1.Width = 53
        '
        'Column2
        '
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Visible = False
        Me.Column2.Width = 80
        '
        'colTrassa
        '
        Me.colTrassa.HeaderText = "Трасса"
        Me.colTrassa.Name = "colTrassa"
        Me.colTrassa.ReadOnly = True
        Me.colTrassa.Width = 75
        '
        'colNAS
        '
        Me.colNAS.HeaderText = "Column4"
        Me.colNAS.Name = "colNAS"
        Me.colNAS.Visible = False
        Me.colNAS.Width = 80
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator21, Me.ToolStripButton3, Me.ToolStripButton4})
        Me.ToolStrip2.Location = New Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New Size(200, 25)
        Me.ToolStrip2.TabIndex = 1
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.Вверх
        Me.ToolStripButton1.ImageTransparentColor = Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.Вниз
        Me.ToolStripButton2.ImageTransparentColor = Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New Size(23, 22)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New Size(6, 25)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = My.Resources.Resources.SortHS
        Me.ToolStripButton3.ImageTransparentColor = Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New Size(23, 22)
        Me.ToolStripButton3.Text = "ToolStripButton3"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = My.Resources.Resources.icon_save
        Me.ToolStripButton4.ImageTransparentColor = Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New Size(23, 22)
        Me.ToolStripButton4.Text = "Сохранить"
        '
        'grdImya
        '
        Me.grdImya.AllowUserToAddRows = False
        DataGridViewCellStyle38.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle38.BackColor = SystemColors.Control
        DataGridViewCellStyle38.Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle38.ForeColor = SystemColors.WindowText
        DataGridViewCellStyle38.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle38.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle38.WrapMode = DataGridViewTriState.[True]
        Me.grdImya.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle38
        Me.grdImya.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdImya.Columns.AddRange(New DataGridViewColumn() {Me.colNID, Me.colNImya, Me.colNewName, Me.colNTip, Me.colNDiam, Me.colNForm, Me.colNAlign, Me.colNPK, Me.colNUgol, Me.colNX, Me.colNY, Me.colNDeth})
        Me.grdImya.Dock = DockStyle.Fill
        Me.grdImya.Location = New Point(0, 0)
        Me.grdImya.Name = "grdImya"
        Me.grdImya.RowHeadersWidth = 25
        Me.grdImya.Size = New Size(946, 355)
        Me.grdImya.TabIndex = 0
        '
        'colNID
        '
        Me.colNID.HeaderText = "ID"
        Me.colNID.Name = "colNID"
        Me.colNID.Visible = False
        '
        'colNImya
        '
        Me.colNImya.HeaderText = "Имя"
        Me.colNImya.Name = "colNImya"
        '
        'colNewName
        '
        Me.colNewName.HeaderText = "Будущее имя"
        Me.colNewName.Name = "colNewName"
        '
        'colNTip
        '
        Me.colNTip.HeaderText = "Типоразмер"
        Me.colNTip.Name = "colNTip"
        '
        'colNDiam
        '
        Me.colNDiam.HeaderText = "Диаметр"
        Me.colNDiam.Name = "colNDiam"
        '
        'colNForm
        '
        Me.colNForm.HeaderText = "Формат"
        Me.colNForm.Name = "colNForm"
        '
        'colNAlign
        '
        Me.colNAlign.HeaderText = "Трасса"
        Me.colNAlign.Name = "colNAlign"
        '
        'colNPK
        '
        DataGridViewCellStyle39.Format = "ПК##0+#0.00"
        DataGridViewCellStyle39.NullValue = Nothing
        Me.colNPK.DefaultCellStyle = DataGridViewCellStyle39
        Me.colNPK.HeaderText = "ПК"
        Me.colNPK.Name = "colNPK"
        '
        'colNUgol
        '
        Me.colNUgol.HeaderText = "Угол"
        Me.colNUgol.Name = "colNUgol"
        '
        'colNX
        '
        Me.colNX.HeaderText = "X"
        Me.colNX.Name = "colNX"
        Me.colNX.Visible = False
        '
        'colNY
        '
        Me.colNY.HeaderText = "Y"
        Me.colNY.Name = "colNY"
        Me.colNY.Visible = False
        '
        'colNDeth
        '
        Me.colNDeth.HeaderText = "Глубина"
        Me.colNDeth.Name = "colNDeth"
        '
        'Grp
        '
        Me.Grp.Controls.Add(Me.lblIndex)
        Me.Grp.Controls.Add(Me.btnRename)
        Me.Grp.Controls.Add(Me.txtNPerehod)
        Me.Grp.Controls.Add(Me.Label11)
        Me.Grp.Controls.Add(Me.txtNUgol)
        Me.Grp.Controls.Add(Me.Label10)
        Me.Grp.Controls.Add(Me.txtNKol)
        Me.Grp.Controls.Add(Me.Label9)
        Me.Grp.Dock = DockStyle.Top
        Me.Grp.Location = New Point(3, 3)
        Me.Grp.Name = "Grp"
        Me.Grp.Size = New Size(1150, 38)
        Me.Grp.TabIndex = 1
        Me.Grp.TabStop = False
        Me.Grp.Text = "Настройки"
        '
        'lblIndex
        '
        Me.lblIndex.AutoSize = True
        Me.lblIndex.Location = New Point(635, 16)
        Me.lblIndex.Name = "lblIndex"
        Me.lblIndex.Size = New Size(103, 13)
        Me.lblIndex.TabIndex = 7
        Me.lblIndex.Text = "Начальный индекс"
        '
        'btnRename
        '
        Me.btnRename.Location = New Point(554, 10)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New Size(75, 23)
        Me.btnRename.TabIndex = 6
        Me.btnRename.Text = "Применить"
        Me.btnRename.UseVisualStyleBackColor = True
        '
        'txtNPerehod
        '
        Me.txtNPerehod.Location = New Point(498, 13)
        Me.txtNPerehod.Name = "txtNPerehod"
        Me.txtNPerehod.Size = New Size(50, 20)
        Me.txtNPerehod.TabIndex = 5
        Me.txtNPerehod.Text = "1"
        Me.txtNPerehod.TextAlign = HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New Point(382, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New Size(110, 13)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Следующий переход"
        '
        'txtNUgol
        '
        Me.txtNUgol.Location = New Point(326, 13)
        Me.txtNUgol.Name = "txtNUgol"
        Me.txtNUgol.Size = New Size(50, 20)
        Me.txtNUgol.TabIndex = 3
        Me.txtNUgol.Text = "1"
        Me.txtNUgol.TextAlign = HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New Point(179, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New Size(141, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Следующий угол поворота"
        '
        'txtNKol
        '
        Me.txtNKol.Location = New Point(123, 12)
        Me.txtNKol.Name = "txtNKol"
        Me.txtNKol.Size = New Size(50, 20)
        Me.txtNKol.TabIndex = 1
        Me.txtNKol.Text = "1"
        Me.txtNKol.TextAlign = HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New Point(6, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New Size(111, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Следующий колодец"
        '
        'F_Pipe
        '
        Me.AutoScaleDimensions = New SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New Size(1164, 483)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "F_Pipe"
        Me.Text = "F_Pipe"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.grdPipe, ComponentModel.ISupportInitialize).EndInit()
        Me.cmsPipe.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        CType(Me.grdStruct, ComponentModel.ISupportInitialize).EndInit()
        Me.cmsStruct.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.grpPointCount.ResumeLayout(False)
        Me.grpPointCount.PerformLayout()
        Me.grpUgolCount.ResumeLayout(False)
        Me.grpUgolCount.PerformLayout()
        Me.grpKolCount.ResumeLayout(False)
        Me.grpKolCount.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        CType(Me.grdLabel, ComponentModel.ISupportInitialize).EndInit()
        Me.cmsLabel.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdAlign, ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        CType(Me.grdImya, ComponentModel.ISupportInitialize).EndInit()
        Me.Grp.ResumeLayout(False)
        Me.Grp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
