/*
 * Starts the program by loading the inline resource image into the host's picture box.
 */
using System;
using System.Resources;

public class Script
{
  public Script ()
  {
  }
  
  [STAThread]
  public static void Main(String[] s)
  {
    ReadResXResources.ImageFromResource();
  }
}
