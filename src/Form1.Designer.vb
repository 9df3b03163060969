<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents optionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents txtOption As System.Windows.Forms.TextBox
    Friend WithEvents bntAddController As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.optionGroupBox = New System.Windows.Forms.GroupBox
        Me.txtOption = New System.Windows.Forms.TextBox
        Me.bntAddController = New System.Windows.Forms.Button
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.optionGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(829, 399)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(731, 402)
        Me.Button1.Margin = New System.Windows.Forms.Padding(0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "GetImage"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(731, 429)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(96, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save..."
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'optionGroupBox
        '
        Me.optionGroupBox.Controls.Add(Me.txtOption)
        Me.optionGroupBox.Location = New System.Drawing.Point(0, 402)
        Me.optionGroupBox.Name = "optionGroupBox"
        Me.optionGroupBox.Size = New System.Drawing.Size(528, 50)
        Me.optionGroupBox.TabIndex = 3
        Me.optionGroupBox.TabStop = False
        Me.optionGroupBox.Text = "Option"
        '
        'txtOption
        '
        Me.txtOption.Location = New System.Drawing.Point(4, 20)
        Me.txtOption.Name = "txtOption"
        Me.txtOption.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtOption.Size = New System.Drawing.Size(524, 19)
        Me.txtOption.TabIndex = 0
        '
        'bntAddController
        '
        Me.bntAddController.Location = New System.Drawing.Point(534, 422)
        Me.bntAddController.Name = "bntAddController"
        Me.bntAddController.Size = New System.Drawing.Size(125, 23)
        Me.bntAddController.TabIndex = 4
        Me.bntAddController.Text = "Add controller"
        Me.bntAddController.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(829, 453)
        Me.Controls.Add(Me.bntAddController)
        Me.Controls.Add(Me.optionGroupBox)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.optionGroupBox.ResumeLayout(False)
        Me.optionGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
