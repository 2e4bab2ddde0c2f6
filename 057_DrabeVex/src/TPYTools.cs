/*
 * Static helpers shared by the symbol and type exporters. They copy DataType or SubItem properties
 * onto output elements as attributes, write default text values, map PLC elementary type names to
 * CLR types and byte sizes, resolve DataTypes by their Decoration, and hold the export settings.
 */
using System;
using System.Xml;

namespace DrabeVex
{
	internal class TPYTools
	{
		/// <summary>
		/// Created on the first read of Settings and returned unchanged on every later read.
		/// </summary>
		private static TPYExportSettings _settings;



		public static void AppendProperties (XmlNode tpyNode, XmlNode exportedNode)
		{
			AppendPropertiesGeneral (tpyNode, exportedNode);
		}



		/// <summary>
		/// Each Properties/Property child becomes an attribute named after its Name text, holding
		/// its Value text, or an empty value when Value is missing. AREA is skipped because the
		/// exporters build and write the AREA path themselves. Because Append replaces a same-named
		/// attribute, a later property wins over an earlier one and over attributes already present
		/// on exportedNode.
		/// </summary>
		private static void AppendPropertiesGeneral (XmlNode tpyNode, XmlNode exportedNode)
		{
			XmlNodeList propertyNodeList = tpyNode.SelectNodes ("Properties/Property");
			XmlAttribute newAttribute = null;
			XmlDocument ownerDoc = exportedNode.OwnerDocument;

			foreach (XmlNode propertyNode  in propertyNodeList) {
				newAttribute = ownerDoc.CreateAttribute (propertyNode.SelectSingleNode ("Name").FirstChild.Value);
				if (!newAttribute.Name.Equals ("AREA")) {
					if (propertyNode.SelectSingleNode ("Value") != null) {
						newAttribute.Value = propertyNode.SelectSingleNode ("Value").FirstChild.Value;
					}
					exportedNode.Attributes.Append (newAttribute);
				}
			}
		}



		/// <summary>
		/// Strings get an empty text node and everything else a "0" text node, giving the exported
		/// element a value placeholder.
		/// </summary>
		public static void FillDefaultValues (XmlNode node, bool bString)
		{
			if (!bString) {
				node.AppendChild (node.OwnerDocument.CreateTextNode ("0"));
			}
			else {
				node.AppendChild (node.OwnerDocument.CreateTextNode (""));
			}
		}



		public static Type getCSTypeByPLCType (string plcTypeName)
		{
			switch (plcTypeName) {
			case "SINT":
				return typeof (sbyte);

			case "BYTE":
			case "USINT":
				return typeof (byte);

			case "INT":
				return typeof (Int16);

			case "WORD":
			case "UINT":
				return typeof (UInt16);

			case "DINT":
				return typeof (Int32);

			case "DWORD":
			case "TIME":
			case "UDINT":
				return typeof (UInt32);

			case "REAL":
				return typeof (Single);

			case "LREAL":
				return typeof (Double);

			case "BOOL":
				return typeof (Boolean);

			default:
				return null;
			}
		}



		/// <summary>
		/// Byte sizes for the same names that getCSTypeByPLCType maps; any other name, such as a
		/// STRING type, yields 0.
		/// </summary>
		public static int getPLCTypeSize (string plcTypeName)
		{
			switch (plcTypeName) {
			case "SINT":
				return 1;

			case "BYTE":
			case "USINT":
				return 1;

			case "INT":
				return 2;

			case "WORD":
			case "UINT":
				return 2;

			case "DINT":
				return 4;

			case "DWORD":
			case "TIME":
			case "UDINT":
				return 4;

			case "REAL":
				return 4;

			case "LREAL":
				return 8;

			case "BOOL":
				return 4;

			default:
				return 0;
			}
		}



		/// <summary>
		/// Searches from the document root, so the result does not depend on where the caller's
		/// node sits; returns null when no DataType has that decoration.
		/// </summary>
		public static TPYType getTypeByDecoration (XmlDocument document, string decoration)
		{
			XmlNode node = document.SelectSingleNode ("/PlcProjectInfo/DataTypes/DataType[Name/@Decoration='" + decoration + "']");
			if (node == null) {
				return null;
			}
			return new TPYType (node);
		}



		/// <summary>
		/// Only the first character of the decoration decides the kind: "1" structure, "2" array,
		/// "3" enumeration, "4" string, and anything else throws ArgumentException. SIMPLE is never
		/// returned here; callers use it when no decoration exists.
		/// </summary>
		public static TPYTypeId getTypeIdByDecoration (string decoration)
		{
			if (decoration.StartsWith ("1")) {
				return TPYTypeId.STRUCT;
			}
			else if (decoration.StartsWith ("2")) {
				return TPYTypeId.ARRAY;
			}
			else if (decoration.StartsWith ("3")) {
				return TPYTypeId.ENUM;
			}
			else if (decoration.StartsWith ("4")) {
				return TPYTypeId.STRING;
			}
			else throw new ArgumentException ("Decoration type unknown");
		}



		public static TPYExportSettings Settings
		{
			get
			{
				if (_settings == null) {
					_settings = new TPYExportSettings ();
				}
				return _settings;
			}
		}
	}
}
