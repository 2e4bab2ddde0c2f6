/*
 * A list of data types built from the DataType elements of a TPY document, keeping either every
 * type or only struct types. Lookup by name, or by decoration through the indexer and
 * containsType, is a linear scan that returns the first match. AddTypeList skips types whose
 * decoration is already present, while Add, AddXmlNode and the constructors never check for
 * duplicates.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace DrabeVex
{
	internal class TPYTypeList : List<TPYType>
	{
		public TPYTypeList ()
		{
		}



		/// <summary>
		/// Keeps STRUCT types only, the same as the two-argument constructor with selectAllTypes
		/// false.
		/// </summary>
		public TPYTypeList (XmlDocument tpyDocument) : this ()
		{
			TPYType type;
			foreach (XmlNode xmlNode in tpyDocument.SelectNodes ("/PlcProjectInfo/DataTypes/DataType")) {
				type = new TPYType (xmlNode);
				if (type.TypeId == TPYTypeId.STRUCT) {
					this.Add (type);
				}
			}
		}



		public TPYTypeList (XmlNodeList xmlNodeList) : this ()
		{
			foreach (XmlNode dataTypeNode in xmlNodeList) {
				Add (new TPYType (dataTypeNode));
			}
		}



		/// <summary>
		/// Each copy is a new TPYType built from the source type's XML node.
		/// </summary>
		public TPYTypeList (TPYTypeList typeList) : this ()
		{
			foreach (TPYType plcType in typeList) {
				Add (new TPYType (plcType.XmlNode));
			}
		}



		public TPYTypeList (XmlDocument tpyDocument, bool selectAllTypes) : this ()
		{
			TPYType type;
			foreach (XmlNode xmlNode in tpyDocument.SelectNodes ("/PlcProjectInfo/DataTypes/DataType")) {
				type = new TPYType (xmlNode);
				if (selectAllTypes) {
					this.Add (type);
				}
				else {
					if (type.TypeId == TPYTypeId.STRUCT) {
						this.Add (type);
					}
				}
			}
		}



		/// <summary>
		/// Returns true if at least one type was appended. Each append is visible to containsType,
		/// so duplicates inside typeList are also added only once.
		/// </summary>
		public bool AddTypeList (TPYTypeList typeList)
		{
			bool changedList = false;
			foreach (TPYType type in typeList) {
				if (!this.containsType (type.Decoration)) {
					changedList = true;
					Add (new TPYType (type.XmlNode));
				}
			}
			return changedList;
		}



		/// <summary>
		/// No duplicate check, so calling this twice with the same node adds two entries.
		/// </summary>
		public void AddXmlNode (XmlNode xmlNode)
		{
			Add (new TPYType (xmlNode));
		}



		public void AddXmlNodeList (XmlNodeList xmlNodeList)
		{
			foreach (XmlNode dataType in xmlNodeList) {
				this.AddXmlNode (dataType);
			}
		}



		public bool containsType (string decorationString)
		{
			foreach (TPYType type in this) {
				if (type.Decoration.Equals (decorationString)) {
					return true;
				}
			}
			return false;
		}



		public bool containsType (TPYType type)
		{
			return containsType (type.Decoration);
		}



		public TPYType GetTypeByName (string typeName)
		{
			foreach (TPYType type in this) {
				if (type.Name.Equals (typeName)) {
					return type;
				}
			}
			return null;
		}



		/// <summary>
		/// Looks up a type by decoration string and returns null when none matches.
		/// </summary>
		public TPYType this [string decorationString]
		{
			get
			{
				foreach (TPYType type  in this) {
					if (type.Decoration.Equals (decorationString)) {
						return type;
					}
				}
				return null;
			}
		}
	}
}
