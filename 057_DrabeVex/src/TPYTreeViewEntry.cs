/*
 * Loads a TPY XML file and shows it in a WinForms TreeView: a project node with a "Symbols" branch
 * and a "Types" branch. Symbols are filled lazily. A node that has children gets a "dummy" child
 * so it shows an expander, and AddSubSymbols swaps that for the real children by turning the
 * TreeNode path back into a dotted symbol path. The Types branch lists structs and enums, and
 * getCSTypeDeclaration turns a selected type into C# source. The constructor loads _tpyDocument
 * before LoadTPYFile, which reads it.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Xml;

namespace DrabeVex
{
	internal class TPYTreeViewEntry
	{
		private string _projectName;
		private TreeNode _projectNode;
		private TreeNode _symbolRootNode;
		private TPYSymbolTree _symbolTree;
		private XmlDocument _tpyDocument;
		private TreeView _treeView;
		private TPYTypeList _typeList;
		private TreeNode _typeRootNode;



		internal TPYTreeViewEntry (string fileName, TPYTreeView treeView)
		{
			_treeView = treeView;
			_tpyDocument = new XmlDocument ();
			_tpyDocument.Load (fileName);
			LoadTPYFile (fileName);
		}



		/// <summary>
		/// Adds one level of children under treeNode, keyed and labelled by symbol name. Deeper
		/// levels are represented only by a "dummy" child. Only non-placeholder symbols get a type,
		/// size and comment tooltip.
		/// </summary>
		private void addChildNodes (TPYSymbolTreeNode node, TreeNode treeNode)
		{
			string toolTipText;
			TreeNode newChildNode = null;

			foreach (TPYSymbolTreeNode childNode  in node.SubSymbolList) {
				newChildNode = treeNode.Nodes.Add (childNode.Name, childNode.Name);
				if (!childNode.IsSimple) {
					toolTipText = null;
					if (childNode.Comment != null) {
						toolTipText = "Type: " + childNode.Type + "\nSize: " + childNode.Size + " Byte(s)" + "\nComment: " + childNode.Comment;
					}
					else {
						toolTipText = "Type: " + childNode.Type + "\nSize: " + childNode.Size + " Byte(s)";
					}
					newChildNode.ToolTipText = toolTipText;
				}
				if (childNode.HasSubSymbols) {
					// The "dummy" child makes the expand glyph appear. AddSubSymbols clears it on
					// expansion.
					newChildNode.Nodes.Add ("dummy");
				}
			}
		}



		/// <summary>
		/// Expects a node below the Symbols branch and the TreeView's default backslash separator.
		/// For example, "Demo\Symbols\Main\st" loses everything up to and including "Symbols\",
		/// leaving "Main\st", which becomes "Main.st".
		/// </summary>
		public void AddSubSymbols (TreeNode expNode)
		{
			string symbolPath = expNode.FullPath;
			int pos = symbolPath.IndexOf ('\\');
			symbolPath = symbolPath.Substring (pos + 1 + "Symbols".Length + 1);
			TPYSymbolTreeNode treeNodeEl = _symbolTree.GetSymbol (symbolPath.Replace ('\\', '.'));

			if (treeNodeEl != null) {
				if (treeNodeEl.HasSubSymbols) {
					// Clearing removes the "dummy" child. Each expansion rebuilds this level from
					// the symbol tree, so grandchildren shown before are dropped.
					expNode.Nodes.Clear ();
					addChildNodes (treeNodeEl, expNode);
				}
				else {
					// An unresolved path, or a symbol without children, simply collapses the node.
					expNode.Collapse ();
				}
			}
			else {
				expNode.Collapse ();
			}
		}



		/// <summary>
		/// Builds a class named "TcPLC" plus the type name, with one statement per sub-item. A
		/// sub-item that throws TPYDragDropNotSupportedException adds nothing and removes the
		/// StructLayout header. The header uses sequential layout with Pack = 1, except under
		/// WindowsCE, where default packing applies.
		/// </summary>
		string GenerateCSClassCode (TPYType tpyType)
		{
			string returnString = null;
			string codeString = "public class TcPLC" + tpyType.Name + "\r\n{\r\n";
			ArrayList subitemList = tpyType.GetSubItemList ();
			bool serializable = true;

			foreach (TPYStructSubItem si  in subitemList) {
				try {
					returnString = si.CSStatement;
				}
				catch (TPYDragDropNotSupportedException) {
					returnString = null;
					serializable = false;
				}
				// Appending a null string in C# adds nothing.
				codeString += returnString;
			}
			codeString += "}\r\n";
			if (serializable) {
				codeString = "#if WindowsCE\r\n" + "\t[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]\r\n" + "#else\r\n" + "\t[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack = 1)]\r\n" + "#endif\r\n" + codeString;
			}
			return codeString;
		}



		/// <summary>
		/// Only STRUCT and ENUM types produce code. Any other type throws, and getCSTypeDeclaration
		/// does not catch it.
		/// </summary>
		string GenerateCSCode (TPYType tpyType)
		{
			string csCode = null;

			switch (tpyType.TypeId) {
			case TPYTypeId.STRUCT:
				csCode = GenerateCSClassCode (tpyType);
				break;
			case TPYTypeId.ENUM:
				csCode = GenerateCSEnumCode (tpyType);
				break;
			default:
				throw new TPYDragDropNotSupportedException ("DATATYPE " + tpyType.Name + " not supported");
			}
			return csCode;
		}



		/// <summary>
		/// Emits an enum with a short underlying type. The counter puts ",\r\n" only between
		/// elements, so elements A, B and C give "A,\r\nB,\r\nC\r\n}".
		/// </summary>
		string GenerateCSEnumCode (TPYType tpyType)
		{
			string returnString = null;
			int i = 0;
			string csCode = "public enum TcPLCEnum" + tpyType.Name + " : short\r\n{\r\n";

			foreach (TPYEnumInfo enumInfo  in tpyType.GetEnumElements()) {
				if (i != 0) {
					csCode += ",\r\n";
				}
				returnString = enumInfo.CSStatement;
				csCode += returnString;
				i++;
			}
			csCode += "\r\n}\r\n";
			return csCode;
		}



		/// <summary>
		/// Returns null for a node outside the Types branch or an unknown name. Otherwise it wraps
		/// the root type's code and then each inner type's code in one region. The type is found by
		/// the node's displayed text, taking the first match.
		/// </summary>
		public string getCSTypeDeclaration (TreeNode treeNode)
		{
			if (IsTypeTreeNode (treeNode)) {
				TPYType rootType = _typeList.GetTypeByName (treeNode.Text);
				if (rootType != null) {
					string csCode = "#region TwinCAT PLC Toolbox generated code \r\n";
					csCode += GenerateCSCode (rootType);
					foreach (TPYType subType  in rootType.GetInnerTypes()) {
						csCode += GenerateCSCode (subType);
					}
					return csCode + "#endregion\r\n";
				}
			}
			return null;
		}



		/// <summary>
		/// Only ancestors are checked, so the Symbols root itself is not a symbol node.
		/// IsTypeTreeNode works the same way for the Types root.
		/// </summary>
		internal bool IsSymbolTreeNode (TreeNode treeNode)
		{
			if (treeNode != null) {
				TreeNode parent = treeNode.Parent;
				while (parent != null) {
					if (parent == _symbolRootNode) {
						return true;
					}
					parent = parent.Parent;
				}
			}
			return false;
		}



		internal bool IsTypeTreeNode (TreeNode treeNode)
		{
			if (treeNode != null) {
				TreeNode parent = treeNode.Parent;
				while (parent != null) {
					if (parent == _typeRootNode) {
						return true;
					}
					parent = parent.Parent;
				}
			}
			return false;
		}



		private void LoadTPYFile (string fileName)
		{
			int dotPos = fileName.LastIndexOf ('.');
			int slashPos = fileName.LastIndexOf ('\\');

			// The project name is the text between the last backslash and the last dot, so
			// "C:\p\Demo.tpy" gives "Demo". A name without a dot gives a negative length, and
			// Substring throws.
			string projectName = fileName.Substring (slashPos + 1, dotPos - (slashPos + 1));
			_projectName = projectName;
			_projectNode = _treeView.Nodes.Add (fileName, projectName, 1, 1);

			_symbolTree = new TPYSymbolTree ();
			_symbolTree.LoadTPYFile (_tpyDocument);
			TreeNode newChildNode = null;
			_symbolRootNode = _projectNode.Nodes.Add ("Symbols", "Symbols");


			string toolTipText;
			foreach (TPYSymbolTreeNode node  in _symbolTree.SymbolList) {
				newChildNode = _symbolRootNode.Nodes.Add (node.Name, node.Name);
				if (!node.IsSimple) {
					toolTipText = null;
					if (node.Comment != null) {
						toolTipText = "Type: " + node.Type + "\nSize: " + node.Size + " Byte(s)" + "\nComment: " + node.Comment;
					}
					else {
						toolTipText = "Type: " + node.Type + "\nSize: " + node.Size + " Byte(s)";
					}
					newChildNode.ToolTipText = toolTipText;
				}
				// Top-level symbols get their first level of children at load time, and deeper
				// levels wait for expansion.
				addChildNodes (node, newChildNode);
			}

			_typeRootNode = _projectNode.Nodes.Add ("Types", "Types", 2, 2);
			// All data types are loaded, but only STRUCT and ENUM types are shown under Types.
			_typeList = new TPYTypeList (_tpyDocument, true);
			foreach (TPYType type  in _typeList) {
				if (type.TypeId == TPYTypeId.STRUCT || type.TypeId == TPYTypeId.ENUM) {
					_typeRootNode.Nodes.Add (type.Name, type.Name, 2, 2);
				}
			}
		}



		public string ProjectName
		{
			set
			{ _projectName = value; }
			get
			{ return _projectName; }
		}
	}
}
