' Shows a modal notice with a fixed usage text and info icon, centred on its parent; closing it by
' any route stores the opposite of the "show" checkbox in a user setting.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class MessageBoxEx

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MessageBoxEx_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Unchecked (the state Load sets) saves True, so only a ticked box saves False.
        My.Settings.message_usagerate = Not Me.chkShow.Checked
    End Sub

    Private Sub MessageBoxEx_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Resources.ApplicationTitle
        Me.picIcon.Image = Me.ImageList32.Images.Item("info32.ico")
        Me.chkShow.Checked = False
        Me.lblMessage.Text = My.Resources.info_BoxUsage
        Me.CenterToParent()
    End Sub

End Class
