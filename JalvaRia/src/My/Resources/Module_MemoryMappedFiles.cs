// The slots: 1000 float values that a script shares with other programs. Mono shares a named map
// only inside one process, so the map is backed by a file in the temp folder, which the relay-board
// stand-in (stubs/relayboard.c) maps too.
using System.IO;
using System.IO.MemoryMappedFiles;

static class MemoryMappedFiles
{
  static MemoryMappedViewAccessor Slots;

  public static void MemoryMappedFile_Init()
  {
    string FileName = Path.Combine(Path.GetTempPath(), "JalvaRia_Slots");
    Slots = MemoryMappedFile.CreateFromFile(FileName, FileMode.OpenOrCreate, null, 1000 * 4).CreateViewAccessor();
  }

  public static void WriteSlot(int Slot, float Value)
  {
    Slots.Write(Slot * 4, Value);
  }
}
