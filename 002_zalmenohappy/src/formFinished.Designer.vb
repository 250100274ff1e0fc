<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formFinished
    Inherits formWizard

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formFinished))
        Me.panelDevice = New System.Windows.Forms.PanelEx()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.AutoSizeLabel3 = New AutoSizeLabel()
        Me.AutoSizeLabel1 = New AutoSizeLabel()
        Me.lblQBox = New System.Windows.Forms.Label()
        Me.PanelEx1 = New System.Windows.Forms.PanelEx()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.linkPrint = New AutoSizeLinkLabel()
        Me.linkPrintPreview = New AutoSizeLinkLabel()
        Me.AutoSizeLabel2 = New AutoSizeLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PanelEx2 = New System.Windows.Forms.PanelEx()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.AutoSizeLabel4 = New AutoSizeLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.linkEnd = New AutoSizeLinkLabel()
        Me.linkRestart = New AutoSizeLinkLabel()
        Me.linkEnd1 = New AutoSizeLinkLabel()
        Me.linkRestart1 = New AutoSizeLinkLabel()
        Me.panelMain.SuspendLayout()
        Me.panelRight.SuspendLayout()
        Me.panelDevice.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelEx2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelMain
        '
        Me.panelMain.Controls.Add(Me.linkRestart1)
        Me.panelMain.Controls.Add(Me.linkEnd1)
        Me.panelMain.Controls.Add(Me.PanelEx2)
        Me.panelMain.Controls.Add(Me.Panel3)
        Me.panelMain.Controls.Add(Me.panelDevice)
        '
        'panelRight
        '
        Me.panelRight.Controls.Add(Me.linkRestart)
        Me.panelRight.Controls.Add(Me.linkEnd)
        Me.panelRight.Controls.Add(Me.PanelEx1)
        '
        'panelDevice
        '
        resources.ApplyResources(Me.panelDevice, "panelDevice")
        Me.panelDevice.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.panelDevice.BackColor2 = System.Drawing.Color.White
        Me.panelDevice.BorderColor = System.Drawing.Color.SlateGray
        Me.panelDevice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelDevice.Controls.Add(Me.Panel1)
        Me.panelDevice.Controls.Add(Me.lblQBox)
        Me.panelDevice.Curvature = 3
        Me.panelDevice.CurveMode = System.Windows.Forms.CornerCurveMode.Round
        Me.panelDevice.GradientMode = System.Windows.Forms.LinearGradientMode.Vertical
        Me.panelDevice.Name = "panelDevice"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.AutoSizeLabel3)
        Me.Panel1.Controls.Add(Me.AutoSizeLabel1)
        Me.Panel1.Name = "Panel1"
        '
        'AutoSizeLabel3
        '
        resources.ApplyResources(Me.AutoSizeLabel3, "AutoSizeLabel3")
        Me.AutoSizeLabel3.Name = "AutoSizeLabel3"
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
        'PanelEx1
        '
        resources.ApplyResources(Me.PanelEx1, "PanelEx1")
        Me.PanelEx1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.PanelEx1.BackColor2 = System.Drawing.Color.White
        Me.PanelEx1.BorderColor = System.Drawing.Color.SlateGray
        Me.PanelEx1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelEx1.Controls.Add(Me.Panel2)
        Me.PanelEx1.Controls.Add(Me.Label1)
        Me.PanelEx1.Curvature = 3
        Me.PanelEx1.CurveMode = System.Windows.Forms.CornerCurveMode.Round
        Me.PanelEx1.GradientMode = System.Windows.Forms.LinearGradientMode.Vertical
        Me.PanelEx1.Name = "PanelEx1"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.linkPrint)
        Me.Panel2.Controls.Add(Me.linkPrintPreview)
        Me.Panel2.Controls.Add(Me.AutoSizeLabel2)
        Me.Panel2.Name = "Panel2"
        '
        'linkPrint
        '
        resources.ApplyResources(Me.linkPrint, "linkPrint")
        Me.linkPrint.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkPrint.Name = "linkPrint"
        Me.linkPrint.TabStop = True
        '
        'linkPrintPreview
        '
        resources.ApplyResources(Me.linkPrintPreview, "linkPrintPreview")
        Me.linkPrintPreview.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkPrintPreview.Name = "linkPrintPreview"
        Me.linkPrintPreview.TabStop = True
        '
        'AutoSizeLabel2
        '
        resources.ApplyResources(Me.AutoSizeLabel2, "AutoSizeLabel2")
        Me.AutoSizeLabel2.Name = "AutoSizeLabel2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'PanelEx2
        '
        resources.ApplyResources(Me.PanelEx2, "PanelEx2")
        Me.PanelEx2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.PanelEx2.BackColor2 = System.Drawing.Color.White
        Me.PanelEx2.BorderColor = System.Drawing.Color.SlateGray
        Me.PanelEx2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelEx2.Controls.Add(Me.Panel4)
        Me.PanelEx2.Controls.Add(Me.Label2)
        Me.PanelEx2.Curvature = 3
        Me.PanelEx2.CurveMode = System.Windows.Forms.CornerCurveMode.Round
        Me.PanelEx2.GradientMode = System.Windows.Forms.LinearGradientMode.Vertical
        Me.PanelEx2.Name = "PanelEx2"
        '
        'Panel4
        '
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Controls.Add(Me.AutoSizeLabel4)
        Me.Panel4.Name = "Panel4"
        '
        'AutoSizeLabel4
        '
        resources.ApplyResources(Me.AutoSizeLabel4, "AutoSizeLabel4")
        Me.AutoSizeLabel4.Name = "AutoSizeLabel4"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'linkEnd
        '
        resources.ApplyResources(Me.linkEnd, "linkEnd")
        Me.linkEnd.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkEnd.MinimumSize = New System.Drawing.Size(0, 25)
        Me.linkEnd.Name = "linkEnd"
        Me.linkEnd.TabStop = True
        '
        'linkRestart
        '
        resources.ApplyResources(Me.linkRestart, "linkRestart")
        Me.linkRestart.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkRestart.MinimumSize = New System.Drawing.Size(0, 25)
        Me.linkRestart.Name = "linkRestart"
        Me.linkRestart.TabStop = True
        '
        'linkEnd1
        '
        resources.ApplyResources(Me.linkEnd1, "linkEnd1")
        Me.linkEnd1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkEnd1.MinimumSize = New System.Drawing.Size(0, 25)
        Me.linkEnd1.Name = "linkEnd1"
        Me.linkEnd1.TabStop = True
        '
        'linkRestart1
        '
        resources.ApplyResources(Me.linkRestart1, "linkRestart1")
        Me.linkRestart1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkRestart1.MinimumSize = New System.Drawing.Size(0, 25)
        Me.linkRestart1.Name = "linkRestart1"
        Me.linkRestart1.TabStop = True
        '
        'formFinished
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "formFinished"
        Me.panelMain.ResumeLayout(False)
        Me.panelMain.PerformLayout()
        Me.panelRight.ResumeLayout(False)
        Me.panelRight.PerformLayout()
        Me.panelDevice.ResumeLayout(False)
        Me.panelDevice.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.PanelEx2.ResumeLayout(False)
        Me.PanelEx2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelDevice As System.Windows.Forms.PanelEx
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AutoSizeLabel1 As AutoSizeLabel
    Friend WithEvents lblQBox As System.Windows.Forms.Label
    Friend WithEvents PanelEx1 As System.Windows.Forms.PanelEx
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents AutoSizeLabel2 As AutoSizeLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents linkPrint As AutoSizeLinkLabel
    Friend WithEvents linkPrintPreview As AutoSizeLinkLabel
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents AutoSizeLabel3 As AutoSizeLabel
    Friend WithEvents PanelEx2 As System.Windows.Forms.PanelEx
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents AutoSizeLabel4 As AutoSizeLabel
    Friend WithEvents linkRestart As AutoSizeLinkLabel
    Friend WithEvents linkEnd As AutoSizeLinkLabel
    Friend WithEvents linkRestart1 As AutoSizeLinkLabel
    Friend WithEvents linkEnd1 As AutoSizeLinkLabel
End Class
