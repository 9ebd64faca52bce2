using System;
using System.Drawing;
using System.Collections;
using System.Resources;

[Microsoft.VisualBasic.CompilerServices.StandardModule]
internal static class ReadResXResources
{
  public static void ImageFromResource()
  {
    // FromFileContents parses the string itself as resx text rather than treating it as a file
    // path.
    ResXResourceReader resxReader = ResXResourceReader.FromFileContents(ResStr());

    IDictionaryEnumerator e = resxReader.GetEnumerator();

    foreach (DictionaryEntry res in resxReader)
    {
      // The resource text holds exactly one data entry, so this runs once. A value that is not a
      // Bitmap becomes null through "as" and clears the picture box instead of throwing. With
      // several entries, the last one enumerated would win.
      JalvaRia.Host.GetPictureBox.Image = res.Value as Bitmap;
    }

    // Closing releases the reader after enumeration. The Bitmap already handed to the picture box
    // stays in use after this.
    resxReader.Close();
  }

  /// <summary>
  /// Builds the complete resx document as one string. Its element and attribute names must match
  /// what ResXResourceReader expects, or parsing fails when the reader is enumerated.
  /// </summary>
  public static string ResStr()
  {
    string xml = "";
    xml += "<?xml version=\"1.0\" encoding=\"utf-8\"?>";
    xml += "<root>";
    // The inline schema is the standard resx header block. The reader relies on the data,
    // resheader and assembly elements it declares.
    xml += "<xsd:schema id=\"root\" xmlns=\"\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:msdata=\"urn:schemas-microsoft-com:xml-msdata\">";
    xml += "<xsd:import namespace=\"http://www.w3.org/XML/1998/namespace\" />";
    xml += "<xsd:element name=\"root\" msdata:IsDataSet=\"true\">";
    xml += "\t<xsd:complexType>";
    xml += "\t\t<xsd:choice maxOccurs=\"unbounded\">";
    xml += "\t\t<xsd:element name=\"metadata\">";
    xml += "\t\t\t<xsd:complexType>";
    xml += "\t\t\t<xsd:sequence>";
    xml += "\t\t\t\t<xsd:element name=\"value\" type=\"xsd:string\" minOccurs=\"0\" />";
    xml += "\t\t\t</xsd:sequence>";
    xml += "\t\t\t<xsd:attribute name=\"name\" use=\"required\" type=\"xsd:string\" />";
    xml += "\t\t\t<xsd:attribute name=\"type\" type=\"xsd:string\" />";
    xml += "\t\t\t<xsd:attribute name=\"mimetype\" type=\"xsd:string\" />";
    xml += "\t\t\t<xsd:attribute ref=\"xml:space\" />";
    xml += "\t\t\t</xsd:complexType>";
    xml += "\t\t</xsd:element>";
    xml += "\t\t<xsd:element name=\"assembly\">";
    xml += "\t\t\t<xsd:complexType>";
    xml += "\t\t\t<xsd:attribute name=\"alias\" type=\"xsd:string\" />";
    xml += "\t\t\t<xsd:attribute name=\"name\" type=\"xsd:string\" />";
    xml += "\t\t\t</xsd:complexType>";
    xml += "\t\t</xsd:element>";
    xml += "\t\t<xsd:element name=\"data\">";
    xml += "\t\t\t<xsd:complexType>";
    xml += "\t\t\t<xsd:sequence>";
    xml += "\t\t\t\t<xsd:element name=\"value\" type=\"xsd:string\" minOccurs=\"0\" msdata:Ordinal=\"1\" />";
    xml += "\t\t\t\t<xsd:element name=\"comment\" type=\"xsd:string\" minOccurs=\"0\" msdata:Ordinal=\"2\" />";
    xml += "\t\t\t</xsd:sequence>";
    xml += "\t\t\t<xsd:attribute name=\"name\" type=\"xsd:string\" use=\"required\" msdata:Ordinal=\"1\" />";
    xml += "\t\t\t<xsd:attribute name=\"type\" type=\"xsd:string\" msdata:Ordinal=\"3\" />";
    xml += "\t\t\t<xsd:attribute name=\"mimetype\" type=\"xsd:string\" msdata:Ordinal=\"4\" />";
    xml += "\t\t\t<xsd:attribute ref=\"xml:space\" />";
    xml += "\t\t\t</xsd:complexType>";
    xml += "\t\t</xsd:element>";
    xml += "\t\t<xsd:element name=\"resheader\">";
    xml += "\t\t\t<xsd:complexType>";
    xml += "\t\t\t<xsd:sequence>";
    xml += "\t\t\t\t<xsd:element name=\"value\" type=\"xsd:string\" minOccurs=\"0\" msdata:Ordinal=\"1\" />";
    xml += "\t\t\t</xsd:sequence>";
    xml += "\t\t\t<xsd:attribute name=\"name\" type=\"xsd:string\" use=\"required\" />";
    xml += "\t\t\t</xsd:complexType>";
    xml += "\t\t</xsd:element>";
    xml += "\t\t</xsd:choice>";
    xml += "\t</xsd:complexType>";
    xml += "\t</xsd:element>";
    xml += "</xsd:schema>";
    // The resmimetype, reader and writer headers identify this text as a resx file the reader can
    // consume. Changing them can make the reader reject the whole document.
    xml += "<resheader name=\"resmimetype\">";
    xml += "<value>text/microsoft-resx</value>";
    xml += "</resheader>";
    xml += "<resheader name=\"version\">";
    xml += "<value>2.0</value>";
    xml += "</resheader>";
    xml += "<resheader name=\"reader\">";
    xml += "<value>System.Resources.ResXResourceReader, System.Windows.Forms, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value>";
    xml += "</resheader>";
    xml += "<resheader name=\"writer\">";
    xml += "<value>System.Resources.ResXResourceWriter, System.Windows.Forms, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value>";
    xml += "</resheader>";
    // This alias lets the short "System.Drawing" in the data entry's type attribute resolve to the
    // full assembly name.
    xml += "<assembly alias=\"System.Drawing\" name=\"System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a\" />";
    // This mimetype makes the reader decode the value from base64 into bytes and convert them into
    // the named Bitmap type. Without it, the value would come back as a plain string and the "as
    // Bitmap" cast would yield null.
    xml += "<data name=\"PictureBox1.BackgroundImage\" type=\"System.Drawing.Bitmap, System.Drawing\" mimetype=\"application/x-microsoft.net.object.bytearray.base64\">";
    xml += "<value>";
    // The base64 value must stay unbroken. The pieces are joined with "+" and must not gain
    // whitespace or line breaks beyond what base64 decoding tolerates.
    xml += "iVBORw0KGgoAAAANSUhEUgAAAcYAAADXCAIAAAAP/Wb0AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8" +
           "YQUAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAAlwSFlzAAAOwQAA" +
           "DsEBuJFr7QAAFQdJREFUeF7tnb+rXNUWx+/cROMvjIUQhYeVIlgIFiISCNgqGNKJaWzE1kYF5ZV2IkQt" +
           "LbS1k/wPWkpIKcRCjYUSIUSCCPHt3PPevHHuzFnfc/baZ699zme4hImus/fan7X2Z/aZe3Nn9ffffx/w" +
           "gAAEIAABFwJJqTwgAAEIQMCFwIHLKAwCAQhAAAJ3b/qhAAEIQAACXgRQqhdJxoEABCDAKZUegAAEIOBH" +
           "gFOqH0tGggAEFk8ApS6+BQAAAQj4EUCpfiwZCQIQWDwBlLr4FgAABCDgRwCl+rFkJAhAYPEEUOriWwAA" +
           "EICAHwGU6seSkSAAgcUTQKmLbwEAQAACfgRQqh9LRoIABBZPAKUuvgUAAAEI+BFAqX4sGQkCEFg8AZS6" +
           "+BYAAAQg4EcApfqxZCQIQGDxBFDq4lsAABCAgB8BlOrHkpEgAIHFE0Cpi28BAEAAAn4EUKofS0aCAAQW" +
           "TwClLr4FAAABCPgRQKl+LBmpl8Bff/1169atzZA7d+7cvHkz/Qk5CMyGAEqdTSlDL+Snn3564YUXzp49" +
           "e+PGjXWi33333ZNPPnn+/Pnbt2+Hzp7kICATQKkyKgIzCPz2229nzpy59957r169ms6q6XCaDq0ff/zx" +
           "wcFB8iwH1Qy0XBqLAEqNVQ89m9VBS7VL59Bnn312tVp98cUX586dS3q9dOnShQsXklLff/99fdURItsi" +
           "H4HYonJoaVsuqjDmYg+bUmpazsWLF5NAX3vttQcffDC59emnn37iiScODw8vX75sLjZUAEoNVY5oyaDU" +
           "aBVR82lOqZ999llS6uOPP37ixIn0JP2ZHg8//PD169fVNceIQ6kx6hA0C5QatDBmWs0p9Ztvvjl58mSS" +
           "6ebjmWeeae57UyjVbM4lB6DUVqt/XKmdqsKu59q1aw899FCX5OnTp7snr7/+etiE9/FEqWFLFiGxuDsw" +
           "Ap3IOayVmnZ+2uTpXjr9l8hH1/SN/qeeeiple//997/99tvdjf/nn38eFvIa6ZZbUWrYkkVIDKVGqMKY" +
           "HJI9095Of6adv/nViTXI15Z9vv766zfffPOTTz5JP6b67rvvfvDBB7/++mu3+CAJb6axE2z3AjamYFyz" +
           "DAI0R6t13jyldiLoTlWtride3p1Su5euTY2i1Hi1CpQROzBQMQalsvO9VHb7IIb9wau7It2xQYDsCHl+" +
           "Q6HUVmvKgbRW5VBqLfJNzItSmyjTjiRRaq3KodRa5JuYF6U2USaUGqhMKDVQMeKlglLj1UTLiFOqxsk/" +
           "CqX6M53RiCi11WKi1FqVQ6m1yDcxL0ptokzc+AcqE0oNVIx4qaDUeDXRMuKUqnHyj0Kp/kxnNCJKbbWY" +
           "KLVW5VBqLfJNzItSmygTN/6ByoRSAxUjXiooNV5NtIw4pWqc/KNQqj/TGY2IUlstJkqtVTmUWot8E/Oi" +
           "1CbKxI1/oDKh1EDFiJcKSo1XEy0jTqkaJ/8olOrPdEYjotRWi4lSa1UOpdYi38S8KLWJMnHjH6hMKDVQ" +
           "MeKlglLj1UTLiFOqxsk/CqX6M53RiCi11WKi1FqVQ6m1yDcxL0ptokzc+AcqE0oNVIx4qaDUeDXRMuKU" +
           "qnHyj0Kp/kxnNCJKbbWYKLVW5VBqLfJNzItSmyjTHG78//jjj6tXr145ely/fv3OnTuNokepjRZumrRR" +
           "6jSc/Wdp7pT6zjvvnDp16p6jx+nTpy9evPj777/7cyk/Ikotz7jhGVBqq8VrTqnnz59frVYPPPDAI488" +
           "kp6kz3N++eWX//zzz+YKgFKbK9mUCaPUKWl7ztWiUpNGX3nllWvXrn344YfJqum4+u2333pCmWQslDoJ" +
           "5lYnQamtVq5RpaazaiKe3ks9c+ZMMuxHH33UXAFQanMlmzJhlDolbc+5mlZqut9//vnnk1LTcdUTyiRj" +
           "oRSJMLc6CUpttXJNK/X7779P76geHh5evny5uQKg1OZKNmXCKHVK2p5zNarUF1988dKlS2fPnk1H1Mce" +
           "KaDUmDw0eNzSh+9Zgd4Wm8sGbDTLn4fBMsu5RYgjKapWYmHDj3yA3SPXKXbAtL5D5Yw8VHvfpb0G5tcv" +
           "gBlcBRA7mBkEhZ2M2q6b3PfdmMOdeMTBgM/6Lkuf4Kk20IJd/9pfWvPbB9yjyvZ1d5h7e77ELtf8PbX8W0" +
           "M7wAAAAASUVORK5CYII=" +
           "</value>";
    // The closing data and root tags must follow the value, or the XML is malformed and the reader
    // throws.
    xml += "</data>";
    xml += "</root>";

    return xml;
  }
}
