Imports System.IO
Imports System.IO.MemoryMappedFiles
Imports System.Reflection
Imports System.Threading

Public Class RelayDriverTests

	' Builds the relay window through Script's own InitializeComponents, without its message loop,
	' and drops a command that an earlier test's closing stopped.
	Private Function NewRelayForm() As Form
		Dim f As New Form
		GetType(Script).GetProperty("Form1", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, f)
		GetType(Script).GetField("Command", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, "")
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

	' Pumps messages on the test thread, as Script's Main loop does, until Done or 10 s.
	Private Sub Pump(ByVal Done As Func(Of Boolean))
		Dim Limit As Date = Now.AddSeconds(10)
		While Not Done() AndAlso Now < Limit
			Application.DoEvents()
		End While
	End Sub

	' Reads the slots as the relay board does: Data (2) shifts in on each Clock (3) rise, and the
	' register latches on each Store (1) rise, relay 1 first.
	Private Latched As String, Watching As Boolean
	Private Sub WatchBoard()
		Dim Slots As MemoryMappedViewAccessor = MemoryMappedFile.CreateFromFile(Path.Combine(Path.GetTempPath(), "JalvaRia_Slots"), FileMode.Open, Nothing, 4000).CreateViewAccessor()
		Dim Register As String = StrDup(32, "0"), Clock, Store As Boolean
		While Watching
			Dim c As Boolean = Slots.ReadSingle(12) >= 500, s As Boolean = Slots.ReadSingle(4) >= 500
			If c AndAlso Not Clock Then Register = If(Slots.ReadSingle(8) >= 500, "1", "0") & Register.Remove(31)
			If s AndAlso Not Store Then Latched = Register
			Clock = c : Store = s
			Thread.Sleep(0)
		End While
	End Sub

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

	<Fact>
	Public Sub Start_OnTheWorkerThread_TouchesControlsOnlyOnTheirThread()
		Dim f As Form = NewRelayForm()
		Dim Frames As List(Of String) = RecordFrames(f)
		Script.ClickHandler(Relay(f, 2), EventArgs.Empty)
		Control.CheckForIllegalCrossThreadCalls = True
		Script.StartThread()
		Script.Button1_MouseDown(Nothing, Nothing)
		Pump(Function() Frames.Count = 2)
		Script.Form1_Closing(f, New ComponentModel.CancelEventArgs())
		Control.CheckForIllegalCrossThreadCalls = False
		Assert.Equal({"01" & StrDup(30, "0"), StrDup(32, "0")}, Frames)
	End Sub

	<Fact>
	Public Sub Closing_DuringAFrame_LeavesAllRelaysOff()
		Dim f As Form = NewRelayForm()
		Dim Frames As List(Of String) = RecordFrames(f)
		For n As Integer = 1 To 32
			Script.ClickHandler(Relay(f, n), EventArgs.Empty)
		Next
		Watching = True
		Dim Board As New Thread(AddressOf WatchBoard)
		Board.Start()
		Script.StartThread()
		Script.Button1_MouseDown(Nothing, Nothing)
		Pump(Function() Frames.Count = 1)
		Dim MidFrame As Date = Now.AddMilliseconds(100)
		Pump(Function() Now > MidFrame)
		Script.Form1_Closing(f, New ComponentModel.CancelEventArgs())
		Watching = False
		Board.Join()
		Assert.Equal(StrDup(32, "0"), Latched)
	End Sub

End Class
