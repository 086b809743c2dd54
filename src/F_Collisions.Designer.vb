<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_Collisions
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_Collisions))
        Me.dgvRules = New System.Windows.Forms.DataGridView()
        Me.colLayer = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colDist = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNote = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        Me.btnReloadLayers = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.btnLoadFromDWG = New System.Windows.Forms.ToolStripButton()
        Me.btnSaveToDWG = New System.Windows.Forms.ToolStripButton()
        Me.btnPickLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnAnalyze = New System.Windows.Forms.ToolStripButton()
        Me.btnShowMarkers = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.progressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnHideMarkers = New System.Windows.Forms.ToolStripButton()
        CType(Me.dgvRules, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.btnReloadLayers.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvRules
        '
        Me.dgvRules.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvRules.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvRules.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRules.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colLayer, Me.colDist, Me.colNote})
        Me.dgvRules.Location = New System.Drawing.Point(0, 28)
        Me.dgvRules.Name = "dgvRules"
        Me.dgvRules.RowHeadersVisible = False
        Me.dgvRules.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRules.Size = New System.Drawing.Size(884, 262)
        Me.dgvRules.TabIndex = 0
        '
        'colLayer
        '
        Me.colLayer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.colLayer.HeaderText = "Слой"
        Me.colLayer.Name = "colLayer"
        '
        'colDist
        '
        Me.colDist.HeaderText = "Отступ (м)"
        Me.colDist.Name = "colDist"
        '
        'colNote
        '
        Me.colNote.HeaderText = "Примечание"
        Me.colNote.Name = "colNote"
        '
        'rtbLog
        '
        Me.rtbLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbLog.Font = New System.Drawing.Font("Consolas", 10.0!)
        Me.rtbLog.Location = New System.Drawing.Point(0, 290)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.ReadOnly = True
        Me.rtbLog.Size = New System.Drawing.Size(884, 346)
        Me.rtbLog.TabIndex = 9
        Me.rtbLog.Text = ""
        '
        'btnReloadLayers
        '
        Me.btnReloadLayers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.btnLoadFromDWG, Me.btnSaveToDWG, Me.btnPickLayer, Me.btnAnalyze, Me.btnShowMarkers, Me.btnHideMarkers})
        Me.btnReloadLayers.Location = New System.Drawing.Point(0, 0)
        Me.btnReloadLayers.Name = "btnReloadLayers"
        Me.btnReloadLayers.Size = New System.Drawing.Size(884, 25)
        Me.btnReloadLayers.TabIndex = 11
        Me.btnReloadLayers.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(111, 22)
        Me.ToolStripButton1.Text = "Обновить слои"
        '
        'btnLoadFromDWG
        '
        Me.btnLoadFromDWG.Image = CType(resources.GetObject("btnLoadFromDWG.Image"), System.Drawing.Image)
        Me.btnLoadFromDWG.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLoadFromDWG.Name = "btnLoadFromDWG"
        Me.btnLoadFromDWG.Size = New System.Drawing.Size(126, 22)
        Me.btnLoadFromDWG.Text = "Загрузить из DWG"
        '
        'btnSaveToDWG
        '
        Me.btnSaveToDWG.Image = CType(resources.GetObject("btnSaveToDWG.Image"), System.Drawing.Image)
        Me.btnSaveToDWG.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSaveToDWG.Name = "btnSaveToDWG"
        Me.btnSaveToDWG.Size = New System.Drawing.Size(124, 22)
        Me.btnSaveToDWG.Text = "Сохранить в DWG"
        '
        'btnPickLayer
        '
        Me.btnPickLayer.Image = CType(resources.GetObject("btnPickLayer.Image"), System.Drawing.Image)
        Me.btnPickLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPickLayer.Name = "btnPickLayer"
        Me.btnPickLayer.Size = New System.Drawing.Size(104, 22)
        Me.btnPickLayer.Text = "Выбрать слой"
        '
        'btnAnalyze
        '
        Me.btnAnalyze.Image = CType(resources.GetObject("btnAnalyze.Image"), System.Drawing.Image)
        Me.btnAnalyze.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAnalyze.Name = "btnAnalyze"
        Me.btnAnalyze.Size = New System.Drawing.Size(111, 22)
        Me.btnAnalyze.Text = "Анализировать"
        '
        'btnShowMarkers
        '
        Me.btnShowMarkers.Image = CType(resources.GetObject("btnShowMarkers.Image"), System.Drawing.Image)
        Me.btnShowMarkers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnShowMarkers.Name = "btnShowMarkers"
        Me.btnShowMarkers.Size = New System.Drawing.Size(115, 22)
        Me.btnShowMarkers.Text = "Добавить метки"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.progressBar1, Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 639)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(884, 22)
        Me.StatusStrip1.TabIndex = 12
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'progressBar1
        '
        Me.progressBar1.Name = "progressBar1"
        Me.progressBar1.Size = New System.Drawing.Size(200, 16)
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(45, 17)
        Me.lblStatus.Text = "Готово"
        '
        'btnHideMarkers
        '
        Me.btnHideMarkers.Image = CType(resources.GetObject("btnHideMarkers.Image"), System.Drawing.Image)
        Me.btnHideMarkers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHideMarkers.Name = "btnHideMarkers"
        Me.btnHideMarkers.Size = New System.Drawing.Size(107, 22)
        Me.btnHideMarkers.Text = "Удалить метки"
        '
        'F_Collisions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 661)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnReloadLayers)
        Me.Controls.Add(Me.rtbLog)
        Me.Controls.Add(Me.dgvRules)
        Me.Name = "F_Collisions"
        Me.Text = "Collision Analyzer"
        CType(Me.dgvRules, System.ComponentModel.ISupportInitialize).EndInit()
        Me.btnReloadLayers.ResumeLayout(False)
        Me.btnReloadLayers.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvRules As System.Windows.Forms.DataGridView
    Friend WithEvents rtbLog As System.Windows.Forms.RichTextBox
    Friend WithEvents colLayer As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colDist As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNote As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnReloadLayers As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnLoadFromDWG As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSaveToDWG As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPickLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAnalyze As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnShowMarkers As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents progressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnHideMarkers As System.Windows.Forms.ToolStripButton
End Class
