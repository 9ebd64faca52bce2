Public Class Form_Options
	Inherits Form

	' The controls are the options: SaveUserOptions and LoadUserOptions read and write them.
	Friend WithEvents ComboBox_Font As New ComboBox
	Friend WithEvents ComboBox_TabSize As New ComboBox
	Friend WithEvents Label_NormalText As New Label
	Friend WithEvents Label_QuotedText As New Label
	Friend WithEvents Label_Keywords As New Label
	Friend WithEvents Label_Comments As New Label
	Friend WithEvents Label_Errors As New Label
	Friend WithEvents Label_Warnings As New Label
	Friend WithEvents Label_TextBack As New Label
	Friend WithEvents Label_EditorBack As New Label
	Friend WithEvents TrackBar1 As New TrackBar
	Friend WithEvents ComboBox_Language As New ComboBox
	Friend WithEvents ComboBox_WarningLevel As New ComboBox
	Friend WithEvents CheckBox_HideHeader As New CheckBox
	Friend WithEvents CheckBox_OptionExplicit As New CheckBox
	Friend WithEvents CheckBox_OptionStrict As New CheckBox
	Friend WithEvents CheckBox_OptionOptimize As New CheckBox
	Friend WithEvents CheckBox_AddDebugInfo As New CheckBox
	Friend WithEvents CheckBox_UseConsole As New CheckBox

	Public Sub New()
		InitializeComponents()
	End Sub

	' ==============================================================================================================================================
	'   Build form
	' ==============================================================================================================================================

	Private Sub InitializeComponents()
		Me.Text = "Options"
		Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
		Me.ClientSize = New Size(420, 330)

		' Editor options on the left, compiler options on the right.
		AddCombo(ComboBox_Font, "Font", 10, 10, {"Courier New", "Consolas", "Lucida Console", "Monospace"})
		AddCombo(ComboBox_TabSize, "Tab size", 10, 40, {"2", "3", "4", "8"})
		' Each colour label shows its colour as BackColor; a click opens the colour dialog.
		Dim Labels() As Label = {Label_NormalText, Label_QuotedText, Label_Keywords, Label_Comments, Label_Errors, Label_Warnings, Label_TextBack, Label_EditorBack}
		Dim Captions() As String = {"Normal text", "Quoted text", "Keywords", "Comments", "Errors", "Warnings", "Text back", "Editor back"}
		For n As Integer = 0 To Labels.Length - 1
			AddCaption(Captions(n), 10, 73 + 26 * n)
			Labels(n).BorderStyle = BorderStyle.FixedSingle
			Labels(n).SetBounds(100, 70 + 26 * n, 100, 22)
			Controls.Add(Labels(n))
		Next
		AddCaption("Zoom %", 10, 290)
		TrackBar1.SetRange(50, 300)
		TrackBar1.TickFrequency = 10
		TrackBar1.LargeChange = 10
		TrackBar1.SetBounds(60, 282, 140, 30)
		Controls.Add(TrackBar1)

		AddCombo(ComboBox_Language, "Language", 220, 10, {"VB", "C#"})
		AddCombo(ComboBox_WarningLevel, "Warning level", 220, 40, {"0", "1", "2", "3", "4"})
		Dim Checks() As CheckBox = {CheckBox_HideHeader, CheckBox_OptionExplicit, CheckBox_OptionStrict, CheckBox_OptionOptimize, CheckBox_AddDebugInfo, CheckBox_UseConsole}
		Captions = {"Hide header", "Option Explicit", "Option Strict", "Optimize", "Add debug info", "Use console"}
		For n As Integer = 0 To Checks.Length - 1
			Checks(n).Text = Captions(n)
			Checks(n).SetBounds(220, 70 + 26 * n, 190, 22)
			Controls.Add(Checks(n))
		Next
	End Sub

	Private Sub AddCaption(ByVal Caption As String, ByVal x As Integer, ByVal y As Integer)
		Controls.Add(New Label With {.Text = Caption, .Location = New Point(x, y), .AutoSize = True})
	End Sub

	Private Sub AddCombo(ByVal combo As ComboBox, ByVal Caption As String, ByVal x As Integer, ByVal y As Integer, ByVal Items() As String)
		AddCaption(Caption, x, y + 3)
		combo.DropDownStyle = ComboBoxStyle.DropDownList
		combo.Items.AddRange(Items)
		combo.SetBounds(x + 90, y, 100, 21)
		Controls.Add(combo)
	End Sub

	' ==============================================================================================================================================
	'   Options
	' ==============================================================================================================================================

	Friend Sub SetDefaultOptions()
		ComboBox_Font.SelectedIndex = 0
		Combo_SetIndex_FromString(ComboBox_TabSize, "4")
		Label_NormalText.BackColor = Color.Black
		Label_QuotedText.BackColor = Color.Brown
		Label_Keywords.BackColor = Color.Blue
		Label_Comments.BackColor = Color.Green
		Label_Errors.BackColor = Color.Red
		Label_Warnings.BackColor = Color.DarkOrange
		Label_TextBack.BackColor = Color.White
		Label_EditorBack.BackColor = Color.Gainsboro
		TrackBar1.Value = 100
		Combo_SetIndex_FromString(ComboBox_Language, "VB")
		Combo_SetIndex_FromString(ComboBox_WarningLevel, "4")
		CheckBox_HideHeader.Checked = False
		CheckBox_OptionExplicit.Checked = True
		CheckBox_OptionStrict.Checked = False
		CheckBox_OptionOptimize.Checked = False
		CheckBox_AddDebugInfo.Checked = True
		CheckBox_UseConsole.Checked = True
	End Sub

	''' <summary>
	''' Font (its size scaled by the zoom), back colours and tab size go to the editor, then the text
	''' is coloured again.
	''' </summary>
	Friend Sub SendAllOptions_ToEditor()
		With Form_Main.RichTextBox_Editor
			.Font = New Font(ComboBox_Font.Text, 10.0F * TrackBar1.Value / 100)
			.BackColor = Label_TextBack.BackColor
			.Parent.BackColor = Label_EditorBack.BackColor
		End With
		Editor_Colorize()
	End Sub

	Private Sub Options_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _
		ComboBox_Font.SelectedIndexChanged, ComboBox_TabSize.SelectedIndexChanged, ComboBox_Language.SelectedIndexChanged,
		ComboBox_WarningLevel.SelectedIndexChanged, TrackBar1.ValueChanged, Label_NormalText.BackColorChanged, Label_QuotedText.BackColorChanged,
		Label_Keywords.BackColorChanged, Label_Comments.BackColorChanged, Label_Errors.BackColorChanged, Label_Warnings.BackColorChanged,
		Label_TextBack.BackColorChanged, Label_EditorBack.BackColorChanged, CheckBox_HideHeader.CheckedChanged, CheckBox_OptionExplicit.CheckedChanged,
		CheckBox_OptionStrict.CheckedChanged, CheckBox_OptionOptimize.CheckedChanged, CheckBox_AddDebugInfo.CheckedChanged, CheckBox_UseConsole.CheckedChanged
		If EventsAreEnabled Then SendAllOptions_ToEditor()
	End Sub

	Private Sub Label_Color_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
		Label_NormalText.Click, Label_QuotedText.Click, Label_Keywords.Click, Label_Comments.Click,
		Label_Errors.Click, Label_Warnings.Click, Label_TextBack.Click, Label_EditorBack.Click
		Dim l As Label = CType(sender, Label)
		Using d As New ColorDialog With {.Color = l.BackColor, .CustomColors = CustomColors, .FullOpen = True}
			If d.ShowDialog(Me) = DialogResult.OK Then l.BackColor = d.Color
			CustomColors = d.CustomColors
		End Using
	End Sub

	' Closing only hides the dialog, so its controls keep the options.
	Private Sub Form_Options_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True : Hide()
	End Sub

End Class
