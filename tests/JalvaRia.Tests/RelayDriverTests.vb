Imports System.Reflection

Public Class RelayDriverTests

	' Builds the relay window through Script's own InitializeComponents, without its message loop.
	Private Function NewRelayForm() As Form
		Dim f As New Form
		GetType(Script).GetProperty("Form1", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, f)
		Script.InitializeComponents()
		Global.MemoryMappedFiles.MemoryMappedFile_Init()
		Return f
	End Function

	Private Function Relay(ByVal f As Form, ByVal n As Integer) As Label
		Return f.Controls.OfType(Of Label).First(Function(l) l.Text = CStr(n))
	End Function

	' The frames that Script shows in its status line ("Data bits: ...") as it sends them.
	Private Function RecordFrames(ByVal f As Form) As List(Of String)
		Dim Frames As New List(Of String)
		Dim Status As Label = f.Controls.OfType(Of Label).First(Function(l) l.Top = 10)
		AddHandler Status.TextChanged, Sub() If Status.Text.StartsWith("Data bits: ") Then Frames.Add(Status.Text.Substring(11))
		Return Frames
	End Function

	<Fact>
	Public Sub Click_ArmsAndDisarms()
		Dim f As Form = NewRelayForm()
		Script.ClickHandler(Relay(f, 3), EventArgs.Empty)
		Assert.Equal(Color.Yellow, Relay(f, 3).BackColor)
		Script.ClickHandler(Relay(f, 3), EventArgs.Empty)
		Assert.Equal(Color.White, Relay(f, 3).BackColor)
	End Sub

	<Fact>
	Public Sub Start_SwitchesArmedRelaysInOneFrame_ThenTheyAreUsed()
		Dim f As Form = NewRelayForm()
		Dim Frames As List(Of String) = RecordFrames(f)
		For Each n As Integer In {1, 3, 5}
			Script.ClickHandler(Relay(f, n), EventArgs.Empty)
		Next
		Script.ExecCommand_Start()
		Assert.Equal({"10101" & StrDup(27, "0"), StrDup(32, "0")}, Frames)
		Assert.Equal(Color.Orange, Relay(f, 3).BackColor)
		Script.ClickHandler(Relay(f, 3), EventArgs.Empty)
		Assert.Equal(Color.Orange, Relay(f, 3).BackColor)
	End Sub

	<Fact>
	Public Sub Sequence_SwitchesArmedRelaysOneAtATimeInOrder()
		Dim f As Form = NewRelayForm()
		For Each t As TrackBar In f.Controls.OfType(Of TrackBar)
			t.Value = 9
		Next
		Dim Frames As List(Of String) = RecordFrames(f)
		For Each n As Integer In {5, 1, 3}
			Script.ClickHandler(Relay(f, n), EventArgs.Empty)
		Next
		Script.ExecCommand_Sequence()
		Assert.Equal({"1" & StrDup(31, "0"), "001" & StrDup(29, "0"), "00001" & StrDup(27, "0"), StrDup(32, "0")}, Frames)
	End Sub

End Class
