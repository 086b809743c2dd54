<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipeEditForm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtStartInv = New System.Windows.Forms.TextBox()
        Me.TxtEndInv = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtEndDepth = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtStartDepth = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(122, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Отметка начала трубы"
        '
        'TxtStartInv
        '
        Me.TxtStartInv.Location = New System.Drawing.Point(140, 12)
        Me.TxtStartInv.Name = "TxtStartInv"
        Me.TxtStartInv.Size = New System.Drawing.Size(100, 20)
        Me.TxtStartInv.TabIndex = 1
        Me.TxtStartInv.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtEndInv
        '
        Me.TxtEndInv.Location = New System.Drawing.Point(140, 38)
        Me.TxtEndInv.Name = "TxtEndInv"
        Me.TxtEndInv.Size = New System.Drawing.Size(100, 20)
        Me.TxtEndInv.TabIndex = 3
        Me.TxtEndInv.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(117, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Отметка конца трубы"
        '
        'TxtEndDepth
        '
        Me.TxtEndDepth.Location = New System.Drawing.Point(347, 38)
        Me.TxtEndDepth.Name = "TxtEndDepth"
        Me.TxtEndDepth.Size = New System.Drawing.Size(100, 20)
        Me.TxtEndDepth.TabIndex = 7
        Me.TxtEndDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(246, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Глубина в конце"
        '
        'TxtStartDepth
        '
        Me.TxtStartDepth.Location = New System.Drawing.Point(347, 12)
        Me.TxtStartDepth.Name = "TxtStartDepth"
        Me.TxtStartDepth.Size = New System.Drawing.Size(100, 20)
        Me.TxtStartDepth.TabIndex = 5
        Me.TxtStartDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(246, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Глубина в начале"
        '
        'PipeEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 61)
        Me.Controls.Add(Me.TxtEndDepth)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TxtStartDepth)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TxtEndInv)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtStartInv)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PipeEditForm"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents TxtStartInv As TextBox
    Friend WithEvents TxtEndInv As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtEndDepth As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtStartDepth As TextBox
    Friend WithEvents Label4 As Label
End Class
