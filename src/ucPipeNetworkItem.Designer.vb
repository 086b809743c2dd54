<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPipeNetworkItem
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
        Me.grpNetwork = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboPipeFamily = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboPipePart = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboStructFamily = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboStructPart = New System.Windows.Forms.ComboBox()
        Me.btnAddStruct = New System.Windows.Forms.Button()
        Me.btnAddPipe = New System.Windows.Forms.Button()
        Me.numDeth = New System.Windows.Forms.NumericUpDown()
        Me.btnBuildByPolyline = New System.Windows.Forms.Button()
        Me.grpNetwork.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.numDeth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpNetwork
        '
        Me.grpNetwork.Controls.Add(Me.TableLayoutPanel1)
        Me.grpNetwork.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpNetwork.Location = New System.Drawing.Point(0, 0)
        Me.grpNetwork.Name = "grpNetwork"
        Me.grpNetwork.Size = New System.Drawing.Size(606, 70)
        Me.grpNetwork.TabIndex = 0
        Me.grpNetwork.TabStop = False
        Me.grpNetwork.Text = "GroupBox1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cboPipeFamily, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cboPipePart, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cboStructFamily, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cboStructPart, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAddStruct, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAddPipe, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.numDeth, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnBuildByPolyline, 4, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(600, 50)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button1.Location = New System.Drawing.Point(540, 0)
        Me.Button1.Margin = New System.Windows.Forms.Padding(0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(60, 25)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Удалить сеть"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 25)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Элемент"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboPipeFamily
        '
        Me.cboPipeFamily.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboPipeFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPipeFamily.FormattingEnabled = True
        Me.cboPipeFamily.Location = New System.Drawing.Point(83, 28)
        Me.cboPipeFamily.Name = "cboPipeFamily"
        Me.cboPipeFamily.Size = New System.Drawing.Size(144, 21)
        Me.cboPipeFamily.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(3, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 25)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Труба"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboPipePart
        '
        Me.cboPipePart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboPipePart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPipePart.FormattingEnabled = True
        Me.cboPipePart.Location = New System.Drawing.Point(313, 28)
        Me.cboPipePart.Name = "cboPipePart"
        Me.cboPipePart.Size = New System.Drawing.Size(144, 21)
        Me.cboPipePart.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Location = New System.Drawing.Point(233, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 25)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Типоразмер"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboStructFamily
        '
        Me.cboStructFamily.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboStructFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStructFamily.FormattingEnabled = True
        Me.cboStructFamily.Location = New System.Drawing.Point(83, 3)
        Me.cboStructFamily.Name = "cboStructFamily"
        Me.cboStructFamily.Size = New System.Drawing.Size(144, 21)
        Me.cboStructFamily.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(233, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 25)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Типоразмер"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboStructPart
        '
        Me.cboStructPart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboStructPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStructPart.FormattingEnabled = True
        Me.cboStructPart.Location = New System.Drawing.Point(313, 3)
        Me.cboStructPart.Name = "cboStructPart"
        Me.cboStructPart.Size = New System.Drawing.Size(144, 21)
        Me.cboStructPart.TabIndex = 2
        '
        'btnAddStruct
        '
        Me.btnAddStruct.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAddStruct.Location = New System.Drawing.Point(515, 0)
        Me.btnAddStruct.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAddStruct.Name = "btnAddStruct"
        Me.btnAddStruct.Size = New System.Drawing.Size(25, 25)
        Me.btnAddStruct.TabIndex = 4
        Me.btnAddStruct.Text = "+"
        Me.btnAddStruct.UseVisualStyleBackColor = True
        '
        'btnAddPipe
        '
        Me.btnAddPipe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAddPipe.Location = New System.Drawing.Point(515, 25)
        Me.btnAddPipe.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAddPipe.Name = "btnAddPipe"
        Me.btnAddPipe.Size = New System.Drawing.Size(25, 25)
        Me.btnAddPipe.TabIndex = 5
        Me.btnAddPipe.Text = "+"
        Me.btnAddPipe.UseVisualStyleBackColor = True
        '
        'numDeth
        '
        Me.numDeth.DecimalPlaces = 2
        Me.numDeth.Dock = System.Windows.Forms.DockStyle.Fill
        Me.numDeth.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.numDeth.Location = New System.Drawing.Point(463, 28)
        Me.numDeth.Name = "numDeth"
        Me.numDeth.Size = New System.Drawing.Size(49, 20)
        Me.numDeth.TabIndex = 6
        Me.numDeth.Value = New Decimal(New Integer() {15, 0, 0, 65536})
        '
        'btnBuildByPolyline
        '
        Me.btnBuildByPolyline.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnBuildByPolyline.Location = New System.Drawing.Point(460, 0)
        Me.btnBuildByPolyline.Margin = New System.Windows.Forms.Padding(0)
        Me.btnBuildByPolyline.Name = "btnBuildByPolyline"
        Me.btnBuildByPolyline.Size = New System.Drawing.Size(55, 25)
        Me.btnBuildByPolyline.TabIndex = 7
        Me.btnBuildByPolyline.Text = "Трасса"
        Me.btnBuildByPolyline.UseVisualStyleBackColor = True
        '
        'ucPipeNetworkItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpNetwork)
        Me.Name = "ucPipeNetworkItem"
        Me.Size = New System.Drawing.Size(606, 70)
        Me.grpNetwork.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.numDeth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpNetwork As GroupBox
    Friend WithEvents cboPipePart As ComboBox
    Friend WithEvents cboStructPart As ComboBox
    Friend WithEvents cboPipeFamily As ComboBox
    Friend WithEvents cboStructFamily As ComboBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents btnAddStruct As Button
    Friend WithEvents btnAddPipe As Button
    Friend WithEvents numDeth As NumericUpDown
    Friend WithEvents btnBuildByPolyline As Button
    Friend WithEvents Button1 As Button
End Class
