' Runs a Windows Forms wizard that sets the UI language from a registry value, looks for a
' protection dongle, then shows a chain of modal dialogs whose results decide whether the shared
' box is wiped, written or left alone. The shared fields qBox, dongle and qhappyClient are global
' state that the forms read. The Abort and write paths call qBox without a null check, so it must
' be set before formContent closes. After cleanup the application restarts when a dialog asked for
' it.
Imports System.Windows.Forms
Imports zalmeno.util
Imports zalmeno.QBox
Imports zalmeno.protection

Public Class Main
	Public Enum ProgramFunctionType As Byte
		unknown = 0
		medical
		enduser
		testbox
	End Enum
	Public Shared msgHandler As New MessageManager

	Public Shared qBox As QBox30
	Public Shared dongle As dongle_marx

	''' <summary>
	''' A dongle is looked up only when none is held yet. With keepalive, losing protection later
	''' ends the application through LostSoftwareProtection. Main passes False for both, so no
	''' handler is attached at startup.
	''' </summary>
	Public Shared Sub initDongleSoftwareProtection(ByVal require As Boolean, ByVal keepalive As Boolean)
		If (dongle Is Nothing) Then
			dongle = dongle_marx.getFirstDongle(require, keepalive)
		End If
		If (Not dongle Is Nothing) And keepalive Then
			AddHandler dongle.LostProtection, AddressOf LostSoftwareProtection
		End If
	End Sub
	Public Shared ReadOnly Property DongleFound() As Boolean
		Get
			If (dongle IsNot Nothing) Then
				Return True
			End If
			Return False
		End Get
	End Property
	Public Shared qhappyClient As zalmeno.happy.ServiceClient
	Public Shared _enabledProgramType As ProgramFunctionType
	Public Shared Property EnabledProgramType() As ProgramFunctionType
		Get
			Return _enabledProgramType
		End Get
		Set(ByVal value As ProgramFunctionType)
			_enabledProgramType = value
		End Set
	End Property

	<STAThread()> _
	Public Shared Sub Main()
		Application.EnableVisualStyles()
		AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf app_Exception
		setCulture()
		initDongleSoftwareProtection(False, False)
		start()
	End Sub
	Private Shared Sub setCulture()
		Dim _lang As Integer
		Try
			' A missing key makes OpenSubKey return Nothing, and a non-numeric value makes CInt
			' throw. Either exception lands in the Catch, so the value falls back to 0.
			_lang = CInt(My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\BelneTia\ZalmenoBox3").GetValue("lng", "0"))
		Catch ex As Exception
			_lang = 0
			zalmeno.util.log.writeLine("HKEY_Local_Machine\SOFTWARE\BelneTia\ZalmenoBox3 does not exist.")
		Finally
			zalmeno.util.log.writeLine("lng = " & _lang)
		End Try
		' For example, lng = 2 selects English. Zero or any other value keeps the system culture.
		If _lang = 1 Then
			My.Application.ChangeUICulture("de")
		ElseIf _lang = 2 Then
			My.Application.ChangeUICulture("en")
		End If
	End Sub

	Private Shared Sub start()
		Dim frmMain As Form = New formContent
		Dim frm As formWait
		Dim frmFin As Form
		Dim restart As Boolean
		Dim writeout As Boolean
		' Yes leads to a write, and Abort to a wipe and restart. OK opens the second content form,
		' but only for enduser. Any other result goes straight to cleanup.
		Select Case frmMain.ShowDialog
			Case Windows.Forms.DialogResult.Yes ' e.g used to goto the next page (formcontent)
				writeout = True
			Case Windows.Forms.DialogResult.Abort ' used to delete all and restart
				qBox.issueDeleteAllCommand(False)
				frm = New formWait
				If qBox.functionType = QBox30.QBoxFunctionType.testbox Then
					frm.mode = formWait.waitMode.format
				Else
					frm.mode = formWait.waitMode.deleteall
				End If
				If frm.ShowDialog = Windows.Forms.DialogResult.Yes Then
					restart = True
				End If
			Case Windows.Forms.DialogResult.OK 'by now only performed when EnabledProgramType = enduser
				If (_enabledProgramType = ProgramFunctionType.enduser) Then
					frmMain = Nothing
					frmMain = New formContentHappy
					Select Case frmMain.ShowDialog
						Case Windows.Forms.DialogResult.Abort
						Case Windows.Forms.DialogResult.Retry
						Case Windows.Forms.DialogResult.Ignore
						Case Windows.Forms.DialogResult.Yes
							writeout = True
						Case Else
					End Select
				End If
		End Select

		If writeout Then
			' The wait form is built before writeChanges so that its handlers are already on the
			' box when the write starts. It returns Yes once WriteFinished fires.
			frm = New formWait
			frm.mode = formWait.waitMode.write
			qBox.writeChanges()
			If frm.ShowDialog = Windows.Forms.DialogResult.Yes Then
				If Not qBox Is Nothing Then
					qBox.close()
				End If
				frmFin = New formFinished
				' Retry on the finished form starts the whole wizard again.
				If frmFin.ShowDialog = Windows.Forms.DialogResult.Retry Then
					restart = True
				End If
			End If
		End If
		If Not qBox Is Nothing Then
			qBox.close()
			qBox = Nothing
		End If
		If Not qhappyClient Is Nothing Then
			qhappyClient = Nothing
		End If
		frmMain = Nothing
		frm = Nothing
		frmFin = Nothing

		If restart Then
			Application.Restart()
		End If
	End Sub

	''' <summary>
	''' The event may come from another thread, so the message is run on the UI thread through the
	''' first open form. With no form open, it runs directly.
	''' </summary>
	Private Shared Sub LostSoftwareProtection(ByVal sender As Object, ByVal e As EventArgs)
		Dim msgInvoker As New MethodInvoker(AddressOf msgLostSoftwareProtection)
		If Application.OpenForms.Count > 0 Then
			Application.OpenForms(0).Invoke(msgInvoker)
		Else
			msgLostSoftwareProtection()
		End If
	End Sub
	Private Shared Sub msgLostSoftwareProtection()
		MsgBox(My.Resources.LostDongle, MsgBoxStyle.Critical)
		Application.Exit()
	End Sub
	''' <summary>
	''' Any unhandled exception is logged and then restarts the application instead of ending it.
	''' </summary>
	Private Shared Sub app_Exception(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
		log.writeLine("main.app_Exception, " & e.ExceptionObject.ToString)
		Application.Restart()
	End Sub
End Class

''' <summary>
''' An unqualified qBox in the forms names the namespace zalmeno.QBox: this reaches Main's box.
''' </summary>
Module MainBox
	ReadOnly Property qBox() As zalmeno.QBox.QBox30
		Get
			Return Main.qBox
		End Get
	End Property
End Module
