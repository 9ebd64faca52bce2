Namespace My

	Partial Friend Class MyApplication
		Protected Overrides Sub OnCreateMainForm()
			Me.MainForm = Global.JalvaRia.Form_Main
		End Sub
	End Class

End Namespace
