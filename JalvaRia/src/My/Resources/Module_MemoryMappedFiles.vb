' The slots: 1000 Single values that a script shares with other programs. Mono shares a named map
' only inside one process, so the map is backed by a file in the temp folder, which the relay-board
' stand-in (stubs/relayboard.c) maps too.
Imports System.IO
Imports System.IO.MemoryMappedFiles

Module MemoryMappedFiles

	Private Slots As MemoryMappedViewAccessor

	Sub MemoryMappedFile_Init()
		Dim FileName As String = Path.Combine(Path.GetTempPath(), "JalvaRia_Slots")
		Slots = MemoryMappedFile.CreateFromFile(FileName, FileMode.OpenOrCreate, Nothing, 1000 * 4).CreateViewAccessor()
	End Sub

	Sub WriteSlot(ByVal Slot As Integer, ByVal Value As Single)
		Slots.Write(Slot * 4, Value)
	End Sub

End Module
