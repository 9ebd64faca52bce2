' Saves the main form's geometry, the editor and compiler options and the color dialog's custom
' colors to a text file named after the assembly in the startup folder, and reads them back later.
' SaveUserOptions reads the values from Form_Main, Form_Options and CustomColors and writes each
' as a padded "Name= value" line through TabString. LoadUserOptions first applies defaults, then
' splits each line with ExtractParamName and routes the value through clamping or conversion
' helpers back into the controls. EventsAreEnabled is a shared flag that stays False while
' controls are filled from code. InitPlatformData should run first, because
' PlatformAdjustedFileName depends on the flag it sets.
Option Explicit On
Option Strict On
Option Infer Off
Imports System.IO
Imports System.Reflection
Module Module_SaveLoad


	''' <summary>
	''' Win32 color integers for the color dialog; LoadUserOptions rebuilds the array one
	''' "CustomColor" line at a time, and SaveUserOptions writes one line per element.
	''' </summary>
	Friend CustomColors() As Integer
	''' <summary>
	''' Shared flag, False while settings are pushed into controls from code and True otherwise;
	''' LoadUserOptions sets it True only at its end.
	''' </summary>
	Friend EventsAreEnabled As Boolean

	' ==============================================================================================================================================
	'   OS and .NET versions
	' ==============================================================================================================================================

	' To know the Operating System
	Friend OperatingSystemIsWindows, OperatingSystemIs_XP_or_Vista As Boolean

	''' <summary>
	''' Sets the platform flags once; until it runs both stay False, so a Windows path with a drive
	''' colon would be treated as non-Windows.
	''' </summary>
	Friend Sub InitPlatformData()
		Select Case Environment.OSVersion.Platform
			' Windows platforms set the flag; all other platforms clear it.
			Case PlatformID.Win32NT, PlatformID.Win32S, PlatformID.Win32Windows, PlatformID.WinCE : OperatingSystemIsWindows = True
			Case Else : OperatingSystemIsWindows = False
		End Select
		' Any Windows version with major number 6 or lower sets the flag; nothing here ever clears
		' it.
		If OperatingSystemIsWindows AndAlso Environment.OSVersion.Version.Major <= 6 Then OperatingSystemIs_XP_or_Vista = True
	End Sub

	''' <summary>
	''' On Windows only the slashes are turned around. Elsewhere a name holding a colon is treated
	''' as a drive path and replaced by DefaultName before the separators become "/". Example on
	''' Linux: "\app\x.txt" gives "/app/x.txt", while "C:\x.txt" gives DefaultName ("" when
	''' omitted).
	''' </summary>
	Friend Function PlatformAdjustedFileName(ByVal FileName As String, Optional ByVal DefaultName As String = "") As String
		If OperatingSystemIsWindows Then
			FileName = Replace(FileName, "/", "\")
			Return FileName
		Else
			If FileName.Contains(":") Then FileName = DefaultName
			FileName = Replace(FileName, "\", "/")
			Return FileName
		End If
	End Function


	Friend Sub LimitFormPosition(ByVal f As Form)
		' A maximized or minimized form is left alone, because its Bounds are managed by the
		' window state.
		If f.WindowState <> FormWindowState.Normal Then Exit Sub
		GetMaxScreenBounds()
		EnsureFormVisible(f)
	End Sub

	''' <summary>
	''' Union of all screens' working areas; it is never reset, so across calls it can only grow.
	''' </summary>
	Private SB As Rectangle
	Private Sub GetMaxScreenBounds()
		For Each s As Screen In Screen.AllScreens
			SB = Rectangle.Union(SB, s.WorkingArea)
		Next
	End Sub

	''' <summary>
	''' Caps the size to the screen union, with a minimum of 32 by 24, then moves the form so part
	''' of it stays on screen. At least 50 px lie left of the union's right edge, and at least 100
	''' px of the form's width stay inside its left edge. Example with SB at 0,0,1920,1040 and Width
	''' 800: Left 3000 becomes 1870, and Left -2000 becomes 100 - 800 = -700.
	''' </summary>
	Private Sub EnsureFormVisible(ByVal frm As Form)
		With frm
			.Width = Math.Min(.Width, SB.Width)
			.Height = Math.Min(.Height, SB.Height)
			.Width = Math.Max(.Width, 32)
			.Height = Math.Max(.Height, 24)
			.Left = Math.Min(.Left, SB.Right - 50)
			.Top = Math.Min(.Top, SB.Bottom - 100)
			.Left = Math.Max(.Left, SB.Left + 100 - .Width)
			.Top = Math.Max(.Top, SB.Top - 10)
		End With
	End Sub

	Friend Function GetFormRectangle(ByVal frm As Form) As Rectangle
		Dim R As Rectangle
		' When the form is not in the normal state, RestoreBounds supplies the normal-state size,
		' so a maximized form still saves the size it returns to.
		If frm.WindowState = FormWindowState.Normal Then
			R = frm.Bounds
		Else
			R = frm.RestoreBounds
		End If
		Return R
	End Function

	' ==============================================================================================================================================
	'   Save and Load strings, values etc...
	' ==============================================================================================================================================

	Public Function FloatToStr(ByVal n As Double) As String
		' Str always uses a period and puts a leading space before non-negative numbers, which
		' Trim removes. Str writes 0.25 as " .25", so the result becomes "0.25".
		Dim S As String = Trim$(Str(n))
		If Left$(S, 1) = "." Then S = "0" & S
		Return S
	End Function
	Public Function FloatToStr_3(ByVal n As Double) As String ' For 3 true decimal numbers
		' Format follows the current culture, so a comma decimal separator is turned into a
		' period. Example: 1.5 in such a culture gives "1,500", which becomes "1.500".
		Dim S As String = Format(n, "0.000")
		S = Replace(S, ",", ".")
		Return S
	End Function

	Public Function BoolToStr(ByVal b As Boolean) As String
		If b Then Return "1" Else Return "0"
	End Function
	Public Function ExtractBoolean(ByRef s As String) As Boolean
		' Any text that Val reads as a nonzero number is True, so "1", "2" and "-1" are all True,
		' while "", "0" and non-numeric text are False.
		Return Val(s) <> 0
	End Function

	Public Function ExtractInteger(ByRef s As String, ByVal min As Integer, ByVal max As Integer) As Integer
		' Val stops at the first character it cannot read, so "120px" gives 120. Val_Int raises an
		' error for values beyond the Integer range before the clamp is reached.
		Dim n As Integer = Val_Int(s)
		If n < min Then n = min
		If n > max Then n = max
		Return n
	End Function
	Public Function ExtractDouble(ByRef s As String, ByVal min As Double, ByVal max As Double) As Double
		Dim n As Double = Val(s)
		If n < min Then n = min
		If n > max Then n = max
		Return n
	End Function
	Public Function ExtractSingle(ByRef s As String, ByVal min As Single, ByVal max As Single) As Single
		Dim n As Single = CSng(Val(s))
		If n < min Then n = min
		If n > max Then n = max
		Return n
	End Function

	''' <summary>
	''' Pads with spaces so every value starts at the same column for names up to 22 characters.
	''' Example: "Top" (3 chars) gets 19 spaces after "=". Integer arguments widen to this Double
	''' overload. NaN, the default, returns the bare name. ToString uses the current culture.
	''' </summary>
	Private Function TabString(ByVal Name As String, Optional ByVal Value As Double = Double.NaN, Optional ByVal fmt As String = "") As String
		Dim n As Integer = Math.Max(0, 22 - Name.Length)
		If Double.IsNaN(Value) Then
			Return Name
		Else
			Return Name & "=" & StrDup(n, " ") & Value.ToString(fmt)
		End If
	End Function
	''' <summary>
	''' Writes "True" or "False", which CBool in LoadUserOptions reads back.
	''' </summary>
	Private Function TabString(ByVal Name As String, ByVal Value As Boolean) As String
		Dim n As Integer = Math.Max(0, 22 - Name.Length)
		Return Name & "=" & StrDup(n, " ") & Value.ToString
	End Function
	Private Function TabString(ByVal Name As String, ByVal Value As String) As String
		Dim n As Integer = Math.Max(0, 22 - Name.Length)
		Return Name & "=" & StrDup(n, " ") & Value
	End Function

	Friend Function Val_Single(ByVal l As String) As Single
		' Val only accepts a period as the decimal separator, so commas are replaced first.
		' Example: "2,5" gives 2.5 instead of 2.
		Return CSng(Val(l.Replace(",", ".")))
	End Function
	Friend Function Val_Double(ByVal l As String) As Double
		Return Val(l.Replace(",", "."))
	End Function
	Friend Function Val_Int(ByVal l As String) As Integer
		Return CInt(Val(l))
	End Function
	''' <summary>
	''' Returns the trimmed text before the first "=" and leaves the trimmed rest in s. Example:
	''' "Top=   120" returns "Top" and leaves s as "120". A line without "=", such as a section
	''' header, becomes the whole name, and s is emptied.
	''' </summary>
	Friend Function ExtractParamName(ByRef s As String) As String
		Dim i As Integer = InStr(s, "=")
		If i > 0 Then
			ExtractParamName = Trim$(Left$(s, i - 1))
			s = Trim$(Mid$(s, i + 1))
		Else
			ExtractParamName = Trim$(s)
			s = ""
		End If
	End Function


	Friend Function AssemblyName() As String
		Return Assembly.GetExecutingAssembly.GetName().Name
	End Function

	' ==============================================================================================================================================
	'   Color
	' ==============================================================================================================================================

	Private Function Color_ToHtmlString(ByVal col As Color) As String
		Return System.Drawing.ColorTranslator.ToHtml(col)
	End Function
	Private Function Color_FromHtmlString(ByVal HtmlColorString As String) As Color
		' If FromHtml raises an error, the Return is skipped and the function yields the default
		' Color value.
		On Error Resume Next
		Return System.Drawing.ColorTranslator.FromHtml(HtmlColorString)
	End Function

	Private Function Color_IntToHtmlString(ByVal Win32Col As Integer) As String
		' Win32 colors are 0x00BBGGRR integers; ColorTranslator converts them to and from the HTML
		' form stored in the file.
		Dim col As System.Drawing.Color = System.Drawing.ColorTranslator.FromWin32(Win32Col)
		Return System.Drawing.ColorTranslator.ToHtml(col)
	End Function
	Private Function Color_IntFromHtmlString(ByVal HtmlColorString As String) As Integer
		' On a parse error the function returns 0, the default Integer.
		On Error Resume Next
		Dim col As System.Drawing.Color = System.Drawing.ColorTranslator.FromHtml(HtmlColorString)
		Return System.Drawing.ColorTranslator.ToWin32(col)
	End Function

	' ==============================================================================================================================================
	'   General File Managing functions
	' ==============================================================================================================================================

	Public Sub File_KillFile(ByRef FileName As String)
		On Error Resume Next
		If My.Computer.FileSystem.FileExists(FileName) = False Then Exit Sub
		' Attributes are reset to normal first so a read-only file can also be deleted; any error
		' is ignored.
		SetAttr(FileName, vbNormal)
		Kill(FileName)
	End Sub

	' ==============================================================================================================================================
	'   Combo
	' ==============================================================================================================================================

	Friend Sub Combo_SetIndex_FromString(ByVal combo As ComboBox, ByVal str As String)
		' The previous flag value is restored at the end, so a call made during LoadUserOptions
		' leaves the flag False.
		Dim OldEventsAreEnabled As Boolean = EventsAreEnabled : EventsAreEnabled = False
		If str = Nothing Then str = ""
		With combo
			For n As Integer = 0 To .Items.Count - 1
				' The first item whose text matches exactly is selected. When nothing matches, the
				' current selection stays.
				If .Items.Item(n).ToString = str Then .SelectedIndex = n : Exit For
			Next
		End With
		EventsAreEnabled = OldEventsAreEnabled
	End Sub

	' ==============================================================================================================================================
	'   User Options (Editor, Compiler, ColorDialog)
	' ==============================================================================================================================================

	Friend Sub SaveUserOptions()
		Dim FileName As String = PlatformAdjustedFileName(Application.StartupPath & "\" & Module_SaveLoad.AssemblyName() & "_UserOptions.txt")
		Dim Lw As StreamWriter = Nothing
		Try
			' CreateText overwrites any existing file.
			Lw = File.CreateText(FileName)
			Lw.WriteLine(" Form main")
			Lw.WriteLine("======================================================================")
			Dim Rect As Rectangle = Module_SaveLoad.GetFormRectangle(Form_Main)
			Lw.WriteLine(TabString("Top", Rect.Top))
			Lw.WriteLine(TabString("Left", Rect.Left))
			Lw.WriteLine(TabString("Width", Rect.Width))
			Lw.WriteLine(TabString("Height", Rect.Height))
			Lw.WriteLine(TabString("Split1", Form_Main.SplitContainer1.SplitterDistance))
			Lw.WriteLine(TabString("Split2", Form_Main.SplitContainer2.SplitterDistance))
			Lw.WriteLine("")
			Lw.WriteLine(" Editor options")
			Lw.WriteLine("======================================================================")
			Lw.WriteLine(TabString("Font", Form_Options.ComboBox_Font.Text))
			Lw.WriteLine(TabString("TabSize", Form_Options.ComboBox_TabSize.Text))
			Lw.WriteLine(TabString("Color_NormalText", Color_ToHtmlString(Form_Options.Label_NormalText.BackColor)))
			Lw.WriteLine(TabString("Color_QuotedText", Color_ToHtmlString(Form_Options.Label_QuotedText.BackColor)))
			Lw.WriteLine(TabString("Color_Keywords", Color_ToHtmlString(Form_Options.Label_Keywords.BackColor)))
			Lw.WriteLine(TabString("Color_Comments", Color_ToHtmlString(Form_Options.Label_Comments.BackColor)))
			Lw.WriteLine(TabString("Color_Errors", Color_ToHtmlString(Form_Options.Label_Errors.BackColor)))
			Lw.WriteLine(TabString("Color_Warnings", Color_ToHtmlString(Form_Options.Label_Warnings.BackColor)))
			Lw.WriteLine(TabString("Color_TextBack", Color_ToHtmlString(Form_Options.Label_TextBack.BackColor)))
			Lw.WriteLine(TabString("Color_EditorBack", Color_ToHtmlString(Form_Options.Label_EditorBack.BackColor)))
			Lw.WriteLine(TabString("Zoom", Form_Options.TrackBar1.Value))
			Lw.WriteLine(TabString("FileName", Module_Editor.Editor_FileName))
			Lw.WriteLine("")
			Lw.WriteLine(" Compiler options")
			Lw.WriteLine("======================================================================")
			Lw.WriteLine(TabString("Language", Form_Options.ComboBox_Language.Text))
			Lw.WriteLine(TabString("WarningLevel", Form_Options.ComboBox_WarningLevel.Text))
			Lw.WriteLine(TabString("OptionHideHeader", Form_Options.CheckBox_HideHeader.Checked))
			Lw.WriteLine(TabString("OptionExplicit", Form_Options.CheckBox_OptionExplicit.Checked))
			Lw.WriteLine(TabString("OptionStrict", Form_Options.CheckBox_OptionStrict.Checked))
			Lw.WriteLine(TabString("OptionOptimize", Form_Options.CheckBox_OptionOptimize.Checked))
			Lw.WriteLine(TabString("AddDebugInfo", Form_Options.CheckBox_AddDebugInfo.Checked))
			Lw.WriteLine(TabString("UseConsole", Form_Options.CheckBox_UseConsole.Checked))
			Lw.WriteLine("")
			Lw.WriteLine(" Color dialog - custom colors")
			Lw.WriteLine("======================================================================")
			For n As Integer = 0 To CustomColors.Count - 1
				Lw.WriteLine(TabString("CustomColor", Color_IntToHtmlString(CustomColors(n))))
			Next
			Lw.WriteLine("")
			Lw.Close()
		Catch
		End Try
		' Closes the writer when an exception skipped the Close inside the Try. If the file could
		' not be created, Lw is Nothing and the error is swallowed here.
		Try : Lw.Close() : Catch : End Try
	End Sub

	Friend Sub LoadUserOptions()
		EventsAreEnabled = False
		' Defaults are applied first, so any key missing from the file keeps its default value.
		Form_Options.SetDefaultOptions()
		' From here on, a line that fails to convert or apply is skipped and reading continues
		' with the next line.
		On Error Resume Next
		' Starts from an empty array so each "CustomColor" line appends one element.
		ReDim CustomColors(-1)
		Dim FileName As String = PlatformAdjustedFileName(Application.StartupPath & "\" & Module_SaveLoad.AssemblyName() & "_UserOptions.txt")
		If My.Computer.FileSystem.FileExists(FileName) Then
			Dim line As String
			Dim Lr As StreamReader = File.OpenText(FileName)
			Do Until Lr.EndOfStream
				line = Lr.ReadLine
				Select Case ExtractParamName(line)
					' Coordinates are clamped to 0..10000, so a negative position saved from a
					' screen left of or above the origin comes back as 0.
					Case "Top" : Form_Main.Top = ExtractInteger(line, 0, 10000)
					Case "Left" : Form_Main.Left = ExtractInteger(line, 0, 10000)
					Case "Width" : Form_Main.Width = ExtractInteger(line, 0, 10000)
					Case "Height" : Form_Main.Height = ExtractInteger(line, 0, 10000)
					Case "Split1" : Form_Main.SplitContainer1.SplitterDistance = ExtractInteger(line, 0, 10000)
					Case "Split2" : Form_Main.SplitContainer2.SplitterDistance = ExtractInteger(line, 0, 10000)

					Case "Font" : Combo_SetIndex_FromString(Form_Options.ComboBox_Font, line)
					Case "TabSize" : Combo_SetIndex_FromString(Form_Options.ComboBox_TabSize, line)
					Case "Color_NormalText" : Form_Options.Label_NormalText.BackColor = Color_FromHtmlString(line)
					Case "Color_QuotedText" : Form_Options.Label_QuotedText.BackColor = Color_FromHtmlString(line)
					Case "Color_Keywords" : Form_Options.Label_Keywords.BackColor = Color_FromHtmlString(line)
					Case "Color_Comments" : Form_Options.Label_Comments.BackColor = Color_FromHtmlString(line)
					Case "Color_Errors" : Form_Options.Label_Errors.BackColor = Color_FromHtmlString(line)
					Case "Color_Warnings" : Form_Options.Label_Warnings.BackColor = Color_FromHtmlString(line)
					Case "Color_TextBack" : Form_Options.Label_TextBack.BackColor = Color_FromHtmlString(line)
					Case "Color_EditorBack" : Form_Options.Label_EditorBack.BackColor = Color_FromHtmlString(line)
					' Zoom is not clamped; if the TrackBar rejects a value outside its range, the
					' line is skipped.
					Case "Zoom" : Form_Options.TrackBar1.Value = Val_Int(line)
					Case "FileName" : Module_Editor.Editor_FileName = line

					Case "Language" : Combo_SetIndex_FromString(Form_Options.ComboBox_Language, line)
					Case "WarningLevel" : Combo_SetIndex_FromString(Form_Options.ComboBox_WarningLevel, line)
					' CBool accepts the "True" and "False" text written by the Boolean TabString
					' overload; other text errors and the line is skipped.
					Case "OptionHideHeader" : Form_Options.CheckBox_HideHeader.Checked = CBool(line)
					Case "OptionExplicit" : Form_Options.CheckBox_OptionExplicit.Checked = CBool(line)
					Case "OptionStrict" : Form_Options.CheckBox_OptionStrict.Checked = CBool(line)
					Case "OptionOptimize" : Form_Options.CheckBox_OptionOptimize.Checked = CBool(line)
					Case "AddDebugInfo" : Form_Options.CheckBox_AddDebugInfo.Checked = CBool(line)
					Case "UseConsole" : Form_Options.CheckBox_UseConsole.Checked = CBool(line)

					Case "CustomColor"
						' Grows the array by one and stores the color at the new last index.
						Dim i As Integer = CustomColors.Count
						ReDim Preserve CustomColors(i)
						CustomColors(i) = Color_IntFromHtmlString(line)
				End Select
			Loop
			Lr.Close()
		End If
		' Runs after all geometry lines are applied, so a form saved on a now-missing screen is
		' pulled back into view.
		LimitFormPosition(Form_Main)
		Form_Options.SendAllOptions_ToEditor()
		EventsAreEnabled = True
	End Sub


End Module
