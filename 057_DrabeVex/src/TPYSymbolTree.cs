/*
 * Builds a tree of TPYSymbolTreeNode objects from the symbol list of a TPY XML document and looks
 * symbols up by dotted name. Each LoadTPYFile overload sets the document and calls CreateTree,
 * which files every Symbol element under a root node named by its first name segment, with
 * leading-dot global names grouped under a "VAR_GLOBAL" root. GetSymbol searches the same roots
 * CreateTree fills.
 */
using System;
using System.Xml;
using System.Collections;


namespace DrabeVex
{
	public class TPYSymbolTree
	{

        
        /// <summary>
        /// Holds root nodes only; it is never cleared, so each load adds to what earlier loads put
        /// here.
        /// </summary>
        private ArrayList _symbolList = new ArrayList();
		private XmlDocument _tpyDocument;
		/// <summary>
		/// Creates a Tree-Model of all symbols (SymbolTreeNode).
		/// </summary>
		private void CreateTree()
		{
			XmlNodeList symbols = this._tpyDocument.SelectNodes("/PlcProjectInfo/Symbols/Symbol");
			
			XmlNode nameNode = null;
			XmlNode commentNode = null;
			XmlNode typeNode = null;
			XmlNode indexGroupNode = null;
			XmlNode indexOffsetNode = null;
			XmlNode bitSizeNode = null;
			
			string name = null;
			string[] names = null;
			string comment = null;
			string type = null;
			string decoration = null;
			
			TPYTypeId typeId;

			long indexGroup     = 0;
			long indexOffset    = 0;
			long size           = 0;
			
			// Caches each structure type resolved by decoration during this build and is passed to
			// AddSubSymbols so nested structures can reuse it.
			Hashtable knownTypes = new Hashtable();
			TPYType knownType;

			TPYSymbolTreeNode symbolTreeNode = null, rootNode = null;

			XmlAttribute decorationAttribute;

			int pos;

			foreach(XmlNode symbol in symbols)
			{
				nameNode = symbol.SelectSingleNode("Name");
				commentNode = symbol.SelectSingleNode("Comment");
				typeNode = symbol.SelectSingleNode("Type");
				
				indexGroupNode   = symbol.SelectSingleNode("IGroup");   
				indexOffsetNode  = symbol.SelectSingleNode("IOffset");
				bitSizeNode      = symbol.SelectSingleNode("BitSize");

				name = nameNode.FirstChild.Value;
				if(commentNode != null)
				{
					comment = commentNode.FirstChild.Value;
				}
				else
				{
					comment = null;
				}
				type = typeNode.FirstChild.Value;
				
				indexGroup   = long.Parse(indexGroupNode.FirstChild.Value);
				indexOffset  = long.Parse(indexOffsetNode.FirstChild.Value);
				// Byte size from bits by integer division, e.g. 32 bits gives 4.
				size         = long.Parse(bitSizeNode.FirstChild.Value) / 8;

				decorationAttribute = typeNode.Attributes["Decoration"];
				if(decorationAttribute != null)
				{
					// decoration keeps the previous symbol's value when a later symbol has no
					// Decoration attribute; it is only read for STRUCT, which needs one.
					decoration = decorationAttribute.Value;
					typeId = TPYTools.getTypeIdByDecoration(decoration);
				}
				else
				{
					typeId = TPYTypeId.SIMPLE;
				}



				pos = name.LastIndexOf('.');
				// The node gets only the last name segment, e.g. "x" for "MAIN.fb.x"; the full
				// path decides where it is placed below.
				symbolTreeNode = new TPYSymbolTreeNode(name.Substring(pos + 1),comment,type,typeId,indexGroup,indexOffset,size);
				if(typeId == TPYTypeId.STRUCT)
				{
					knownType = (TPYType)knownTypes[decoration];
					if(knownType == null)
					{
						knownType = TPYTools.getTypeByDecoration(this._tpyDocument,decoration);
						knownTypes.Add(decoration,knownType);
					}
					symbolTreeNode.AddSubSymbols(knownType,knownTypes);
				}
					
				
				if(name.StartsWith("."))
				{
					// Global vars have a '.' in front of their name,
					// they are stored below the "VAR_GLOBAL" node.
					//
					
					string[] segments = name.Substring(1).Split('.');

					// For example ".gCount" becomes {"VAR_GLOBAL", "gCount"}, while "MAIN.x"
					// splits to {"MAIN", "x"}.
					names = new string[segments.Length+1];
					
					names[0]= "VAR_GLOBAL";
					
					for(int i=1;i<names.Length;i++)
					{
						names[i] = segments[i-1];
					}
				}
				else
				{
					names = name.Split('.');
				}

				rootNode = null;
				// names[0] has no dot, so GetSymbol returns the matching root itself or null; a
				// missing root is created and kept in _symbolList before the rest of the path from
				// index 1 is added.
				rootNode = this.GetSymbol(names[0]);
				if(rootNode != null)
				{
					rootNode.AddSubSymbols(names,1,symbolTreeNode);
				}
				else
				{
					rootNode = new TPYSymbolTreeNode(names[0]);
					this._symbolList.Add(rootNode);
					rootNode.AddSubSymbols(names,1,symbolTreeNode);
				}

			}
		}

		/// <summary>
		/// Get a symbol by its absolute name.
		/// </summary>
		/// <param name="name">the absolute name of the symbol</param>
		/// <returns>the symbol node or <c>null</c> if the symbol could not be found</returns>
		public TPYSymbolTreeNode GetSymbol(string name)
		{
			string[] names = name.Split('.');
			string rootName = null;

			// A leading dot leaves names[0] empty, so ".gCount" maps to the VAR_GLOBAL root and
			// the lookup continues from index 1 as for ordinary names.
			if(name.StartsWith(".")) 
			{
				rootName = "VAR_GLOBAL";
			}
			else 
			{
				rootName = names[0];
			}
			TPYSymbolTreeNode node;
			foreach(TPYSymbolTreeNode symbolNode in this._symbolList)
			{
				if(symbolNode.Name.Equals(rootName))
				{
					if(names.Length == 1)
					{
						node = symbolNode;
					}
					else
					{
						node = symbolNode.GetSubSymbol(names,1);
					}
					// Returns at the first root whose name matches, or null below if none does.
					return node;
				}
			}
			return null;
		}

        public void LoadTPYFile(System.IO.Stream tpyStream)
        {
            _tpyDocument = new XmlDocument();
            // With no resolver, external DTDs and entities are not fetched while loading.
            _tpyDocument.XmlResolver = null;
            _tpyDocument.Load(tpyStream);
            CreateTree();
        }

        public void LoadTPYFile(string tpyFilename)
        {
            _tpyDocument = new XmlDocument();
            _tpyDocument.XmlResolver = null;
            System.IO.FileStream fs = new System.IO.FileStream(tpyFilename, System.IO.FileMode.Open);
            _tpyDocument.Load(fs);
            CreateTree();
            fs.Close();
        }

        /// <summary>
        /// Loads a TPY file into the internal structures.
        /// </summary>
        /// <param name="tpyDocument">TPY XML document.</param>
        public void LoadTPYFile(XmlDocument tpyDocument)
        {
            _tpyDocument = tpyDocument;
            CreateTree();
        }
		

        public System.Collections.ArrayList SymbolList
        {
            get
            {
                return this._symbolList;
            }
        }
	}
}
