Public Class formWait
	Inherits formWizard
	Public Enum waitMode
		write ' = 0
		deleteall  ' = 1
		format
	End Enum
	Protected _mode As waitMode
	Public Property mode() As waitMode
		Get
			Return _mode
		End Get
		Set(ByVal value As waitMode)
			_mode = value
			' Delete and format share the delete panel. Only format replaces the title and both
			' label texts.
			If mode = waitMode.deleteall Or mode = waitMode.format Then
				panelDelete.Visible = True
				panelTransfer.Visible = False
				If mode = waitMode.format Then
					Title = My.Resources.ZalmenoBoxT
					lblDelBox.Text = My.Resources.lblDelBoxT
					lblDelBox2.Text = My.Resources.lblDelBoxT2
				End If
			Else
				panelDelete.Visible = False
				panelTransfer.Visible = True
				pgbTransfer.Style = ProgressBarStyle.Marquee
			End If
		End Set
	End Property
	Sub New()

		' Dieser Aufruf ist für Windows Form-Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
		Me.Text = My.Resources.ApplicationTitle
		' Handlers go on the shared box at construction, so Main.qBox must already be assigned
		' when a formWait is created. Its window is made here, so a WriteFinished that comes before
		' ShowDialog is posted to it instead of dropped.
		CreateHandle()
		AddHandler Main.qBox.ProgressChanged, AddressOf qbox_ProgressChanged
		AddHandler Main.qBox.WriteFinished, AddressOf qbox_WriteFinished
		If (Main.EnabledProgramType = Main.ProgramFunctionType.enduser) Then
			URL = My.Resources.string108_UrlHappySite
			URLtext = My.Resources.string105_LinkHappyWebsite
		End If
	End Sub

#Region "Progress Changed"
	Private Sub qbox_ProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' BeginInvoke moves the update onto the form's UI thread. Events raised before the window
		' handle exists are dropped.
		If Me.IsHandleCreated Then
			Me.BeginInvoke(New EventHandler(AddressOf UpdateOnProgressChanged))
		End If
	End Sub
	Private Sub UpdateOnProgressChanged(ByVal sender As Object, ByVal e As EventArgs)
		If mode = waitMode.write Then
			pgbTransfer.Style = ProgressBarStyle.Marquee
		End If
	End Sub
#End Region

#Region "Transfer finished"
	Private Sub qbox_WriteFinished(ByVal sender As Object, ByVal e As System.EventArgs)
		If Me.IsHandleCreated Then
			Me.BeginInvoke(New EventHandler(AddressOf UpdateOnWriteFinished))
		End If
	End Sub
	Private Sub UpdateOnWriteFinished(ByVal sender As Object, ByVal e As EventArgs)
		' Setting DialogResult closes the modal form. Main.start treats Yes as a completed
		' transfer.
		Me.DialogResult = Windows.Forms.DialogResult.Yes
	End Sub
#End Region

	Private Sub formWait_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
	End Sub
End Class
