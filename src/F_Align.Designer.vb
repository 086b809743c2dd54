<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_Align
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtFormat = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsAddPoint = New System.Windows.Forms.ToolStripButton()
        Me.tsSelectPoint = New System.Windows.Forms.ToolStripButton()
        Me.tsRenamPoint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsNumericLine = New System.Windows.Forms.ToolStripButton()
        Me.tsSortAligm = New System.Windows.Forms.ToolStripButton()
        Me.tsSelAlign = New System.Windows.Forms.ToolStripButton()
        Me.tsAlignUpd = New System.Windows.Forms.ToolStripButton()
        Me.tsO = New System.Windows.Forms.ToolStripSeparator()
        Me.tsSumObyom = New System.Windows.Forms.ToolStripButton()
        Me.lblSumObyom = New System.Windows.Forms.ToolStripLabel()
        Me.txtShirina = New System.Windows.Forms.ToolStripTextBox()
        Me.tsCopy = New System.Windows.Forms.ToolStripButton()
        Me.tsView = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsAnaliz = New System.Windows.Forms.ToolStripButton()
        Me.lblShurf = New System.Windows.Forms.ToolStripLabel()
        Me.txtShurfFiltr = New System.Windows.Forms.ToolStripTextBox()
        Me.tsShurfPlyne = New System.Windows.Forms.ToolStripButton()
        Me.tsMoveStruct = New System.Windows.Forms.ToolStripButton()
        Me.grdData = New System.Windows.Forms.DataGridView()
        Me.colAID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colALen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAStyle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdLine = New System.Windows.Forms.DataGridView()
        Me.colAClass = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAMetkaG = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAMetka = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colAPoint = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colShurf = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLightShurf = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAIDP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colALenght = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAlign = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colASX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colASY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAEX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAEY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAPiket = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdPoint = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdVar = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdObyom = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmbPointGroup = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.grdShurf = New System.Windows.Forms.DataGridView()
        Me.colShNameAlign = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colShAX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colShAY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colShurfName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colShL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colShPK = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblSelectAlignInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsWork = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdPoint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdVar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdObyom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.grdShurf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackColor = System.Drawing.Color.DarkGray
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.txtFormat, Me.ToolStripSeparator2, Me.tsAddPoint, Me.tsSelectPoint, Me.tsRenamPoint, Me.ToolStripSeparator1, Me.tsNumericLine, Me.tsSortAligm, Me.tsSelAlign, Me.tsAlignUpd, Me.tsO, Me.tsSumObyom, Me.lblSumObyom, Me.txtShirina, Me.tsCopy, Me.tsView, Me.ToolStripSeparator3, Me.tsAnaliz, Me.lblShurf, Me.txtShurfFiltr, Me.tsShurfPlyne, Me.tsMoveStruct})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1306, 32)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(128, 29)
        Me.ToolStripLabel1.Text = "Знаков после запятой"
        '
        'txtFormat
        '
        Me.txtFormat.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtFormat.Name = "txtFormat"
        Me.txtFormat.Size = New System.Drawing.Size(25, 32)
        Me.txtFormat.Text = "2"
        Me.txtFormat.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 32)
        '
        'tsAddPoint
        '
        Me.tsAddPoint.AutoSize = False
        Me.tsAddPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsAddPoint.Image = My.Resources.Resources.RadialChartHS
        Me.tsAddPoint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsAddPoint.Name = "tsAddPoint"
        Me.tsAddPoint.Size = New System.Drawing.Size(32, 32)
        Me.tsAddPoint.Text = "Точки по меткам трассы"
        '
        'tsSelectPoint
        '
        Me.tsSelectPoint.AutoSize = False
        Me.tsSelectPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsSelectPoint.Image = My.Resources.Resources.Select_in_grid
        Me.tsSelectPoint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsSelectPoint.Name = "tsSelectPoint"
        Me.tsSelectPoint.Size = New System.Drawing.Size(32, 32)
        Me.tsSelectPoint.Text = "Выделить точки в модели чертежа"
        '
        'tsRenamPoint
        '
        Me.tsRenamPoint.AutoSize = False
        Me.tsRenamPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsRenamPoint.Image = My.Resources.Resources.Rename
        Me.tsRenamPoint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsRenamPoint.Name = "tsRenamPoint"
        Me.tsRenamPoint.Size = New System.Drawing.Size(32, 32)
        Me.tsRenamPoint.Text = "Переименовать точки"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 32)
        '
        'tsNumericLine
        '
        Me.tsNumericLine.AutoSize = False
        Me.tsNumericLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsNumericLine.Image = My.Resources.Resources.List_NumberedHS
        Me.tsNumericLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsNumericLine.Name = "tsNumericLine"
        Me.tsNumericLine.Size = New System.Drawing.Size(32, 32)
        Me.tsNumericLine.Text = "Пронумеровать отрезки"
        '
        'tsSortAligm
        '
        Me.tsSortAligm.AutoSize = False
        Me.tsSortAligm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsSortAligm.Image = My.Resources.Resources.SortHS
        Me.tsSortAligm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsSortAligm.Name = "tsSortAligm"
        Me.tsSortAligm.Size = New System.Drawing.Size(32, 32)
        Me.tsSortAligm.Text = "Отсортировать список трасс"
        '
        'tsSelAlign
        '
        Me.tsSelAlign.AutoSize = False
        Me.tsSelAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsSelAlign.Image = My.Resources.Resources.search_over
        Me.tsSelAlign.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsSelAlign.Name = "tsSelAlign"
        Me.tsSelAlign.Size = New System.Drawing.Size(32, 32)
        Me.tsSelAlign.Text = "Выделить трассу"
        '
        'tsAlignUpd
        '
        Me.tsAlignUpd.AutoSize = False
        Me.tsAlignUpd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsAlignUpd.Image = My.Resources.Resources.refresh_over
        Me.tsAlignUpd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsAlignUpd.Name = "tsAlignUpd"
        Me.tsAlignUpd.Size = New System.Drawing.Size(32, 32)
        Me.tsAlignUpd.Text = "Обновить вершины трассы"
        '
        'tsO
        '
        Me.tsO.Name = "tsO"
        Me.tsO.Size = New System.Drawing.Size(6, 32)
        Me.tsO.Visible = False
        '
        'tsSumObyom
        '
        Me.tsSumObyom.AutoSize = False
        Me.tsSumObyom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsSumObyom.Image = My.Resources.Resources.FunctionHS
        Me.tsSumObyom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsSumObyom.Name = "tsSumObyom"
        Me.tsSumObyom.Size = New System.Drawing.Size(32, 32)
        Me.tsSumObyom.Text = "Выписать пересечки"
        Me.tsSumObyom.Visible = False
        '
        'lblSumObyom
        '
        Me.lblSumObyom.Name = "lblSumObyom"
        Me.lblSumObyom.Size = New System.Drawing.Size(119, 29)
        Me.lblSumObyom.Text = "Ширина для объёма"
        Me.lblSumObyom.Visible = False
        '
        'txtShirina
        '
        Me.txtShirina.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtShirina.Name = "txtShirina"
        Me.txtShirina.Size = New System.Drawing.Size(35, 32)
        Me.txtShirina.Text = "1.25"
        Me.txtShirina.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtShirina.Visible = False
        '
        'tsCopy
        '
        Me.tsCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsCopy.Image = My.Resources.Resources.copy
        Me.tsCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCopy.Name = "tsCopy"
        Me.tsCopy.Size = New System.Drawing.Size(23, 29)
        Me.tsCopy.Text = "Копировать"
        '
        'tsView
        '
        Me.tsView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsView.Image = My.Resources.Resources._Select
        Me.tsView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsView.Name = "tsView"
        Me.tsView.Size = New System.Drawing.Size(23, 29)
        Me.tsView.Text = "Показать узел"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 32)
        '
        'tsAnaliz
        '
        Me.tsAnaliz.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsAnaliz.Image = My.Resources.Resources.Right
        Me.tsAnaliz.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsAnaliz.Name = "tsAnaliz"
        Me.tsAnaliz.Size = New System.Drawing.Size(23, 29)
        Me.tsAnaliz.Text = "Анализировать все трассы"
        '
        'lblShurf
        '
        Me.lblShurf.Name = "lblShurf"
        Me.lblShurf.Size = New System.Drawing.Size(115, 29)
        Me.lblShurf.Text = "Выбрать со словом"
        Me.lblShurf.Visible = False
        '
        'txtShurfFiltr
        '
        Me.txtShurfFiltr.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtShurfFiltr.Name = "txtShurfFiltr"
        Me.txtShurfFiltr.Size = New System.Drawing.Size(100, 32)
        Me.txtShurfFiltr.Text = "смещение"
        Me.txtShurfFiltr.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtShurfFiltr.Visible = False
        '
        'tsShurfPlyne
        '
        Me.tsShurfPlyne.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsShurfPlyne.Image = My.Resources.Resources.RCDATA_32_PLINE
        Me.tsShurfPlyne.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsShurfPlyne.Name = "tsShurfPlyne"
        Me.tsShurfPlyne.Size = New System.Drawing.Size(23, 29)
        Me.tsShurfPlyne.Text = "Создать 3d полилинию по выбранному шурфу"
        Me.tsShurfPlyne.Visible = False
        '
        'tsMoveStruct
        '
        Me.tsMoveStruct.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsMoveStruct.Image = My.Resources.Resources.vyborka
        Me.tsMoveStruct.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsMoveStruct.Name = "tsMoveStruct"
        Me.tsMoveStruct.Size = New System.Drawing.Size(23, 29)
        Me.tsMoveStruct.Text = "Сместь колодец на выбранный пикет"
        '
        'grdData
        '
        Me.grdData.AllowUserToAddRows = False
        Me.grdData.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Silver
        Me.grdData.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colAID, Me.colAName, Me.colALen, Me.colAStyle, Me.Column4})
        Me.grdData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdData.Location = New System.Drawing.Point(3, 16)
        Me.grdData.Name = "grdData"
        Me.grdData.ReadOnly = True
        Me.grdData.RowHeadersWidth = 25
        Me.grdData.Size = New System.Drawing.Size(338, 335)
        Me.grdData.TabIndex = 1
        '
        'colAID
        '
        Me.colAID.HeaderText = "ID"
        Me.colAID.Name = "colAID"
        Me.colAID.ReadOnly = True
        Me.colAID.Visible = False
        Me.colAID.Width = 45
        '
        'colAName
        '
        Me.colAName.HeaderText = "Имя трассы"
        Me.colAName.Name = "colAName"
        Me.colAName.ReadOnly = True
        Me.colAName.Width = 96
        '
        'colALen
        '
        Me.colALen.HeaderText = "Длина"
        Me.colALen.Name = "colALen"
        Me.colALen.ReadOnly = True
        Me.colALen.Width = 70
        '
        'colAStyle
        '
        Me.colAStyle.HeaderText = "Стиль"
        Me.colAStyle.Name = "colAStyle"
        Me.colAStyle.ReadOnly = True
        Me.colAStyle.Width = 67
        '
        'Column4
        '
        Me.Column4.HeaderText = "Sort"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Visible = False
        Me.Column4.Width = 55
        '
        'grdLine
        '
        Me.grdLine.AllowUserToAddRows = False
        Me.grdLine.AllowUserToDeleteRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Silver
        Me.grdLine.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.grdLine.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdLine.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.grdLine.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdLine.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colAClass, Me.colAMetkaG, Me.colAMetka, Me.colAPoint, Me.colShurf, Me.colLightShurf, Me.colAIDP, Me.colPName, Me.colALenght, Me.colAlign, Me.colASX, Me.colASY, Me.colAEX, Me.colAEY, Me.colAPiket})
        Me.grdLine.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdLine.Location = New System.Drawing.Point(3, 16)
        Me.grdLine.Name = "grdLine"
        Me.grdLine.RowHeadersWidth = 25
        Me.grdLine.Size = New System.Drawing.Size(928, 335)
        Me.grdLine.TabIndex = 0
        '
        'colAClass
        '
        Me.colAClass.HeaderText = "Примитив"
        Me.colAClass.Name = "colAClass"
        Me.colAClass.ReadOnly = True
        Me.colAClass.Width = 91
        '
        'colAMetkaG
        '
        Me.colAMetkaG.HeaderText = "Метка группы"
        Me.colAMetkaG.Name = "colAMetkaG"
        Me.colAMetkaG.Width = 106
        '
        'colAMetka
        '
        Me.colAMetka.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.colAMetka.HeaderText = "Метка"
        Me.colAMetka.Name = "colAMetka"
        Me.colAMetka.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colAMetka.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colAMetka.Width = 69
        '
        'colAPoint
        '
        Me.colAPoint.HeaderText = "Точка рядом"
        Me.colAPoint.Name = "colAPoint"
        Me.colAPoint.ReadOnly = True
        Me.colAPoint.Width = 80
        '
        'colShurf
        '
        Me.colShurf.HeaderText = "Ближайший шурф"
        Me.colShurf.Name = "colShurf"
        Me.colShurf.Width = 124
        '
        'colLightShurf
        '
        DataGridViewCellStyle5.Format = "N2"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.colLightShurf.DefaultCellStyle = DataGridViewCellStyle5
        Me.colLightShurf.HeaderText = "Расстояние до шурфа"
        Me.colLightShurf.Name = "colLightShurf"
        Me.colLightShurf.Width = 114
        '
        'colAIDP
        '
        Me.colAIDP.HeaderText = "ID Point"
        Me.colAIDP.Name = "colAIDP"
        Me.colAIDP.ReadOnly = True
        Me.colAIDP.Visible = False
        Me.colAIDP.Width = 72
        '
        'colPName
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colPName.DefaultCellStyle = DataGridViewCellStyle6
        Me.colPName.HeaderText = "Имя точки"
        Me.colPName.Name = "colPName"
        Me.colPName.ReadOnly = True
        Me.colPName.Width = 87
        '
        'colALenght
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.Format = "N2"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.colALenght.DefaultCellStyle = DataGridViewCellStyle7
        Me.colALenght.HeaderText = "Длина сегмента"
        Me.colALenght.Name = "colALenght"
        Me.colALenght.ReadOnly = True
        Me.colALenght.Width = 119
        '
        'colAlign
        '
        Me.colAlign.HeaderText = "Угол"
        Me.colAlign.Name = "colAlign"
        Me.colAlign.Width = 61
        '
        'colASX
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.NullValue = Nothing
        Me.colASX.DefaultCellStyle = DataGridViewCellStyle8
        Me.colASX.HeaderText = "Start X"
        Me.colASX.Name = "colASX"
        Me.colASX.ReadOnly = True
        Me.colASX.Width = 59
        '
        'colASY
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.NullValue = Nothing
        Me.colASY.DefaultCellStyle = DataGridViewCellStyle9
        Me.colASY.HeaderText = "Start Y"
        Me.colASY.Name = "colASY"
        Me.colASY.ReadOnly = True
        Me.colASY.Width = 59
        '
        'colAEX
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.NullValue = Nothing
        Me.colAEX.DefaultCellStyle = DataGridViewCellStyle10
        Me.colAEX.HeaderText = "End X"
        Me.colAEX.Name = "colAEX"
        Me.colAEX.ReadOnly = True
        Me.colAEX.Width = 54
        '
        'colAEY
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.NullValue = Nothing
        Me.colAEY.DefaultCellStyle = DataGridViewCellStyle11
        Me.colAEY.HeaderText = "End Y"
        Me.colAEY.Name = "colAEY"
        Me.colAEY.ReadOnly = True
        Me.colAEY.Width = 54
        '
        'colAPiket
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.Format = "ПК##0+#0.00"
        DataGridViewCellStyle12.NullValue = Nothing
        Me.colAPiket.DefaultCellStyle = DataGridViewCellStyle12
        Me.colAPiket.HeaderText = "Пикет"
        Me.colAPiket.Name = "colAPiket"
        Me.colAPiket.Width = 68
        '
        'grdPoint
        '
        Me.grdPoint.AllowUserToAddRows = False
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.Silver
        Me.grdPoint.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle13
        Me.grdPoint.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdPoint.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.grdPoint.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdPoint.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.Column3, Me.colX, Me.colY, Me.Column16})
        Me.grdPoint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdPoint.Location = New System.Drawing.Point(3, 3)
        Me.grdPoint.Name = "grdPoint"
        Me.grdPoint.RowHeadersWidth = 25
        Me.grdPoint.Size = New System.Drawing.Size(1290, 360)
        Me.grdPoint.TabIndex = 0
        '
        'Column2
        '
        Me.Column2.HeaderText = "ID"
        Me.Column2.Name = "Column2"
        Me.Column2.Visible = False
        Me.Column2.Width = 45
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Имя"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 57
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Описание"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 90
        '
        'Column3
        '
        Me.Column3.HeaderText = "Номер"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 71
        '
        'colX
        '
        DataGridViewCellStyle15.Format = "N3"
        DataGridViewCellStyle15.NullValue = Nothing
        Me.colX.DefaultCellStyle = DataGridViewCellStyle15
        Me.colX.HeaderText = "X"
        Me.colX.Name = "colX"
        Me.colX.Width = 40
        '
        'colY
        '
        DataGridViewCellStyle16.Format = "N3"
        DataGridViewCellStyle16.NullValue = Nothing
        Me.colY.DefaultCellStyle = DataGridViewCellStyle16
        Me.colY.HeaderText = "Y"
        Me.colY.Name = "colY"
        Me.colY.Width = 40
        '
        'Column16
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle17.Format = "N3"
        DataGridViewCellStyle17.NullValue = Nothing
        Me.Column16.DefaultCellStyle = DataGridViewCellStyle17
        Me.Column16.HeaderText = "Z"
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 40
        '
        'grdVar
        '
        DataGridViewCellStyle18.BackColor = System.Drawing.Color.Silver
        Me.grdVar.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle18
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdVar.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle19
        Me.grdVar.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdVar.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column5, Me.Column6, Me.Column11, Me.Column10, Me.Column12, Me.Column13})
        Me.grdVar.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.grdVar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdVar.Location = New System.Drawing.Point(3, 3)
        Me.grdVar.Name = "grdVar"
        Me.grdVar.RowHeadersWidth = 25
        Me.grdVar.Size = New System.Drawing.Size(1290, 360)
        Me.grdVar.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.FillWeight = 97.12262!
        Me.Column1.HeaderText = "Наименование"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 120
        '
        'Column5
        '
        Me.Column5.FillWeight = 88.66418!
        Me.Column5.HeaderText = "Учитывать"
        Me.Column5.Name = "Column5"
        Me.Column5.ToolTipText = "Установите галочку для подсчёта количества"
        Me.Column5.Width = 77
        '
        'Column6
        '
        Me.Column6.FillWeight = 114.2132!
        Me.Column6.HeaderText = "Пропускать повторение"
        Me.Column6.Name = "Column6"
        Me.Column6.ToolTipText = "При установке галочки будет пропускаться следующее значение. К примеру ""Асфальт"" " &
    "начало и окончание, так вот выписано будет только начало"
        Me.Column6.Width = 141
        '
        'Column11
        '
        Me.Column11.HeaderText = "Считать площадь"
        Me.Column11.Name = "Column11"
        Me.Column11.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column11.Width = 124
        '
        'Column10
        '
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle20
        Me.Column10.HeaderText = "Кол-во"
        Me.Column10.Name = "Column10"
        Me.Column10.Width = 72
        '
        'Column12
        '
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle21
        Me.Column12.HeaderText = "Длина"
        Me.Column12.Name = "Column12"
        Me.Column12.Width = 70
        '
        'Column13
        '
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle22
        Me.Column13.HeaderText = "Площадь"
        Me.Column13.Name = "Column13"
        Me.Column13.Width = 86
        '
        'grdObyom
        '
        Me.grdObyom.AllowUserToAddRows = False
        DataGridViewCellStyle23.BackColor = System.Drawing.Color.Silver
        Me.grdObyom.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle23
        Me.grdObyom.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle24.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle24.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle24.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle24.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle24.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdObyom.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle24
        Me.grdObyom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdObyom.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.Column7, Me.Column9, Me.Column8})
        Me.grdObyom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdObyom.Location = New System.Drawing.Point(3, 3)
        Me.grdObyom.Name = "grdObyom"
        Me.grdObyom.RowHeadersWidth = 75
        Me.grdObyom.Size = New System.Drawing.Size(1290, 360)
        Me.grdObyom.TabIndex = 1
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.FillWeight = 152.2843!
        Me.DataGridViewTextBoxColumn3.HeaderText = "Трасса"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 75
        '
        'DataGridViewTextBoxColumn4
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle25
        Me.DataGridViewTextBoxColumn4.FillWeight = 82.57191!
        Me.DataGridViewTextBoxColumn4.HeaderText = "№"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 44
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.FillWeight = 82.57191!
        Me.DataGridViewTextBoxColumn5.HeaderText = "Описание"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 90
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle26.Format = "ПК##0+#0.00"
        DataGridViewCellStyle26.NullValue = Nothing
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle26
        Me.DataGridViewTextBoxColumn6.FillWeight = 82.57191!
        Me.DataGridViewTextBoxColumn6.HeaderText = "Пикет"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 68
        '
        'Column7
        '
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column7.DefaultCellStyle = DataGridViewCellStyle27
        Me.Column7.HeaderText = "Длина"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 70
        '
        'Column9
        '
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle28
        Me.Column9.HeaderText = "Ширина"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 77
        '
        'Column8
        '
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle29
        Me.Column8.HeaderText = "Площадь"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 86
        '
        'cmbPointGroup
        '
        Me.cmbPointGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPointGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPointGroup.FormattingEnabled = True
        Me.cmbPointGroup.Location = New System.Drawing.Point(1177, 4)
        Me.cmbPointGroup.Name = "cmbPointGroup"
        Me.cmbPointGroup.Size = New System.Drawing.Size(125, 21)
        Me.cmbPointGroup.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1096, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Группы точек"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(0, 35)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1304, 392)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1296, 366)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Вершины выбранной трассы"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 350.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1290, 360)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grdLine)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(353, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(934, 354)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Отрезки трассы"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.grdData)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(344, 354)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Список трасс"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.grdPoint)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1296, 366)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Список точек (шурфов)"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.grdVar)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1296, 366)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Список пересечек"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.grdObyom)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(1296, 366)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Подсчёт объемов"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.grdShurf)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1296, 366)
        Me.TabPage1.TabIndex = 5
        Me.TabPage1.Text = "Коридоры шурфов"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'grdShurf
        '
        Me.grdShurf.AllowUserToAddRows = False
        DataGridViewCellStyle30.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.grdShurf.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle30
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle31.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle31.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle31.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle31.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle31.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdShurf.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle31
        Me.grdShurf.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdShurf.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colShNameAlign, Me.colShAX, Me.colShAY, Me.colShurfName, Me.colShL, Me.colShPK})
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle32.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle32.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle32.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle32.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle32.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdShurf.DefaultCellStyle = DataGridViewCellStyle32
        Me.grdShurf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdShurf.Location = New System.Drawing.Point(3, 3)
        Me.grdShurf.Name = "grdShurf"
        Me.grdShurf.RowHeadersWidth = 75
        Me.grdShurf.Size = New System.Drawing.Size(1290, 360)
        Me.grdShurf.TabIndex = 0
        '
        'colShNameAlign
        '
        Me.colShNameAlign.HeaderText = "Имя трассы"
        Me.colShNameAlign.Name = "colShNameAlign"
        '
        'colShAX
        '
        Me.colShAX.HeaderText = "X"
        Me.colShAX.Name = "colShAX"
        '
        'colShAY
        '
        Me.colShAY.HeaderText = "Y"
        Me.colShAY.Name = "colShAY"
        '
        'colShurfName
        '
        Me.colShurfName.HeaderText = "Имя ближайшего шурфа"
        Me.colShurfName.Name = "colShurfName"
        '
        'colShL
        '
        Me.colShL.HeaderText = "Расстояние до шурфа"
        Me.colShL.Name = "colShL"
        '
        'colShPK
        '
        DataGridViewCellStyle33.Format = "ПК##0+#0.00"
        Me.colShPK.DefaultCellStyle = DataGridViewCellStyle33
        Me.colShPK.HeaderText = "Пикет"
        Me.colShPK.Name = "colShPK"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblSelectAlignInfo, Me.tsWork})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 430)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1306, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblSelectAlignInfo
        '
        Me.lblSelectAlignInfo.Name = "lblSelectAlignInfo"
        Me.lblSelectAlignInfo.Size = New System.Drawing.Size(120, 17)
        Me.lblSelectAlignInfo.Text = "ToolStripStatusLabel1"
        '
        'tsWork
        '
        Me.tsWork.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsWork.Name = "tsWork"
        Me.tsWork.Size = New System.Drawing.Size(150, 16)
        Me.tsWork.Visible = False
        '
        'F_Align
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1306, 452)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbPointGroup)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "F_Align"
        Me.Text = "F_Align"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdPoint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdVar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdObyom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.grdShurf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents grdData As System.Windows.Forms.DataGridView
    Friend WithEvents grdLine As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtFormat As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsAddPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsNumericLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents grdVar As System.Windows.Forms.DataGridView
    Friend WithEvents cmbPointGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grdPoint As System.Windows.Forms.DataGridView
    Friend WithEvents tsSelectPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSortAligm As System.Windows.Forms.ToolStripButton
    Friend WithEvents colAID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colALen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAStyle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tsSelAlign As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsRenamPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents grdObyom As System.Windows.Forms.DataGridView
    Friend WithEvents tsO As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsSumObyom As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblSumObyom As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtShirina As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents tsAlignUpd As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsWork As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblSelectAlignInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tsCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsView As System.Windows.Forms.ToolStripButton
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAClass As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAMetkaG As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAMetka As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colAPoint As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colShurf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLightShurf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAIDP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colALenght As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAlign As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colASX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colASY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAEX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAEY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAPiket As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsAnaliz As System.Windows.Forms.ToolStripButton
    Friend WithEvents grdShurf As System.Windows.Forms.DataGridView
    Friend WithEvents lblShurf As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtShurfFiltr As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsShurfPlyne As System.Windows.Forms.ToolStripButton
    Friend WithEvents colShNameAlign As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colShAX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colShAY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colShurfName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colShL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colShPK As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tsMoveStruct As System.Windows.Forms.ToolStripButton
End Class
