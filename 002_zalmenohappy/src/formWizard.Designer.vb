<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formWizard
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panelTop = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.panelBottom = New System.Windows.Forms.Panel
        Me.linkURL = New System.Windows.Forms.LinkLabel
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.panelRight = New System.Windows.Forms.Panel
        Me.panelMain = New System.Windows.Forms.Panel
        Me.panelTop.SuspendLayout()
        Me.panelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelTop
        '
        Me.panelTop.BackColor = System.Drawing.Color.White
        Me.panelTop.Controls.Add(Me.lblTitle)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.panelTop.Size = New System.Drawing.Size(620, 56)
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 15.75!)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panelBottom
        '
        Me.panelBottom.Controls.Add(Me.linkURL)
        Me.panelBottom.Controls.Add(Me.btnBack)
        Me.panelBottom.Controls.Add(Me.btnNext)
        Me.panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelBottom.Name = "panelBottom"
        Me.panelBottom.Padding = New System.Windows.Forms.Padding(10, 8, 10, 8)
        Me.panelBottom.Size = New System.Drawing.Size(620, 44)
        '
        'linkURL
        '
        Me.linkURL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.linkURL.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkURL.Name = "linkURL"
        Me.linkURL.Visible = False
        '
        'btnBack
        '
        Me.btnBack.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(90, 28)
        Me.btnBack.Text = "< Zurück"
        Me.btnBack.Visible = False
        '
        'btnNext
        '
        Me.btnNext.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(90, 28)
        Me.btnNext.Text = "Weiter >"
        Me.btnNext.Visible = False
        '
        'panelRight
        '
        Me.panelRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.panelRight.Name = "panelRight"
        Me.panelRight.Padding = New System.Windows.Forms.Padding(0, 10, 10, 10)
        Me.panelRight.Size = New System.Drawing.Size(230, 360)
        '
        'panelMain
        '
        Me.panelMain.AutoScroll = True
        Me.panelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelMain.Name = "panelMain"
        Me.panelMain.Padding = New System.Windows.Forms.Padding(10)
        '
        'formWizard
        '
        Me.ClientSize = New System.Drawing.Size(620, 460)
        Me.Controls.Add(Me.panelMain)
        Me.Controls.Add(Me.panelRight)
        Me.Controls.Add(Me.panelBottom)
        Me.Controls.Add(Me.panelTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "formWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.panelTop.ResumeLayout(False)
        Me.panelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelTop As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents panelBottom As System.Windows.Forms.Panel
    Friend WithEvents linkURL As System.Windows.Forms.LinkLabel
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents panelRight As System.Windows.Forms.Panel
    Friend WithEvents panelMain As System.Windows.Forms.Panel
End Class
