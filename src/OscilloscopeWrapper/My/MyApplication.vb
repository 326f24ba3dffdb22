' Configures the application host: a single instance, with FrmCommande as the main form.
Namespace My
	
	Partial Friend Class MyApplication
		
		<Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
		Public Sub New()
			MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
			' A second launch passes control to the running instance rather than starting another.
			Me.IsSingleInstance = true
			Me.EnableVisualStyles = true
			Me.SaveMySettingsOnExit = true
			' The process exits when FrmCommande closes.
			Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
		End Sub
		
		<Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
		Protected Overrides Sub OnCreateMainForm()
			Me.MainForm = My.Forms.FrmCommande
		End Sub
	End Class
	
End Namespace
