''' <summary>
''' What JalvaRia hands to the scripts that it runs.
''' </summary>
Public Class Host

	Public Shared ReadOnly Property GetPictureBox As PictureBox
		Get
			Return Form_Main.PictureBox1
		End Get
	End Property

End Class
