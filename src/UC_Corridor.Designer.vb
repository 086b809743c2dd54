<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_Corridor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_Corridor))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsLoad = New System.Windows.Forms.ToolStripSplitButton()
        Me.КоридорToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ТрассаToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsProgr = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tsShag = New System.Windows.Forms.ToolStripTextBox()
        Me.grdCorridor = New System.Windows.Forms.DataGridView()
        Me.colCoridor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPK = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colShrina = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.grdCorridor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLoad, Me.tsProgr, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.tsShag})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(381, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsLoad
        '
        Me.tsLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsLoad.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.КоридорToolStripMenuItem, Me.ТрассаToolStripMenuItem})
        Me.tsLoad.Image = CType(resources.GetObject("tsLoad.Image"), System.Drawing.Image)
        Me.tsLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsLoad.Name = "tsLoad"
        Me.tsLoad.Size = New System.Drawing.Size(32, 22)
        Me.tsLoad.Text = "Получить данные коридоров"
        '
        'КоридорToolStripMenuItem
        '
        Me.КоридорToolStripMenuItem.Name = "КоридорToolStripMenuItem"
        Me.КоридорToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.КоридорToolStripMenuItem.Text = "Коридор"
        '
        'ТрассаToolStripMenuItem
        '
        Me.ТрассаToolStripMenuItem.Name = "ТрассаToolStripMenuItem"
        Me.ТрассаToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ТрассаToolStripMenuItem.Text = "Трасса"
        '
        'tsProgr
        '
        Me.tsProgr.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsProgr.Name = "tsProgr"
        Me.tsProgr.Size = New System.Drawing.Size(100, 22)
        Me.tsProgr.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripLabel1.Text = "Шаг"
        '
        'tsShag
        '
        Me.tsShag.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tsShag.Name = "tsShag"
        Me.tsShag.Size = New System.Drawing.Size(50, 25)
        Me.tsShag.Text = "50"
        Me.tsShag.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'grdCorridor
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdCorridor.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdCorridor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCorridor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCoridor, Me.colPK, Me.colShrina})
        Me.grdCorridor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCorridor.Location = New System.Drawing.Point(0, 25)
        Me.grdCorridor.Name = "grdCorridor"
        Me.grdCorridor.Size = New System.Drawing.Size(381, 479)
        Me.grdCorridor.TabIndex = 1
        '
        'colCoridor
        '
        Me.colCoridor.HeaderText = "Имя коридора"
        Me.colCoridor.Name = "colCoridor"
        Me.colCoridor.Width = 200
        '
        'colPK
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Format = "ПК##0+#0.00"
        Me.colPK.DefaultCellStyle = DataGridViewCellStyle5
        Me.colPK.HeaderText = "Пикет"
        Me.colPK.Name = "colPK"
        '
        'colShrina
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.colShrina.DefaultCellStyle = DataGridViewCellStyle4
        Me.colShrina.HeaderText = "Ширина"
        Me.colShrina.Name = "colShrina"
        '
        'UC_Corridor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grdCorridor)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "UC_Corridor"
        Me.Size = New System.Drawing.Size(381, 504)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.grdCorridor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents grdCorridor As DataGridView
    Friend WithEvents tsProgr As ToolStripProgressBar
    Friend WithEvents colCoridor As DataGridViewTextBoxColumn
    Friend WithEvents colPK As DataGridViewTextBoxColumn
    Friend WithEvents colShrina As DataGridViewTextBoxColumn
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents tsShag As ToolStripTextBox
    Friend WithEvents tsLoad As ToolStripSplitButton
    Friend WithEvents КоридорToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ТрассаToolStripMenuItem As ToolStripMenuItem
End Class
