<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formContent
    Inherits formWizard

    'Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formContent))
        Me.panelSpace = New System.Windows.Forms.Panel()
        Me.panelDevice = New System.Windows.Forms.PanelEx()
        Me.linkDelAll = New AutoSizeLinkLabel()
        Me.linkBoxInfo = New AutoSizeLinkLabel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pieMemory = New System.Drawing.PieChart.PieChartControl()
        Me.AutoSizeLabel4 = New AutoSizeLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtBoxName = New System.Windows.Forms.TextBox()
        Me.AutoSizeLabel1 = New AutoSizeLabel()
        Me.lblQBox = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.panelHelpContainer = New System.Windows.Forms.PanelEx()
        Me.panelHelp = New System.Windows.Forms.Panel()
        Me.linkHelp2 = New AutoSizeLinkLabel()
        Me.linkHelp1 = New AutoSizeLinkLabel()
        Me.panelHelpHeader = New System.Windows.Forms.Panel()
        Me.picHelp = New System.Windows.Forms.PictureBox()
        Me.lblHelpHeader = New System.Windows.Forms.Label()
        Me.panelRight.SuspendLayout()
        Me.panelDevice.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.panelHelpContainer.SuspendLayout()
        Me.panelHelp.SuspendLayout()
        Me.panelHelpHeader.SuspendLayout()
        CType(Me.picHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panelRight
        '
        Me.panelRight.Controls.Add(Me.panelHelpContainer)
        Me.panelRight.Controls.Add(Me.panelSpace)
        Me.panelRight.Controls.Add(Me.panelDevice)
        resources.ApplyResources(Me.panelRight, "panelRight")
        '
        'panelSpace
        '
        resources.ApplyResources(Me.panelSpace, "panelSpace")
        Me.panelSpace.Name = "panelSpace"
        '
        'panelDevice
        '
        Me.panelDevice.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.panelDevice.BackColor2 = System.Drawing.Color.White
        Me.panelDevice.BorderColor = System.Drawing.Color.SlateGray
        Me.panelDevice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelDevice.Controls.Add(Me.linkDelAll)
        Me.panelDevice.Controls.Add(Me.linkBoxInfo)
        Me.panelDevice.Controls.Add(Me.Panel3)
        Me.panelDevice.Controls.Add(Me.Panel1)
        Me.panelDevice.Controls.Add(Me.lblQBox)
        Me.panelDevice.Curvature = 3
        Me.panelDevice.CurveMode = System.Windows.Forms.CornerCurveMode.All
        resources.ApplyResources(Me.panelDevice, "panelDevice")
        Me.panelDevice.GradientMode = System.Windows.Forms.LinearGradientMode.BackwardDiagonal
        Me.panelDevice.Name = "panelDevice"
        '
        'linkDelAll
        '
        resources.ApplyResources(Me.linkDelAll, "linkDelAll")
        Me.linkDelAll.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkDelAll.Name = "linkDelAll"
        Me.linkDelAll.TabStop = True
        Me.ToolTip1.SetToolTip(Me.linkDelAll, resources.GetString("linkDelAll.ToolTip"))
        '
        'linkBoxInfo
        '
        resources.ApplyResources(Me.linkBoxInfo, "linkBoxInfo")
        Me.linkBoxInfo.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkBoxInfo.Name = "linkBoxInfo"
        Me.linkBoxInfo.TabStop = True
        Me.ToolTip1.SetToolTip(Me.linkBoxInfo, resources.GetString("linkBoxInfo.ToolTip"))
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.pieMemory)
        Me.Panel3.Controls.Add(Me.AutoSizeLabel4)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'pieMemory
        '
        resources.ApplyResources(Me.pieMemory, "pieMemory")
        Me.pieMemory.Name = "pieMemory"
        Me.pieMemory.ToolTips = Nothing
        '
        'AutoSizeLabel4
        '
        resources.ApplyResources(Me.AutoSizeLabel4, "AutoSizeLabel4")
        Me.AutoSizeLabel4.Name = "AutoSizeLabel4"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtBoxName)
        Me.Panel1.Controls.Add(Me.AutoSizeLabel1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'txtBoxName
        '
        resources.ApplyResources(Me.txtBoxName, "txtBoxName")
        Me.txtBoxName.Name = "txtBoxName"
        Me.ToolTip1.SetToolTip(Me.txtBoxName, resources.GetString("txtBoxName.ToolTip"))
        '
        'AutoSizeLabel1
        '
        resources.ApplyResources(Me.AutoSizeLabel1, "AutoSizeLabel1")
        Me.AutoSizeLabel1.Name = "AutoSizeLabel1"
        '
        'lblQBox
        '
        resources.ApplyResources(Me.lblQBox, "lblQBox")
        Me.lblQBox.Name = "lblQBox"
        '
        'panelHelpContainer
        '
        Me.panelHelpContainer.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.panelHelpContainer.BackColor2 = System.Drawing.Color.White
        Me.panelHelpContainer.BorderColor = System.Drawing.Color.SlateGray
        Me.panelHelpContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelHelpContainer.Controls.Add(Me.panelHelp)
        Me.panelHelpContainer.Controls.Add(Me.panelHelpHeader)
        Me.panelHelpContainer.Curvature = 3
        Me.panelHelpContainer.CurveMode = System.Windows.Forms.CornerCurveMode.All
        resources.ApplyResources(Me.panelHelpContainer, "panelHelpContainer")
        Me.panelHelpContainer.GradientMode = System.Windows.Forms.LinearGradientMode.BackwardDiagonal
        Me.panelHelpContainer.Name = "panelHelpContainer"
        '
        'panelHelp
        '
        Me.panelHelp.Controls.Add(Me.linkHelp2)
        Me.panelHelp.Controls.Add(Me.linkHelp1)
        resources.ApplyResources(Me.panelHelp, "panelHelp")
        Me.panelHelp.Name = "panelHelp"
        '
        'linkHelp2
        '
        resources.ApplyResources(Me.linkHelp2, "linkHelp2")
        Me.linkHelp2.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkHelp2.Name = "linkHelp2"
        Me.linkHelp2.TabStop = True
        '
        'linkHelp1
        '
        resources.ApplyResources(Me.linkHelp1, "linkHelp1")
        Me.linkHelp1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkHelp1.Name = "linkHelp1"
        Me.linkHelp1.TabStop = True
        '
        'panelHelpHeader
        '
        Me.panelHelpHeader.Controls.Add(Me.picHelp)
        Me.panelHelpHeader.Controls.Add(Me.lblHelpHeader)
        resources.ApplyResources(Me.panelHelpHeader, "panelHelpHeader")
        Me.panelHelpHeader.Name = "panelHelpHeader"
        '
        'picHelp
        '
        resources.ApplyResources(Me.picHelp, "picHelp")
        Me.picHelp.Image = Global.zalmeno.happy.My.Resources.Resources.help
        Me.picHelp.Name = "picHelp"
        Me.picHelp.TabStop = False
        '
        'lblHelpHeader
        '
        resources.ApplyResources(Me.lblHelpHeader, "lblHelpHeader")
        Me.lblHelpHeader.Name = "lblHelpHeader"
        '
        'formContent
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "formContent"
        Me.ShowNextButton = True
        Me.panelRight.ResumeLayout(False)
        Me.panelDevice.ResumeLayout(False)
        Me.panelDevice.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.panelHelpContainer.ResumeLayout(False)
        Me.panelHelp.ResumeLayout(False)
        Me.panelHelp.PerformLayout()
        Me.panelHelpHeader.ResumeLayout(False)
        Me.panelHelpHeader.PerformLayout()
        CType(Me.picHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panelDevice As System.Windows.Forms.PanelEx
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents pieMemory As System.Drawing.PieChart.PieChartControl
    Friend WithEvents AutoSizeLabel4 As AutoSizeLabel
    Friend WithEvents lblQBox As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtBoxName As System.Windows.Forms.TextBox
    Friend WithEvents linkBoxInfo As AutoSizeLinkLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents linkDelAll As AutoSizeLinkLabel
    Friend WithEvents AutoSizeLabel1 As AutoSizeLabel
    Friend WithEvents panelHelpContainer As System.Windows.Forms.PanelEx
    Friend WithEvents panelHelp As System.Windows.Forms.Panel
    Friend WithEvents panelHelpHeader As System.Windows.Forms.Panel
    Friend WithEvents picHelp As System.Windows.Forms.PictureBox
    Friend WithEvents lblHelpHeader As System.Windows.Forms.Label
    Friend WithEvents linkHelp2 As AutoSizeLinkLabel
    Friend WithEvents linkHelp1 As AutoSizeLinkLabel
    Friend WithEvents panelSpace As System.Windows.Forms.Panel
End Class
