' Declares the form's designer-created controls, disposes the form's component container, and
' holds private form state such as category, therapy and box program lists, context menus,
' tooltips, a login object and mouse-drag tracking values. Dispose is the only logic here; every
' other member is a field.
Imports NLog
Imports zalmeno.happy.ServiceClient


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class formContentHappy

#Region " Windows Form Designer generated code "

  Inherits System.Windows.Forms.Form

  'Wird vom Windows Form-Designer benötigt.
  Private components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Components are disposed only on an explicit Dispose call (disposing True), not during
    ' finalization, and only if a container was created.
    Try
      If disposing Then
        If Not (components Is Nothing) Then
          components.Dispose()
        End If
      End If
    Finally
      ' This runs in Finally so the base form is still disposed when disposing the container
      ' throws.
      MyBase.Dispose(disposing)
    End Try
  End Sub
    ''' <summary>
    ''' Friend WithEvents lets handlers declared with a Handles clause attach to these controls, and
    ''' re-attach whenever a field is reassigned.
    ''' </summary>
    Friend WithEvents panelButtonConnection As System.Windows.Forms.Panel
    Friend WithEvents btnUpdConnection As System.Windows.Forms.Button
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents lblProxyPort As System.Windows.Forms.Label
  Friend WithEvents panelNoTherapies As System.Windows.Forms.Panel
  Friend WithEvents lblNoTherapies As System.Windows.Forms.Label
    Friend WithEvents lnkHelpAccount As System.Windows.Forms.LinkLabel
    Friend WithEvents PanelExHelp As PanelEx
    Friend WithEvents PanelHelp As System.Windows.Forms.Panel
    Friend WithEvents PanelHelpTop As System.Windows.Forms.Panel
    Friend WithEvents lnkHelp As System.Windows.Forms.LinkLabel
  Friend WithEvents picHelp As System.Windows.Forms.PictureBox
  Friend WithEvents picRecovery As System.Windows.Forms.PictureBox
  Friend WithEvents linkZalmenoHappySite As System.Windows.Forms.LinkLabel
    Friend WithEvents TabPageOptions As System.Windows.Forms.TabPage
    Friend WithEvents groupOptions As System.Windows.Forms.GroupBox
  Friend WithEvents chkResetSettings As System.Windows.Forms.CheckBox
  Friend WithEvents linkMyBoxHelp As System.Windows.Forms.LinkLabel
  Friend WithEvents PanelEx5e As PanelEx
  Friend WithEvents Panel5e As System.Windows.Forms.Panel
  Friend WithEvents Panel5eTop As System.Windows.Forms.Panel
  Friend WithEvents link5elnk5e As System.Windows.Forms.LinkLabel
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents panelSpace2 As System.Windows.Forms.Panel
    Friend WithEvents panelSpace3 As System.Windows.Forms.Panel
    Friend WithEvents lblversion As System.Windows.Forms.Label
    Friend WithEvents cmdShowDebug As System.Windows.Forms.Button
#End Region

  Private Const QHAPPYPROGRAMTOKEN As String = "$qhappy"
  ''' <summary>
  ''' These reference fields start as Nothing, so any use must come after they are assigned.
  ''' </summary>
  Private cCategories As CategoryList
  Private cTherapies As TherapyList
  Private BoxProgramControls As Control.ControlCollection
  Private cBoxPrograms As BoxPrograms
  Private TherapyContextMenu As ContextMenuStrip
  Private ConnectionContextMenu As ContextMenuStrip
  Private BoxDeviceContextMenu As ContextMenuStrip
  Private ToolTipInfos As ToolTip
  Private ToolTipStatus As ToolTip
  Private cUserLogin As UserLogin
  Private _initInProcess As Boolean
  Private _loginRequired As Boolean
  Private _boxIconKey As String
  Private _ItemUnderMouseToDrag As ListViewItem
  ''' <summary>
  ''' This is a Rectangle structure, so it starts as an all-zero rectangle rather than Nothing.
  ''' </summary>
  Private _dragBoxFromMouseDown As Rectangle

End Class
