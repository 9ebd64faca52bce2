Public Class Form_Main
	Inherits Form

	Friend WithEvents Menu_Open As New ToolStripMenuItem("Open")
	Friend WithEvents Menu_Save As New ToolStripMenuItem("Save")
	Friend WithEvents Menu_Run As New ToolStripMenuItem("Run")
	Friend WithEvents Menu_Options As New ToolStripMenuItem("Options")
	Friend SplitContainer1 As New SplitContainer
	Friend SplitContainer2 As New SplitContainer
	Friend RichTextBox_Editor As New RichTextBox
	Friend PictureBox1 As New PictureBox
	Friend RichTextBox_Output As New RichTextBox

	Private Const ScriptFilter As String = "Scripts (*.vb;*.cs)|*.vb;*.cs"

	Public Sub New()
		InitializeComponents()
	End Sub

	' ==============================================================================================================================================
	'   Build form
	' ==============================================================================================================================================

	Private Sub InitializeComponents()
		Me.Text = "JalvaRia"
		Me.ClientSize = New Size(1000, 700)

		' The editor sits in SplitContainer1's left panel, whose padding is the EditorBack margin.
		RichTextBox_Editor.Dock = DockStyle.Fill
		RichTextBox_Editor.BorderStyle = BorderStyle.None
		RichTextBox_Editor.WordWrap = False
		RichTextBox_Editor.AcceptsTab = True
		SplitContainer1.Dock = DockStyle.Fill
		SplitContainer1.Panel1.Padding = New Padding(8)
		SplitContainer1.Panel1.Controls.Add(RichTextBox_Editor)
		SplitContainer1.Panel2.Controls.Add(SplitContainer2)

		' Right side: the scripts' picture box above, the compiler output below.
		SplitContainer2.Dock = DockStyle.Fill
		SplitContainer2.Orientation = Orientation.Horizontal
		PictureBox1.Dock = DockStyle.Fill
		RichTextBox_Output.Dock = DockStyle.Fill
		RichTextBox_Output.ReadOnly = True
		RichTextBox_Output.WordWrap = False
		SplitContainer2.Panel1.Controls.Add(PictureBox1)
		SplitContainer2.Panel2.Controls.Add(RichTextBox_Output)

		Dim MenuStrip1 As New MenuStrip
		MenuStrip1.Items.AddRange({Menu_Open, Menu_Save, Menu_Run, Menu_Options})
		Controls.Add(SplitContainer1)
		Controls.Add(MenuStrip1)
		MainMenuStrip = MenuStrip1
		SplitContainer1.SplitterDistance = 600
		SplitContainer2.SplitterDistance = 400
	End Sub

	' ==============================================================================================================================================
	'   Start and close
	' ==============================================================================================================================================

	Private Sub Form_Main_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
		InitPlatformData()
		LoadUserOptions()
		If Editor_FileName <> "" AndAlso IO.File.Exists(Editor_FileName) Then Editor_LoadFile(Editor_FileName)
	End Sub

	Private Sub Form_Main_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		SaveUserOptions()
	End Sub

	' ==============================================================================================================================================
	'   Menu
	' ==============================================================================================================================================

	Private Sub Menu_Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Open.Click
		Using d As New OpenFileDialog With {.Filter = ScriptFilter}
			If d.ShowDialog(Me) = DialogResult.OK Then Editor_LoadFile(d.FileName)
		End Using
	End Sub

	Private Sub Menu_Save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Save.Click
		If Editor_FileName = "" Then
			Using d As New SaveFileDialog With {.Filter = ScriptFilter}
				If d.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
				Editor_FileName = d.FileName
			End Using
		End If
		Editor_SaveFile()
	End Sub

	Private Sub Menu_Run_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Run.Click
		CompileAndRun()
	End Sub

	Private Sub Menu_Options_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Options.Click
		Form_Options.Show()
		Form_Options.Activate()
	End Sub

End Class
