<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_Profil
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
        Me.lblProfileView = New System.Windows.Forms.Label()
        Me.txtStartStation = New System.Windows.Forms.TextBox()
        Me.txtEndStation = New System.Windows.Forms.TextBox()
        Me.btnSelectProfileView = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.cmbStart = New System.Windows.Forms.ComboBox()
        Me.cmbEnd = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.numMin = New System.Windows.Forms.NumericUpDown()
        Me.numMax = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.numMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProfileView
        '
        Me.lblProfileView.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProfileView.Location = New System.Drawing.Point(0, 0)
        Me.lblProfileView.Name = "lblProfileView"
        Me.lblProfileView.Size = New System.Drawing.Size(304, 35)
        Me.lblProfileView.TabIndex = 0
        Me.lblProfileView.Text = "Профиль"
        Me.lblProfileView.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtStartStation
        '
        Me.txtStartStation.Location = New System.Drawing.Point(114, 38)
        Me.txtStartStation.Name = "txtStartStation"
        Me.txtStartStation.Size = New System.Drawing.Size(75, 20)
        Me.txtStartStation.TabIndex = 1
        Me.txtStartStation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtEndStation
        '
        Me.txtEndStation.Location = New System.Drawing.Point(114, 64)
        Me.txtEndStation.Name = "txtEndStation"
        Me.txtEndStation.Size = New System.Drawing.Size(75, 20)
        Me.txtEndStation.TabIndex = 2
        Me.txtEndStation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnSelectProfileView
        '
        Me.btnSelectProfileView.Location = New System.Drawing.Point(87, 120)
        Me.btnSelectProfileView.Name = "btnSelectProfileView"
        Me.btnSelectProfileView.Size = New System.Drawing.Size(133, 23)
        Me.btnSelectProfileView.TabIndex = 4
        Me.btnSelectProfileView.Text = "Выбрать вид профиля"
        Me.btnSelectProfileView.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(226, 120)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Закрыть"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(6, 120)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 6
        Me.btnApply.Text = "Принять"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'cmbStart
        '
        Me.cmbStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStart.FormattingEnabled = True
        Me.cmbStart.Location = New System.Drawing.Point(195, 38)
        Me.cmbStart.Name = "cmbStart"
        Me.cmbStart.Size = New System.Drawing.Size(100, 21)
        Me.cmbStart.TabIndex = 7
        '
        'cmbEnd
        '
        Me.cmbEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEnd.FormattingEnabled = True
        Me.cmbEnd.Location = New System.Drawing.Point(195, 64)
        Me.cmbEnd.Name = "cmbEnd"
        Me.cmbEnd.Size = New System.Drawing.Size(100, 21)
        Me.cmbEnd.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Начальный пикет"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Конечный пикет"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Отметки вида от"
        '
        'numMin
        '
        Me.numMin.DecimalPlaces = 2
        Me.numMin.Location = New System.Drawing.Point(114, 90)
        Me.numMin.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.numMin.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.numMin.Name = "numMin"
        Me.numMin.Size = New System.Drawing.Size(75, 20)
        Me.numMin.TabIndex = 12
        Me.numMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'numMax
        '
        Me.numMax.DecimalPlaces = 2
        Me.numMax.Location = New System.Drawing.Point(220, 90)
        Me.numMax.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.numMax.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.numMax.Name = "numMax"
        Me.numMax.Size = New System.Drawing.Size(75, 20)
        Me.numMax.TabIndex = 14
        Me.numMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(198, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(19, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "до"
        '
        'F_Profil
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 151)
        Me.Controls.Add(Me.numMax)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.numMin)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbEnd)
        Me.Controls.Add(Me.cmbStart)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSelectProfileView)
        Me.Controls.Add(Me.txtEndStation)
        Me.Controls.Add(Me.txtStartStation)
        Me.Controls.Add(Me.lblProfileView)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(320, 190)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(320, 190)
        Me.Name = "F_Profil"
        Me.Text = "F_Profil"
        CType(Me.numMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblProfileView As Label
    Friend WithEvents txtStartStation As TextBox
    Friend WithEvents txtEndStation As TextBox
    Friend WithEvents btnSelectProfileView As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents btnApply As Button
    Friend WithEvents cmbStart As ComboBox
    Friend WithEvents cmbEnd As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents numMin As NumericUpDown
    Friend WithEvents numMax As NumericUpDown
    Friend WithEvents Label4 As Label
End Class
