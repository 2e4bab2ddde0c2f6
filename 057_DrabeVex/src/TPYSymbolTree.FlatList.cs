/*
 * Reads every Symbol element under /PlcProjectInfo/Symbols into a flat list of top-level tree
 * nodes. A symbol whose type decoration marks a struct is expanded recursively from the struct's
 * SubItem elements into child nodes with byte offsets. GetSymbol then resolves dotted paths
 * against this list. LoadTPYFile must run before GetSymbol. It only appends, so a second call adds
 * the same top-level symbols again.
 */
using System;
using System.Collections;
using System.Xml;

namespace DrabeVex
{
	internal class TPYSymbolTree
	{
		private string _areaVarName;
		private XmlDocument _document;
		private string _fileName;
		private XmlNode _projectNode;
		private ArrayList _symbolList;



		public TPYSymbolTree ()
		{
			_symbolList = new ArrayList ();
		}



		/// <summary>
		/// Fills node's sub-symbol list from the SubItem children of the type's XML, recursing into
		/// struct-typed items. Each struct occurrence is looked up again through TPYTools, with no
		/// cache of types already resolved.
		/// </summary>
		private void AddSubSymbols (TPYType tpyType, TPYSymbolTreeNode node)
		{
			XmlNode xmlParent = tpyType.XmlNode;
			XmlNodeList xmlSubSymbolNodeList = xmlParent.SelectNodes ("SubItem");

			XmlNode xmlSymbolName = null;
			XmlNode xmlSimbolComment = null;
			XmlNode xmlSymbolType = null;
			XmlNode xmlSymbolOffset = null;
			XmlNode xmlSymbolSize = null;

			string symbolName = null;
			string symbolComment = null;
			string symbolType = null;

			TPYTypeId typeId = TPYTypeId.ERROR;

			XmlAttribute xmlSymbolTypeDecoration = null;
			string symbolDecoration = null;

			long symbolIndexOffset = 0;
			long symbolSize = 0;

			TPYSymbolTreeNode newTreeNode = null;
			TPYType newTpyType = null;
			foreach (XmlNode xmlNode  in xmlSubSymbolNodeList) {
				xmlSymbolName = xmlNode.SelectSingleNode ("Name");
				xmlSimbolComment = xmlNode.SelectSingleNode ("Comment");
				xmlSymbolType = xmlNode.SelectSingleNode ("Type");
				xmlSymbolOffset = xmlNode.SelectSingleNode ("BitOffs");
				xmlSymbolSize = xmlNode.SelectSingleNode ("BitSize");
				// Name, Type, BitOffs and BitSize must be present with text, or the FirstChild
				// access throws. Comment is optional and becomes null when absent.
				symbolName = xmlSymbolName.FirstChild.Value;
				if (xmlSimbolComment != null) {
					symbolComment = xmlSimbolComment.FirstChild.Value;
				}
				else {
					symbolComment = null;
				}
				symbolType = xmlSymbolType.FirstChild.Value;
				// BitOffs is a bit offset inside the parent. Integer division by 8 turns it into
				// bytes that are added to the parent's byte offset. For example, parent offset 100
				// and BitOffs 24 give 103, and BitOffs 12 adds only 1.
				symbolIndexOffset = node.IndexOffset + long.Parse (xmlSymbolOffset.FirstChild.Value) / 8;
				// BitSize is converted to whole bytes: 16 gives 2, and a 1-bit item gives 0.
				symbolSize = long.Parse (xmlSymbolSize.FirstChild.Value) / 8;
				xmlSymbolTypeDecoration = xmlSymbolType.Attributes ["Decoration"];
				if (xmlSymbolTypeDecoration != null) {
					symbolDecoration = xmlSymbolTypeDecoration.Value;
					typeId = TPYTools.getTypeIdByDecoration (symbolDecoration);
				}
				else {
					typeId = TPYTypeId.SIMPLE;
				}
				// Only the last dotted segment becomes the child's name, so "a.b.c" gives "c".
				// With no dot, LastIndexOf returns -1 and the whole name is kept.
				int index = symbolName.LastIndexOf ('.');
				// The child inherits the parent's index group, and only the offset changes per
				// item.
				newTreeNode = new TPYSymbolTreeNode (symbolName.Substring (index + 1), symbolComment, symbolType, typeId, node.IndexGroup, symbolIndexOffset, symbolSize);
				// The recursion finishes the child's subtree before the child is attached to node.
				if (typeId == TPYTypeId.STRUCT) {
					newTpyType = TPYTools.getTypeByDecoration (tpyType.XmlNode.OwnerDocument, symbolDecoration);
					AddSubSymbols (newTpyType, newTreeNode);
				}
				node.SubSymbolList.Add (newTreeNode);
			}
		}



		/// <summary>
		/// Splits the path on dots and matches the first segment against the top-level names.
		/// Further segments are resolved through GetSubSymbol. For "Main.st.x" it finds "Main",
		/// then "st", then "x". If several top-level nodes share the first name, each is tried
		/// until one resolves, and null is returned when none does.
		/// </summary>
		public TPYSymbolTreeNode GetSymbol (string treeNode)
		{
			string[] symbolNames = treeNode.Split (new char[]{'.'});
			TPYSymbolTreeNode symbolNode = null;
			foreach (TPYSymbolTreeNode currentNode  in _symbolList) {
				if (currentNode.Name.Equals (symbolNames [0])) {
					if (symbolNames.Length == 1) {
						return currentNode;
					}
					// Nodes built in this class all come from the seven-argument constructor,
					// which sets IsSimple false, so only name-only placeholder nodes skip the
					// descent.
					if (!currentNode.IsSimple) {
						symbolNode = currentNode.GetSubSymbol (symbolNames, 1);
						if (symbolNode != null) {
							return symbolNode;
						}
					}
				}
			}
			return symbolNode;
		}



		public void LoadTPYFile (XmlDocument document)
		{
			// A document without /PlcProjectInfo/Symbols leaves _projectNode null, and the next
			// line then throws.
			_projectNode = document.SelectSingleNode ("/PlcProjectInfo/Symbols");

			XmlNodeList symbolNodeList = _projectNode.SelectNodes ("Symbol");
			XmlNode symbolNameNode = null;
			XmlNode symbolCommentNode = null;
			XmlNode symbolTypeNode = null;
			XmlNode symbolTypeAttributeNode = null;
			XmlNode indexGroupNode = null;
			XmlNode indexOffsetNode = null;
			XmlNode symbolSizeNode = null;
			XmlAttribute decorationAttribute = null;

			string symbolName = null;
			string symbolComment = null;
			string symbolType = null;
			long indexGroup = 0;
			long indexOffset = 0;
			string decoration = null;
			long symbolSize = 0;
			TPYTypeId typeId = TPYTypeId.ERROR;

			TPYSymbolTreeNode newTreeNode = null;
			TPYType newTpyType = null;
			foreach (XmlNode symbolNode  in symbolNodeList) {
				symbolNameNode = symbolNode.SelectSingleNode ("Name");
				symbolCommentNode = symbolNode.SelectSingleNode ("Comment");
				symbolTypeNode = symbolNode.SelectSingleNode ("Type");
				// The decoration is read through an attribute XPath. When it is absent, the symbol
				// is treated as SIMPLE and never expanded.
				symbolTypeAttributeNode = symbolNode.SelectSingleNode ("Type/@Decoration");
				indexGroupNode = symbolNode.SelectSingleNode ("IGroup");
				indexOffsetNode = symbolNode.SelectSingleNode ("IOffset");
				symbolName = symbolNameNode.FirstChild.Value;
				if (symbolCommentNode != null) {
					symbolComment = symbolCommentNode.FirstChild.Value;
				}
				else {
					symbolComment = null;
				}
				if (symbolTypeNode != null) {
					symbolType = symbolTypeNode.FirstChild.Value; // is always a value
				}
				else {
					symbolType = "";
				}
				// IGroup, IOffset and Size must parse as long integers, or long.Parse throws a
				// FormatException.
				indexGroup = long.Parse (indexGroupNode.FirstChild.Value);
				indexOffset = long.Parse (indexOffsetNode.FirstChild.Value);
				if (symbolTypeAttributeNode != null) {
					decorationAttribute = (XmlAttribute) symbolTypeAttributeNode;
					decoration = decorationAttribute.Value;
					typeId = TPYTools.getTypeIdByDecoration (decoration);
				}
				else {
					typeId = TPYTypeId.SIMPLE;
				}
				// Size is stored as read, not divided by 8 as the sub-items' BitSize is.
				symbolSize = long.Parse (symbolNode.SelectSingleNode ("Size").FirstChild.Value);
				newTreeNode = new TPYSymbolTreeNode (symbolName, symbolComment, symbolType, typeId, indexGroup, indexOffset, symbolSize);

				if (typeId == TPYTypeId.STRUCT) {
					newTpyType = TPYTools.getTypeByDecoration (document, decoration);
					AddSubSymbols (newTpyType, newTreeNode);
				}
				_symbolList.Add (newTreeNode);
			}
		}



		/// <summary>
		/// Returns the live list, so changes made by a caller alter the tree seen by GetSymbol.
		/// </summary>
		public ArrayList SymbolList
		{
			get
			{ return _symbolList; }
		}
	}
}
