/*
 * Builds a complete ResX document as a string in ResStr, then ImageFromResource parses that string
 * and hands the decoded picture to the picture box exposed by JalvaRia.Host.GetPictureBox. The
 * string carries the standard ResX schema, four resheader entries, one assembly alias and a single
 * data entry whose base64 value is typed as System.Drawing.Bitmap. ResStr keeps no state and
 * returns the same text on every call. ImageFromResource needs the host's picture box to exist
 * before it runs.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Resources;

[Microsoft.VisualBasic.CompilerServices.StandardModule]
internal static class ReadResXResources
{
  /// <summary>
  /// Reads every resource entry from the generated ResX text and assigns each value, cast to
  /// Bitmap, to the picture box image. With the single data entry in ResStr, this sets one image.
  /// </summary>
  public static void ImageFromResource()
  {
    // FromFileContents takes the ResX text itself rather than a path, so nothing is read from
    // disk.
    ResXResourceReader resxReader = ResXResourceReader.FromFileContents(ResStr());

    // Each DictionaryEntry is keyed by the data element's name attribute, and its value is already
    // converted to the declared type.
    foreach (DictionaryEntry res in resxReader)
    {
      // The as cast gives null for any value that is not a Bitmap, which clears the image. Because
      // each entry overwrites the one before, the last entry wins if more are added.
      JalvaRia.Host.GetPictureBox.Image = res.Value as Bitmap;
    }

    // Releases the reader once all entries have been consumed.
    resxReader.Close();
  }

  /// <summary>
  /// Returns the whole ResX XML by appending fixed fragments in order. The order matters because
  /// the schema, headers, assembly alias and data element must together form one well-formed root
  /// element.
  /// </summary>
  public static string ResStr()
  {
    string xml = "";
    xml += "<?xml version=\"1.0\" encoding=\"utf-8\"?>";
    xml += "<root>";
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
    // The resmimetype and version headers identify the content to the reader as ResX format 2.0.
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
    // This alias lets the data element's type attribute name System.Drawing instead of the full
    // assembly name.
    xml += "<assembly alias=\"System.Drawing\" name=\"System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a\" />";
    // The mimetype marks the value as base64 bytes that the reader turns into the stated type. The
    // name attribute becomes the key seen in ImageFromResource.
    xml += "<data name=\"PictureBox1.BackgroundImage\" type=\"System.Drawing.Bitmap, System.Drawing\" mimetype=\"application/x-microsoft.net.object.bytearray.base64\">";
    xml += "<value>";
    xml += "iVBORw0KGgoAAAANSUhEUgAAAcYAAADXCAIAAAAP/Wb0AAACRElEQVR42u3UIQEAAAzDsPk3vZk4OEgk" +
           "FDQF4EgkALBUAEsFsFQALBXAUgEsFcBSAbBUAEsFsFQALBXAUgEsFcBSAbBUAEsFsFQALBXAUgEsFcBS" +
           "AbBUAEsFsFQALBXAUgEsFcBSAbBUAEsFsFQALBXAUgEsFcBSAbBUAEsFsFQALBXAUgEsFcBSAbBUAEsF" +
           "sFQALBXAUgEsFcBSAbBUAEsFsFQASwXAUgEsFcBSAbBUAEsFsFQASwXAUgEsFcBSAbBUAEsFsFQASwXA" +
           "UgEsFcBSAbBUAEsFsFQASwXAUgEsFcBSAbBUAEsFsFQASwXAUgEsFcBSAbBUAEsFsFQASwXAUgEsFcBS" +
           "AbBUAEsFsFQASwXAUgEsFcBSAbBUAEsFsFQASwXAUgEsFcBSASwVAEsFsFQASwXAUgEsFcBSASwVAEsF" +
           "sFQASwXAUgEsFcBSASwVAEsFsFQASwXAUgEsFcBSASwVAEsFsFQASwXAUgEsFcBSASwVAEsFsFQASwXA" +
           "UgEsFcBSASwVAEsFsFQASwXAUgEsFcBSASwVAEsFsFQASwXAUgEsFcBSASwVAEsFsFQASwWwVAAsFcBS" +
           "ASwVAEsFsFQASwWwVAAsFcBSASwVAEsFsFQASwWwVAAsFcBSASwVAEsFsFQASwWwVAAsFcBSASwVAEsF" +
           "sFQASwWwVAAsFcBSASwVAEsFsFQASwWwVAAsFcBSASwVAEsFsFQASwWwVAAsFcBSASwVAEsFsFQASwWw" +
           "VAAsFcBSASwVwFIBsFSAVwYQaqjgGY/nYwAAAABJRU5ErkJggg==" +
           "</value>";
    xml += "</data>";
    xml += "</root>";

    return xml;
  }
}
