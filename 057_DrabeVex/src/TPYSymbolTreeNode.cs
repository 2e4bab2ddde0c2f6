/*
 * Represents one symbol in a tree: its name, comment, type text, index group and offset, size and
 * an ordered list of children. Children come either from a struct type's XML, through the
 * AddSubSymbols overload that caches types by decoration, or from inserting a node at a dotted
 * name path, which creates name-only placeholder nodes. Lookups by name are linear, case-sensitive
 * and take the first match.
 */
using System;
using System.Collections;
using System.Xml;

namespace DrabeVex
{
	public class TPYSymbolTreeNode
	{
		private string _comment;
		private long _indexGroup;
		private long _indexOffset;
		/// <summary>
		/// True only for name-only placeholder nodes. It reflects which constructor built the node,
		/// not TPYTypeId.SIMPLE.
		/// </summary>
		private bool _isSimple;
		private string _name;
		private long _size;
		private ArrayList _subSymbolList;
		private TPYPropertyList _symbolPropList;
		private string _type;
		private TPYTypeId _typeId;
		private TPYPropertyList _typePropList;



		public TPYSymbolTreeNode ()
		{
			_subSymbolList = new ArrayList ();
		}



		/// <summary>
		/// Builds a placeholder: IsSimple is true, the numbers stay zero, and the comment and type
		/// stay null.
		/// </summary>
		public TPYSymbolTreeNode (string name) : this ()
		{
			_name = name;
			_isSimple = true;
		}



		/// <summary>
		/// Sets IsSimple false whatever typeId says.
		/// </summary>
		public TPYSymbolTreeNode (string name, string comment, string type, TPYTypeId typeId, long indexGroup, long indexOffset, long size) : this ()
		{
			_name = name;
			_isSimple = false;
			_comment = comment;
			_type = type;
			_typeId = typeId;
			_indexGroup = indexGroup;
			_indexOffset = indexOffset;
			_size = size;
		}



		/// <summary>
		/// Builds children from the type's SubItem elements, with offsets taken relative to this
		/// node's _indexOffset. typeTable maps decorations to types and is passed down the whole
		/// recursion, so each struct type is fetched from the document once per table.
		/// </summary>
		internal void AddSubSymbols (TPYType tpyType, Hashtable typeTable)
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
				symbolName = xmlSymbolName.FirstChild.Value;
				if (xmlSimbolComment != null) {
					symbolComment = xmlSimbolComment.FirstChild.Value;
				}
				else {
					symbolComment = null;
				}
				symbolType = xmlSymbolType.FirstChild.Value;
				// For example, this node at offset 40 and BitOffs 64 give a child at offset 48.
				symbolIndexOffset = _indexOffset + long.Parse (xmlSymbolOffset.FirstChild.Value) / 8;
				symbolSize = long.Parse (xmlSymbolSize.FirstChild.Value) / 8;
				xmlSymbolTypeDecoration = xmlSymbolType.Attributes ["Decoration"];
				if (xmlSymbolTypeDecoration != null) {
					symbolDecoration = xmlSymbolTypeDecoration.Value;
					typeId = TPYTools.getTypeIdByDecoration (symbolDecoration);
				}
				else {
					typeId = TPYTypeId.SIMPLE;
				}
				int index = symbolName.LastIndexOf ('.');
				newTreeNode = new TPYSymbolTreeNode (symbolName.Substring (index + 1), symbolComment, symbolType, typeId, _indexGroup, symbolIndexOffset, symbolSize);
				if (typeId == TPYTypeId.STRUCT) {
					// The Hashtable indexer returns null for a missing key, so a type is fetched
					// and stored only on a miss. Because of that, the Add call never meets a
					// duplicate key.
					newTpyType = (TPYType) typeTable [symbolDecoration];
					if (newTpyType == null) {
						newTpyType = TPYTools.getTypeByDecoration (xmlParent.OwnerDocument, symbolDecoration);
						typeTable.Add (symbolDecoration, newTpyType);
					}
					newTreeNode.AddSubSymbols (newTpyType, typeTable);
				}
				_subSymbolList.Add (newTreeNode);
			}
		}



		/// <summary>
		/// Inserts treeNode at the path formed by the names from index on, creating simple
		/// placeholder nodes for missing intermediate segments.
		/// A node already at that path, such as a placeholder, is replaced by treeNode, and its
		/// children are inserted below treeNode the same way.
		/// </summary>
		internal void AddSubSymbols (string[] subSymbolNameList, int index, TPYSymbolTreeNode treeNode)
		{
			TPYSymbolTreeNode subTreeNode = null;
			subTreeNode = GetSubSymbol (subSymbolNameList [index]);
			// Inserting "a.b": if "a" exists it recurses into it (507); if not, a placeholder "a"
			// is created (514). At the last segment, an existing node is replaced, or the new node
			// is appended.
			if (subTreeNode != null && subSymbolNameList.Length == index + 1) {
				// The old node's children are moved below treeNode one name at a time. If treeNode
				// already has a child with that name, the moved child takes its slot and absorbs
				// that child's children.
				foreach (TPYSymbolTreeNode childNode  in subTreeNode._subSymbolList) {
					treeNode.AddSubSymbols (new string[] { childNode.Name }, 0, childNode);
				}
				// IndexOf uses the name-based Equals, so it finds the first child with this name,
				// which is subTreeNode because GetSubSymbol also returns the first match.
				_subSymbolList [_subSymbolList.IndexOf (subTreeNode)] = treeNode;
			}
			else if (subTreeNode != null) {
				subTreeNode.AddSubSymbols (subSymbolNameList, index + 1, treeNode);
			}
			else {
				if (subSymbolNameList.Length == index + 1) {
					_subSymbolList.Add (treeNode);
				}
				else {
					subTreeNode = new TPYSymbolTreeNode (subSymbolNameList [index]);
					_subSymbolList.Add (subTreeNode);
					subTreeNode.AddSubSymbols (subSymbolNameList, index + 1, treeNode);
				}
			}
		}



		/// <summary>
		/// Two nodes are equal when their names are equal. A non-node argument throws
		/// InvalidCastException, and null throws NullReferenceException.
		/// </summary>
		public override bool Equals (object o)
		{
			return Name.Equals (((TPYSymbolTreeNode) o).Name);
		}



		/// <summary>
		/// Returns the first direct child whose name matches exactly, or null.
		/// </summary>
		public TPYSymbolTreeNode GetSubSymbol (string symbolName)
		{
			foreach (TPYSymbolTreeNode currentNode  in _subSymbolList) {
				if (currentNode.Name.Equals (symbolName)) {
					return currentNode;
				}
			}
			return null;
		}



		/// <summary>
		/// Descends one level per name from index on. For {"Main","a","b"} with index 1, it finds
		/// child "a" and then "b" inside it. Only the first sibling with a matching name is
		/// searched, so a path below a later sibling with the same name is not found.
		/// </summary>
		public TPYSymbolTreeNode GetSubSymbol (string[] symbolNames, int index)
		{
			foreach (TPYSymbolTreeNode currentNode  in _subSymbolList) {
				if (currentNode.Name.Equals (symbolNames [index])) {
					if (symbolNames.Length == index + 1) {
						return currentNode;
					}
					return currentNode.GetSubSymbol (symbolNames, index + 1);
				}
			}
			return null;
		}



		public string Comment
		{
			get
			{ return _comment; }
		}



		/// <summary>
		/// Placeholder children count, so a node with only placeholders still reports sub-symbols.
		/// </summary>
		public bool HasSubSymbols
		{
			get
			{ return _subSymbolList.Count > 0; }
		}



		public long IndexGroup
		{
			get
			{ return _indexGroup; }
		}



		public long IndexOffset
		{
			get
			{ return _indexOffset; }
		}



		public bool IsSimple
		{
			get
			{ return _isSimple; }
		}



		public string Name
		{
			set
			{ _name = value; }
			get
			{ return _name; }
		}



		public long Size
		{
			get
			{ return _size; }
		}



		/// <summary>
		/// SubSymbolList and SubSymbols return the same live list.
		/// </summary>
		public ArrayList SubSymbolList
		{
			get
			{ return _subSymbolList; }
		}



		public ArrayList SubSymbols
		{
			get
			{
				return _subSymbolList;
			}
		}



		public string Type
		{
			get
			{ return _type; }
		}
	}
}
