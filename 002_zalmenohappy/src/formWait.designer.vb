<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formWait
    Inherits formWizard

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formWait))
        Me.panelTransfer = New System.Windows.Forms.PanelEx
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.AutoSizeLabel2 = New AutoSizeLabel
        Me.AutoSizeLabel1 = New AutoSizeLabel
        Me.lblQBox = New System.Windows.Forms.Label
        Me.pgbTransfer = New System.Windows.Forms.ProgressBar
        Me.panelDelete = New System.Windows.Forms.PanelEx
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.AutoSizeLabel3 = New AutoSizeLabel
        Me.lblDelBox2 = New AutoSizeLabel
        Me.lblDelBox = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.panelMain.SuspendLayout()
        Me.panelTransfer.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.panelDelete.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelMain
        '
        Me.panelMain.Controls.Add(Me.panelDelete)
        Me.panelMain.Controls.Add(Me.panelTransfer)
        resources.ApplyResources(Me.panelMain, "panelMain")
        '
        'panelTransfer
        '
        resources.ApplyResources(Me.panelTransfer, "panelTransfer")
        Me.panelTransfer.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.panelTransfer.BackColor2 = System.Drawing.Color.White
        Me.panelTransfer.BorderColor = System.Drawing.Color.SlateGray
        Me.panelTransfer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelTransfer.Controls.Add(Me.Panel1)
        Me.panelTransfer.Controls.Add(Me.lblQBox)
        Me.panelTransfer.Controls.Add(Me.pgbTransfer)
        Me.panelTransfer.Curvature = 3
        Me.panelTransfer.CurveMode = System.Windows.Forms.CornerCurveMode.Both
        Me.panelTransfer.GradientMode = System.Windows.Forms.LinearGradientMode.Horizontal
        Me.panelTransfer.Name = "panelTransfer"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.AutoSizeLabel2)
        Me.Panel1.Controls.Add(Me.AutoSizeLabel1)
        Me.Panel1.Name = "Panel1"
        '
        'AutoSizeLabel2
        '
        resources.ApplyResources(Me.AutoSizeLabel2, "AutoSizeLabel2")
        Me.AutoSizeLabel2.Name = "AutoSizeLabel2"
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
        'pgbTransfer
        '
        resources.ApplyResources(Me.pgbTransfer, "pgbTransfer")
        Me.pgbTransfer.MarqueeAnimationSpeed = 20
        Me.pgbTransfer.Name = "pgbTransfer"
        Me.pgbTransfer.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'panelDelete
        '
        resources.ApplyResources(Me.panelDelete, "panelDelete")
        Me.panelDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.panelDelete.BackColor2 = System.Drawing.Color.White
        Me.panelDelete.BorderColor = System.Drawing.Color.SlateGray
        Me.panelDelete.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelDelete.Controls.Add(Me.Panel2)
        Me.panelDelete.Controls.Add(Me.lblDelBox)
        Me.panelDelete.Controls.Add(Me.ProgressBar1)
        Me.panelDelete.Curvature = 3
        Me.panelDelete.CurveMode = System.Windows.Forms.CornerCurveMode.Both
        Me.panelDelete.GradientMode = System.Windows.Forms.LinearGradientMode.Horizontal
        Me.panelDelete.Name = "panelDelete"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.AutoSizeLabel3)
        Me.Panel2.Controls.Add(Me.lblDelBox2)
        Me.Panel2.Name = "Panel2"
        '
        'AutoSizeLabel3
        '
        resources.ApplyResources(Me.AutoSizeLabel3, "AutoSizeLabel3")
        Me.AutoSizeLabel3.Name = "AutoSizeLabel3"
        '
        'lblDelBox2
        '
        resources.ApplyResources(Me.lblDelBox2, "lblDelBox2")
        Me.lblDelBox2.Name = "lblDelBox2"
        '
        'lblDelBox
        '
        resources.ApplyResources(Me.lblDelBox, "lblDelBox")
        Me.lblDelBox.Name = "lblDelBox"
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.MarqueeAnimationSpeed = 20
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'formWait
        '
        resources.ApplyResources(Me, "$this")
        Me.LayoutMode = formWizard.LayoutModes.IconText
        Me.Name = "formWait"
        Me.panelMain.ResumeLayout(False)
        Me.panelMain.PerformLayout()
        Me.panelTransfer.ResumeLayout(False)
        Me.panelTransfer.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.panelDelete.ResumeLayout(False)
        Me.panelDelete.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelTransfer As System.Windows.Forms.PanelEx
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AutoSizeLabel1 As AutoSizeLabel
    Friend WithEvents lblQBox As System.Windows.Forms.Label
    Friend WithEvents pgbTransfer As System.Windows.Forms.ProgressBar
    Friend WithEvents AutoSizeLabel2 As AutoSizeLabel
    Friend WithEvents panelDelete As System.Windows.Forms.PanelEx
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents AutoSizeLabel3 As AutoSizeLabel
    Friend WithEvents lblDelBox2 As AutoSizeLabel
    Friend WithEvents lblDelBox As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
