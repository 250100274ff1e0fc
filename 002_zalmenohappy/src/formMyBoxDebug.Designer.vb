<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formMyBoxDebug
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblProgram = New System.Windows.Forms.Label
        Me.cmdValidate = New System.Windows.Forms.Button
        Me.cmbPrograms = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblBoxInfo = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btnRequestProgramData = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblProgram)
        Me.GroupBox1.Controls.Add(Me.cmdValidate)
        Me.GroupBox1.Controls.Add(Me.cmbPrograms)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 189)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(482, 75)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Program data verify"
        '
        'lblProgram
        '
        Me.lblProgram.AutoSize = True
        Me.lblProgram.Location = New System.Drawing.Point(6, 50)
        Me.lblProgram.Name = "lblProgram"
        Me.lblProgram.Size = New System.Drawing.Size(75, 13)
        Me.lblProgram.TabIndex = 2
        Me.lblProgram.Text = "Program name"
        '
        'cmdValidate
        '
        Me.cmdValidate.Location = New System.Drawing.Point(154, 19)
        Me.cmdValidate.Name = "cmdValidate"
        Me.cmdValidate.Size = New System.Drawing.Size(90, 23)
        Me.cmdValidate.TabIndex = 1
        Me.cmdValidate.Text = "Validate"
        Me.cmdValidate.UseVisualStyleBackColor = True
        '
        'cmbPrograms
        '
        Me.cmbPrograms.FormattingEnabled = True
        Me.cmbPrograms.Location = New System.Drawing.Point(6, 19)
        Me.cmbPrograms.Name = "cmbPrograms"
        Me.cmbPrograms.Size = New System.Drawing.Size(128, 21)
        Me.cmbPrograms.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblBoxInfo)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(482, 160)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Zalmeno Box info"
        '
        'lblBoxInfo
        '
        Me.lblBoxInfo.AutoSize = True
        Me.lblBoxInfo.Location = New System.Drawing.Point(6, 22)
        Me.lblBoxInfo.Name = "lblBoxInfo"
        Me.lblBoxInfo.Size = New System.Drawing.Size(45, 13)
        Me.lblBoxInfo.TabIndex = 0
        Me.lblBoxInfo.Text = "Box info"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnRequestProgramData)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 280)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(466, 115)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Happy webservice request validation"
        '
        'btnRequestProgramData
        '
        Me.btnRequestProgramData.Location = New System.Drawing.Point(9, 19)
        Me.btnRequestProgramData.Name = "btnRequestProgramData"
        Me.btnRequestProgramData.Size = New System.Drawing.Size(140, 23)
        Me.btnRequestProgramData.TabIndex = 0
        Me.btnRequestProgramData.Text = "Request Programs Test"
        Me.btnRequestProgramData.UseVisualStyleBackColor = True
        '
        'formMyBoxDebug
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 417)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "formMyBoxDebug"
        Me.Text = "MyBoxDebug"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdValidate As System.Windows.Forms.Button
    Friend WithEvents cmbPrograms As System.Windows.Forms.ComboBox
    Friend WithEvents lblProgram As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblBoxInfo As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnRequestProgramData As System.Windows.Forms.Button
End Class
