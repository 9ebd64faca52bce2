Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Emit
Imports Microsoft.CodeAnalysis.Text
Imports Microsoft.CodeAnalysis.CSharp
Imports Microsoft.CodeAnalysis.VisualBasic
Module Module_Compiler

	' The same global imports as App.vbproj, where the relay driver script builds as a program.
	Private ReadOnly GlobalImports_VB() As String = {"Microsoft.VisualBasic", "System"}

	' ==============================================================================================================================================
	'   Compile and Run
	' ==============================================================================================================================================

	''' <summary>
	''' Compiles the editor's text with the other files of its language under its folder and the
	''' MemoryMappedFiles module, lists the errors and warnings, and on success runs the script's
	''' Main on this thread.
	''' </summary>
	Friend Sub CompileAndRun()
		Dim o As Form_Options = Form_Options
		Dim IsVB As Boolean = o.ComboBox_Language.Text = "VB"
		Dim Ext As String = If(IsVB, ".vb", ".cs")
		Form_Main.RichTextBox_Output.Clear()
		If Not o.CheckBox_HideHeader.Checked Then
			Output_Write(Path.GetFileName(Editor_FileName) & "  -  " & o.ComboBox_Language.Text &
						 "  -  Explicit " & OnOff(o.CheckBox_OptionExplicit) & ", Strict " & OnOff(o.CheckBox_OptionStrict) &
						 ", Optimize " & OnOff(o.CheckBox_OptionOptimize) & ", Debug " & OnOff(o.CheckBox_AddDebugInfo) &
						 ", Warning level " & o.ComboBox_WarningLevel.Text, o.Label_NormalText.BackColor)
		End If

		' The editor's text stands for its file; bin and obj folders hold build output, not script.
		Dim Sources As New Dictionary(Of String, String)
		Dim FullName As String = ""
		If Editor_FileName <> "" Then
			FullName = Path.GetFullPath(Editor_FileName)
			Dim Folder As String = Path.GetDirectoryName(FullName)
			For Each f As String In Directory.GetFiles(Folder, "*" & Ext, SearchOption.AllDirectories)
				Dim Dirs() As String = f.Substring(Folder.Length).Split(Path.DirectorySeparatorChar)
				If Not Dirs.Contains("bin") AndAlso Not Dirs.Contains("obj") Then Sources(f) = File.ReadAllText(f)
			Next
		End If
		Sources(FullName) = Form_Main.RichTextBox_Editor.Text
		Sources("Module_MemoryMappedFiles" & Ext) = If(IsVB, My.Resources.Module_MemoryMappedFiles_VB, My.Resources.Module_MemoryMappedFiles_CS)

		Dim Refs As New List(Of MetadataReference)
		For Each t As Type In {GetType(Object), GetType(Uri), GetType(Enumerable), GetType(Bitmap), GetType(Form), GetType(Constants), GetType(Host)}
			Refs.Add(MetadataReference.CreateFromFile(t.Assembly.Location))
		Next

		Dim Level As OptimizationLevel = If(o.CheckBox_OptionOptimize.Checked, OptimizationLevel.Release, OptimizationLevel.Debug)
		Dim ScriptName As String = "Script_" & Now.Ticks
		Dim Comp As Compilation
		If IsVB Then
			Dim Options As New VisualBasicCompilationOptions(OutputKind.WindowsApplication,
				globalImports:=GlobalImports_VB.Select(Function(s) GlobalImport.Parse(s)), rootNamespace:="",
				optionStrict:=If(o.CheckBox_OptionStrict.Checked, OptionStrict.On, OptionStrict.Off),
				optionExplicit:=o.CheckBox_OptionExplicit.Checked, optimizationLevel:=Level)
			Comp = VisualBasicCompilation.Create(ScriptName, Sources.Select(Function(s) VisualBasicSyntaxTree.ParseText(SourceText.From(s.Value, Encoding.UTF8), path:=s.Key)), Refs, Options)
		Else
			Dim Options As New CSharpCompilationOptions(OutputKind.WindowsApplication, optimizationLevel:=Level)
			Comp = CSharpCompilation.Create(ScriptName, Sources.Select(Function(s) CSharpSyntaxTree.ParseText(SourceText.From(s.Value, Encoding.UTF8), path:=s.Key)), Refs, Options)
		End If

		Dim pe As New MemoryStream
		Dim pdb As MemoryStream = If(o.CheckBox_AddDebugInfo.Checked, New MemoryStream, Nothing)
		Dim Result As EmitResult = Comp.Emit(pe, pdb, options:=New EmitOptions(debugInformationFormat:=DebugInformationFormat.PortablePdb))

		' Warnings have levels 1 to 4, so level 0 shows none.
		For Each d As Diagnostic In Result.Diagnostics
			Dim Span As FileLinePositionSpan = d.Location.GetLineSpan
			Dim Line As String = Path.GetFileName(Span.Path) & "(" & (Span.StartLinePosition.Line + 1) & "): " & d.Id & " " & d.GetMessage()
			If d.Severity = DiagnosticSeverity.Error Then
				Output_Write(Line, o.Label_Errors.BackColor)
			ElseIf d.Severity = DiagnosticSeverity.Warning AndAlso d.WarningLevel <= Val_Int(o.ComboBox_WarningLevel.Text) Then
				Output_Write(Line, o.Label_Warnings.BackColor)
			End If
		Next
		If Not Result.Success Then Exit Sub

		Dim asm As Assembly = If(pdb Is Nothing, Assembly.Load(pe.ToArray), Assembly.Load(pe.ToArray, pdb.ToArray))
		Dim Main As MethodInfo = asm.EntryPoint
		Dim OldOut As TextWriter = Console.Out
		If o.CheckBox_UseConsole.Checked Then Console.SetOut(New OutputWriter)
		Try
			Main.Invoke(Nothing, If(Main.GetParameters.Length = 0, Nothing, New Object() {New String() {}}))
		Catch ex As TargetInvocationException
			Output_Write(ex.InnerException.Message & vbLf & ex.InnerException.StackTrace, o.Label_Errors.BackColor)
		Finally
			Console.SetOut(OldOut)
		End Try
	End Sub

	Private Function OnOff(ByVal c As CheckBox) As String
		If c.Checked Then Return "On" Else Return "Off"
	End Function

	' ==============================================================================================================================================
	'   Output pane
	' ==============================================================================================================================================

	Private Sub Output_Write(ByVal s As String, ByVal col As Color)
		With Form_Main.RichTextBox_Output
			Dim Start As Integer = .TextLength
			.AppendText(s & vbLf)
			.Select(Start, s.Length)
			.SelectionColor = col
			.Select(.TextLength, 0)
		End With
	End Sub

	''' <summary>
	''' The script's Console output, appended to the output pane while the script runs.
	''' </summary>
	Private Class OutputWriter
		Inherits TextWriter

		Private ReadOnly Pane As RichTextBox = Form_Main.RichTextBox_Output

		Public Overrides ReadOnly Property Encoding As Encoding
			Get
				Return Encoding.UTF8
			End Get
		End Property

		Public Overrides Sub Write(ByVal value As Char)
			Pane.AppendText(value)
		End Sub
	End Class

End Module
