Imports System.IO

' The forms are real windows with shared default instances, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestStart

	''' <summary>
	''' Starts JalvaRia's main window as a new user would: no options file, no open file.
	''' </summary>
	Friend Function StartAsNewUser() As Form_Main
		File_KillFile(Path.Combine(Application.StartupPath, "JalvaRia_UserOptions.txt"))
		Return Start()
	End Function

	''' <summary>
	''' Starts a fresh main window and options dialog, which load the options file if there is one.
	''' </summary>
	Friend Function Start() As Form_Main
		Global.JalvaRia.My.Forms.Form_Main = Nothing
		Global.JalvaRia.My.Forms.Form_Options = Nothing
		Editor_FileName = ""
		Global.JalvaRia.My.Forms.Form_Main.Show()
		Return Global.JalvaRia.My.Forms.Form_Main
	End Function

	Friend Function NewFolder() As String
		Dim Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
		Directory.CreateDirectory(Folder)
		Return Folder
	End Function

End Module

Public Class EditorTests

	<Fact>
	Public Sub OptionsWindowAndFile_AreBackAfterRestart()
		Dim FileName As String = Path.Combine(NewFolder(), "Script.vb")
		File.WriteAllText(FileName, "Module Script" & vbLf & "End Module")
		Dim f As Form_Main = StartAsNewUser()
		f.SetBounds(30, 40, 600, 420)
		f.SplitContainer1.SplitterDistance = 333
		f.SplitContainer2.SplitterDistance = 222
		Editor_LoadFile(FileName)
		Dim o As Form_Options = Global.JalvaRia.My.Forms.Form_Options
		o.ComboBox_Font.SelectedIndex = 2
		o.ComboBox_TabSize.SelectedIndex = 0
		o.Label_Keywords.BackColor = Color.Purple
		o.TrackBar1.Value = 150
		o.ComboBox_Language.SelectedIndex = 1
		o.ComboBox_WarningLevel.SelectedIndex = 2
		o.CheckBox_HideHeader.Checked = True
		o.CheckBox_OptionExplicit.Checked = False
		o.CheckBox_OptionStrict.Checked = True
		o.CheckBox_UseConsole.Checked = False
		CustomColors = {&H123456, &HABCDEF}
		f.Close()

		' Second start: a fresh main window and options dialog load what the first one saved.
		CustomColors = Nothing
		f = Start()
		o = Global.JalvaRia.My.Forms.Form_Options
		Assert.Equal(New Rectangle(30, 40, 600, 420), f.Bounds)
		Assert.Equal(333, f.SplitContainer1.SplitterDistance)
		Assert.Equal(222, f.SplitContainer2.SplitterDistance)
		Assert.Equal(FileName, Editor_FileName)
		Assert.Equal("Module Script" & vbLf & "End Module", f.RichTextBox_Editor.Text)
		Assert.Equal({2, 0, 1, 2}, {o.ComboBox_Font.SelectedIndex, o.ComboBox_TabSize.SelectedIndex, o.ComboBox_Language.SelectedIndex, o.ComboBox_WarningLevel.SelectedIndex})
		Assert.Equal(Color.Purple.ToArgb, o.Label_Keywords.BackColor.ToArgb)
		Assert.Equal(150, o.TrackBar1.Value)
		Assert.Equal({True, False, True, False, True, False},
					 {o.CheckBox_HideHeader.Checked, o.CheckBox_OptionExplicit.Checked, o.CheckBox_OptionStrict.Checked,
					  o.CheckBox_OptionOptimize.Checked, o.CheckBox_AddDebugInfo.Checked, o.CheckBox_UseConsole.Checked})
		Assert.Equal({&H123456, &HABCDEF}, CustomColors)
		Assert.True(EventsAreEnabled)
		f.Close()
	End Sub

	<Fact>
	Public Sub Colorize_FollowsLanguageAndColorOptions()
		Dim f As Form_Main = StartAsNewUser()
		Dim o As Form_Options = Global.JalvaRia.My.Forms.Form_Options
		Dim Text As String = "Dim s = ""If"" ' Sub" & vbLf & "int i; // if"
		f.RichTextBox_Editor.Text = Text
		Editor_Colorize()
		Dim ColorOf As Func(Of String, Integer) = Function(Word)
													  f.RichTextBox_Editor.Select(Text.IndexOf(Word), 1)
													  Return f.RichTextBox_Editor.SelectionColor.ToArgb
												  End Function
		Assert.Equal(o.Label_Keywords.BackColor.ToArgb, ColorOf("Dim"))
		Assert.Equal(o.Label_NormalText.BackColor.ToArgb, ColorOf("s ="))
		Assert.Equal(o.Label_QuotedText.BackColor.ToArgb, ColorOf("""If"""))
		Assert.Equal(o.Label_Comments.BackColor.ToArgb, ColorOf("' Sub"))
		Assert.Equal(o.Label_NormalText.BackColor.ToArgb, ColorOf("int"))

		' A change in the options re-colours at once: C# keywords, then a new keyword colour.
		o.ComboBox_Language.SelectedIndex = 1
		Assert.Equal(o.Label_NormalText.BackColor.ToArgb, ColorOf("Dim"))
		Assert.Equal(o.Label_Keywords.BackColor.ToArgb, ColorOf("int"))
		Assert.Equal(o.Label_Comments.BackColor.ToArgb, ColorOf("// if"))
		o.Label_Keywords.BackColor = Color.Purple
		Assert.Equal(Color.Purple.ToArgb, ColorOf("int"))
		o.TrackBar1.Value = 200
		Assert.Equal(20.0F, f.RichTextBox_Editor.Font.Size)
		f.Close()
	End Sub

End Class
