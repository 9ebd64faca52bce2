Imports System.IO

Public Class CompilerTests

	Private Function RunScript(ByVal Language As String, ByVal FileName As String, ByVal Text As String) As String
		Dim f As Form_Main = StartAsNewUser()
		Global.JalvaRia.My.Forms.Form_Options.ComboBox_Language.Text = Language
		If FileName <> "" Then File.WriteAllText(FileName, Text) : Editor_LoadFile(FileName) Else f.RichTextBox_Editor.Text = Text
		CompileAndRun()
		Return f.RichTextBox_Output.Text
	End Function

	<Fact>
	Public Sub VB_RunsWithSlotsAndConsole()
		Dim Output As String = RunScript("VB", Path.Combine(NewFolder(), "Script.vb"),
			"Module Script" & vbLf &
			"	Sub Main()" & vbLf &
			"		MemoryMappedFiles.MemoryMappedFile_Init()" & vbLf &
			"		MemoryMappedFiles.WriteSlot(7, 1000)" & vbLf &
			"		Console.WriteLine(""slot 7 written"")" & vbLf &
			"	End Sub" & vbLf &
			"End Module")
		Assert.StartsWith("Script.vb  -  VB  -  Explicit On", Output)
		Assert.Contains("slot 7 written", Output)
		Dim Slots() As Byte = File.ReadAllBytes(Path.Combine(Path.GetTempPath(), "JalvaRia_Slots"))
		Assert.Equal(1000.0F, BitConverter.ToSingle(Slots, 7 * 4))
	End Sub

	<Fact>
	Public Sub CS_001_ShowsTheResourceImage()
		Dim Folder As String = AppDomain.CurrentDomain.BaseDirectory
		While Not Directory.Exists(Path.Combine(Folder, "001_My"))
			Folder = Path.GetDirectoryName(Folder)
		End While
		Dim f As Form_Main = StartAsNewUser()
		Editor_LoadFile(Path.Combine(Folder, "001_My", "src", "Script.cs"))
		Global.JalvaRia.My.Forms.Form_Options.ComboBox_Language.Text = "C#"
		CompileAndRun()
		Assert.Equal(New Size(454, 215), f.PictureBox1.Image.Size)
	End Sub

	<Fact>
	Public Sub Errors_AreListedInTheirColourAndScriptExceptionsReported()
		Dim Output As String = RunScript("VB", "",
			"Module Script" & vbLf &
			"	Sub Main()" & vbLf &
			"		Console.WriteLine(""ran"")" & vbLf &
			"		x = 1" & vbLf &
			"	End Sub" & vbLf &
			"End Module")
		Dim Pane As RichTextBox = Global.JalvaRia.My.Forms.Form_Main.RichTextBox_Output
		Dim ErrorLine As String = "(4): BC30451 "
		Assert.Contains(ErrorLine, Output)
		Assert.DoesNotContain("ran", Output)
		Pane.Select(Output.IndexOf(ErrorLine), 1)
		Assert.Equal(Color.Red.ToArgb, Pane.SelectionColor.ToArgb)

		' A script's exception goes to the pane, with its line from the debug info.
		Output = RunScript("C#", Path.Combine(NewFolder(), "Script.cs"),
			"class Script {" & vbLf &
			"  static void Main() {" & vbLf &
			"    throw new System.InvalidOperationException(""boom""); } }")
		Assert.Contains("boom", Output)
		Assert.Matches("Script\.cs:(line )?3", Output)
	End Sub

End Class
