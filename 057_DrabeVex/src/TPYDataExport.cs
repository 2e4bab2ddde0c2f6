using System;
using System.Xml;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using System.Runtime.InteropServices;

using System.IO;


namespace DrabeVex
{
	/// <summary>
	/// The fixed Guid and AutoDispatch class interface expose this class to COM clients, so the
	/// Guid must stay stable across builds.
	/// </summary>
	[Guid("E006FAAD-3B25-46f7-B457-402CF4D5461A")]
	     [ComVisible(true)]
	     [ClassInterface(ClassInterfaceType.AutoDispatch)]
	
	public class TPYDataExport : TPYDataExportInterface
	{

		/// <summary>
		/// Returns all machine data types as a comma separated string.
		/// </summary>
		public string ExtractDatatypes()
		{
			string retVal = "";
			ArrayList datatypes = this.ExtractMachineDatatypes();
			foreach(string a in datatypes)
			{
				retVal = retVal + a + ",";
			}
			if(retVal.Length == 0)
			{
				return retVal;
			}
			// Drops the trailing comma; the length check above keeps an empty type list from
			// reaching Substring with a length of -1.
			return retVal.Substring(0,retVal.Length-1);
		}
		public ArrayList ExtractMachineDatatypes()
		{
			return this._tpyDocument.ExtractMachineDatatypes();
			
		}
		public XmlDocument ExtractSymbols(TPYAreaList areaList)
		{
			return this.ExtractSymbols(areaList,false,false);
		}

		public XmlDocument ExtractSymbols(TPYAreaList areaList, bool bFillDefaultValues)
		{
			this._convertedDocument = this._tpyDocument.ExtractSymbols(areaList,bFillDefaultValues,false);
			return this._convertedDocument;
		}
		public void ExtractSymbols(string areaListString, bool bDefaultValues,bool bSubSymbols)
		{
			// Each name is wrapped as "(DATATYPE:name)", so "A,B" becomes two area entries. The
			// resulting document is stored in the converted-document field and not returned.
			string[] areas = areaListString.Split(',');
			TPYAreaList areaList = new TPYAreaList();
			string decorationBegin = "(DATATYPE:";
			foreach(string a in areas)
			{
				areaList.Add(new TPYPropertyList(decorationBegin+a+")"));
			}
			this.ExtractSymbols(areaList,bDefaultValues,bSubSymbols);
		}

		/// <summary>
		/// Export TwinCAT TPY file structures to a xml document. 
		/// </summary>
		/// <param name="areaList">Elements to export.</param>
		/// <param name="bSubElements">Export also subelements of the structures.</param>
		/// <returns><see cref="System.Xml.XmlDocument"/> Result</returns>
		public XmlDocument ExtractSymbols(TPYAreaList areaList, bool bFillDefaultValues,bool bSubElements)
		{
			this._convertedDocument = this._tpyDocument.ExtractSymbols(areaList,bFillDefaultValues,bSubElements);
			return this._convertedDocument;
		}

		/// <summary>
		/// Generates a TPE XML document containing a PLC PIB with TPE specific data.
		/// </summary>
		/// <param name="tpyFilename">The name of the TPY file.</param>
		/// <param name="basePath">The base path of the XML Export Structure.</param>
		/// <param name="maxMessages">The amount of maximum messages.</param>
		public void GenerateMessageTask(string tpyFilename, string basePath, int maxMessages)
		{
			// The array bound is maxMessages - 1, so maxMessages must be at least 1; with 10 the
			// array is declared ARRAY[0..9] OF UDINT and collect_msg_max_msg is 10.
			string tpeDocumentString = "<PlcGivenDataInfo>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t<ProjectInfo>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t<Path/>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t<IsLibrary>0</IsLibrary>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t<Title/>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t<Author>TwinCAT TPE Import</Author>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t<Version>1.0</Version>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t<Description>Automatically created by TwinCAT TPE Import</Description>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t</ProjectInfo>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t<DataTypes/>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t<TaskInfos>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t<Task>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t<Name>collect_msg_task</Name>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t<CycleTime>100</CycleTime>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t<Priority>3</Priority>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t<Calls>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t\t<ProgramCall>COLLECT_MSG</ProgramCall>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t</Calls>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t</Task>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t</TaskInfos>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t<PouInfos>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t<Pou>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t<Name ReplaceExisting=\"1\" ReadOnly=\"0\">COLLECT_MSG</Name>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t<Interface><![CDATA[PROGRAM COLLECT_MSG\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\tVAR\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\tmsgCounter : UDINT;\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\t\tEND_VAR]]>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t</Interface>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t<Implementation>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t\t<ST/>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t</Implementation>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t</Pou>\t\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t</PouInfos>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t<Symbols/>\r\n" +
				"\t\t\t\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t<WorksheetInfos>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t<GlobalWorksheet>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t<Name ReplaceExisting=\"1\" ReadOnly=\"0\" Folder=\"\">Global_Variables_COLLECT_MSG</Name>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t<Interface><![CDATA[VAR_GLOBAL\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t\tcollect_msg_current_array : ARRAY[0.." + (maxMessages - 1).ToString() + "] OF UDINT;\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t\tcollect_msg_max_msg : UDINT := " + maxMessages.ToString() + ";\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\t\tcollect_msg_cur_index : UDINT;\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t\tEND_VAR]]></Interface>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t\t</GlobalWorksheet>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t\t</WorksheetInfos>\r\n" +
				"\t\t\t\t\t\t\t\t\t\t</PlcGivenDataInfo>";
			XmlDocument tpeDocument = new XmlDocument();
			// Only the extension is changed to ".tpe", whatever its case, and a name without an
			// extension gets ".tpe" appended.
			string tpeFilename = Path.ChangeExtension(tpyFilename, ".tpe");
			tpeDocument.LoadXml(tpeDocumentString);
			// The generated code goes into the empty ST element of the COLLECT_MSG POU, so the
			// template must keep exactly that one ST element.
			XmlNode stNode = tpeDocument.SelectSingleNode("//ST");
			GenerateMessageTaskCode(stNode, basePath, (uint)maxMessages);
			tpeDocument.Save(tpeFilename);
		}

		// Generates value setting code and control code.
		private void GenerateMessageTaskCode(XmlNode stNode, string basePath, uint maxMessages)
		{
			XmlDocument xmlDataEntry = stNode.OwnerDocument;
			StringWriter writer = new StringWriter();
			// The generated program first clears the whole array on every cycle, so only messages
			// active in the current cycle remain listed.
			writer.WriteLine("collect_msg_cur_index := 0;");
			writer.WriteLine("FOR collect_msg_cur_index := 0 TO collect_msg_max_msg - 1 BY 1 DO");
			writer.WriteLine("\tcollect_msg_current_array[collect_msg_cur_index] := 0;");
			writer.WriteLine("END_FOR;\n");
			writer.WriteLine("collect_msg_cur_index := 0;");
			// If the base path does not exist, the program only clears the array and never
			// collects any message.
			if(Directory.Exists(basePath))
			{
				string[] files = Directory.GetFiles(basePath, "*.xml", SearchOption.AllDirectories);
				if(files != null)
				{
					foreach(string file in files)
					{
						GenerateMessageTaskCodeInFiles(writer, file, maxMessages);
					}
				}
			}
			
			// The code is written as CDATA so that the "<" comparisons in the generated ST text
			// are not escaped.
			XmlCDataSection cdata = xmlDataEntry.CreateCDataSection(writer.ToString());
			stNode.AppendChild(cdata);
		}

		// Generates a single code block.
		private void GenerateMessageTaskCodeInFiles(StringWriter sw, string fileName, uint maxMessages)
		{
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.Load(fileName);
			// Every element carrying MSGID becomes one IF block. Its set-bit name can be null when
			// there is neither a BOOL VARTYPE nor a SETBIT child, and then the text is written as
			// "IF  = TRUE THEN".
			XmlNodeList msgidNodes = doc.SelectNodes("//*[@MSGID]");
			if(msgidNodes != null)
			{
				foreach(XmlNode msgidNode in msgidNodes)
				{
					sw.Write("IF ");
					sw.Write(GetMessageSetBitName(msgidNode));
					sw.WriteLine(" = TRUE THEN");
					// When the array is full, RETURN ends the task cycle, so messages from later
					// blocks are not collected in that cycle.
					sw.WriteLine("\tIF collect_msg_cur_index < collect_msg_max_msg THEN");
					sw.Write("\t\tcollect_msg_current_array[collect_msg_cur_index] := ");
					sw.Write(msgidNode.Attributes["MSGID"].Value);
					sw.WriteLine(";");
					sw.WriteLine("\t\tcollect_msg_cur_index := collect_msg_cur_index + 1;");
					sw.WriteLine("\tELSE");
					sw.WriteLine("\t\tRETURN;");
					sw.WriteLine("\tEND_IF;");
					sw.WriteLine("END_IF;");
				}
			}
		}

		// Returns the value of the AREA attribute searching in all parent nodes.
		private string GetAreaPath(XmlNode datatypeNode)
		{
			XmlAttribute areaNode = null;
			if(datatypeNode.Attributes != null)
				areaNode = datatypeNode.Attributes["AREA"];
			else
				areaNode = null;
			XmlNode parentNode;
			if(areaNode != null)
			{
				return areaNode.Value;
			}
			else
			{
				parentNode = datatypeNode;
				while( (parentNode = parentNode.ParentNode) != null)
				{
					return GetAreaPath(parentNode);
				}
			}	
			return null;
		}

		// Returns the last message ID number.
		private uint GetLastMsgID(string basePath)
		{
			// Starting at 1 means an empty folder or a file without MSGID still yields 1, never 0.
			uint max = 1, test = 1;
			if(Directory.Exists(basePath))
			{
				foreach(string file in Directory.GetFiles(basePath, "*.xml", SearchOption.AllDirectories))
				{
					test = GetLastMsgIDInFile(file);
					if(max < test) max = test;
				}
			}
			return max;
		}

		// Returns the last message ID number from a single file.
		private uint GetLastMsgIDInFile(string fileName)
		{
			uint max = 1, test = 1;
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.Load(fileName);
			foreach(XmlNode node in doc.SelectNodes("//*[@MSGID]"))
			{
				// UInt32.Parse throws on a non-numeric MSGID, which aborts the whole scan.
				test = UInt32.Parse(node.Attributes["MSGID"].Value);
				if(max < test) max = test;
			}
			return max;
		}

		// Returns the name string of the bit that has to be set for message processing.
		private string GetMessageSetBitName(XmlNode msgidNode)
		{
			string retString = null;
			XmlAttribute varType = msgidNode.Attributes["VARTYPE"];
			if(varType != null)
			{
				retString = GetSymbolNameByXML(msgidNode);
				// A global symbol name comes back with a leading "." such as ".Alarm1", and the
				// PLC code needs it without that dot.
				if(retString.StartsWith(".")) retString = retString.Substring(1, retString.Length - 1);
				if(varType.Value.Equals("BOOL"))
				{
					return retString;
				}
				else
				{
					// For a non-BOOL message the bit to test is its first child element marked
					// SETBIT, written as "symbol.child".
					XmlNode setNode = msgidNode.SelectSingleNode("child::*[@SETBIT]");
					if(setNode != null)
					{
						return retString + "." + setNode.Name;
					}
				}
			}
			return null;
		}


		/// <summary>
		/// Creates symbol-Name for Sub-Nodes/Sub-Symbols by DATENTRY XML-Node.
		/// </summary>
		/// <param name="symbolNode"><see cref="System.Xml.XmlNode">Symbol-Node</see></param>
		/// <returns><see cref="System.String">Actual Symbol-Name</see></returns>
		private string GetSubSymbolNameByXML(XmlNode symbolNode)
		{
			if(symbolNode.Attributes["index"]==null)
			{
				// The "Global." element marks global scope and is mapped to "." so that
				// GetSymbolNameByXML can stop and prefix it.
				if(symbolNode.Name.Equals("Global."))
				{
					return ".";
				}
				return symbolNode.Name;
			}
			// An indexed element becomes an array access, for example an element "Axis" with index
			// "2" becomes "Axis[2]".
			return symbolNode.Name+"["+symbolNode.Attributes["index"].Value+"]";
		}

		// Returns the full name of the symbol.
		private string GetSymbolNameByXML(XmlNode symbolNode)
		{
			string symbolName = this.GetSubSymbolNameByXML(symbolNode);
			string parentSymbolName = null;
			XmlNode currentNode = symbolNode.ParentNode;
			// Walks up to the "dataentry" element, which must be an ancestor; otherwise the walk
			// reaches the document node and then null and throws. Names are joined with "." as in
			// "A.B[1].C", and reaching the global marker gives ".B.C".
			while (! currentNode.Name.Equals("dataentry") )
			{
				parentSymbolName = this.GetSubSymbolNameByXML(currentNode);
				if(parentSymbolName.Equals(".")) return parentSymbolName + symbolName;
				symbolName = parentSymbolName + "." + symbolName;
				currentNode = currentNode.ParentNode;
			}
			return symbolName;
		}

		// Returns whether this node is the actual declaration of a PLC type definition.
		private bool IsRootDatatypeNode(XmlNode node)
		{
			XmlNode parentNode = node;
			XmlDocument doc = node.OwnerDocument;
			XmlAttribute parentNodeAttrib = null;
			// The node must carry a DATATYPE attribute. The node counts as a root only when no
			// ancestor carries the same DATATYPE value, so nested repeats of a type are exported
			// only once, inside their outer occurrence.
			string attribValue = node.Attributes["DATATYPE"].Value;
			while( (parentNode = parentNode.ParentNode) != doc)
			{
				parentNodeAttrib = parentNode.Attributes["DATATYPE"];
				if( parentNodeAttrib != null && parentNodeAttrib.Value.Equals( attribValue ) )
				{
					return false;
				}
			}
			return true;
		}
		
		/// <summary>
		/// Loads TwinCAT TwinCAT TPY file structures from a file.
		/// </summary>
		/// <param name="inStream"><see cref="System.IO.Stream"/> reader</param>
		public void LoadTPYData(Stream inStream)
		{
			this._tpyDocument = new TPYDocument();
			this._tpyDocument.Load(inStream);
		}
		public void LoadTPYData(string fileName)
		{
			// If loading throws, Close is skipped and the file stays open until the stream is
			// finalised.
			FileStream fs = new FileStream( fileName, FileMode.Open);
			this.LoadTPYData( (Stream)fs );
			fs.Close();
		}

		/// <summary>
		/// Writes the exported structure to a XML-file.
		/// </summary>
		/// <param name="basePath">The path to save to.</param>
		/// <param name="selectedAreasString">A string containing all data types.</param>
		public void SaveExportedStructure(string basePath, string selectedAreasString)
		{
			// Declaration of variables.
			//
			XmlDocument newDatatypeDoc = null;
			XmlDocumentMap xmlDocMap = new XmlDocumentMap();
			
			XmlNode docNode = null;
			XmlNode node = null;
			XmlNode parentNode = null;
			XmlNode root = null;
			XmlAttribute newDatatypeDocVarnameAtt = null;
			XmlAttribute varindexAtt = null;
			Stack nodes = new Stack();
			bool bMatches = false;

			string[] selectedAreas = selectedAreasString.Split(',');
			
			//
			// Begin
			// For all selected data types.
			//
			foreach (string selectedArea in selectedAreas)
			{
				// Search all nodes of this data type.
				//
				foreach(XmlNode areaNode in this._convertedDocument.SelectNodes("//*[@DATATYPE='"+selectedArea+"']"))
				{
					if(this.IsRootDatatypeNode(areaNode))
					{
						// Only store the first node with each data type as root element.
						//
						// 1. Retrieve the xml document containing this data type.
						// 2. Retrieve all parent nodes of the converted document and store in a stack.
						// 3. Remove the two topmost nodes (the document and its root element).
						// 4. Retrieve the corresponding xml document element.
						// 5. For all nodes on the stack check if the element tree contains such an element.
						// 6. If the element does not exist already, in the xml doc, create it. 
						// 7. Append the element to the xml-doc-tree.
						//
						newDatatypeDoc = xmlDocMap.GetDocument(selectedArea);
						docNode = areaNode;
						while( (docNode = docNode.ParentNode) != null)
						{
							// The stack ends with the document node on top, so popping yields the
							// ancestors from the outermost one down to the parent.
							nodes.Push(docNode);
						}
						if(nodes.Count > 0)
						{
							// Remove the document and its root element.
							//
							nodes.Pop();
							nodes.Pop();
						}
						node = newDatatypeDoc.DocumentElement;
						while(nodes.Count != 0)
						{
							bMatches = false;
							parentNode = (XmlNode)nodes.Pop();
							foreach(XmlNode child in node.ChildNodes)
							{
								if(child.Name.Equals(parentNode.Name))
								{
									// Elements with the same name are only treated as the same
									// element when neither has an index or their index values
									// match. A same-named child without an index while the source
									// has one makes Value throw.
									varindexAtt = parentNode.Attributes["index"];
									if(varindexAtt == null)
									{
										root = child;
										bMatches = true;
										break;
									}
									else
									{
										newDatatypeDocVarnameAtt = child.Attributes["index"];
										if(newDatatypeDocVarnameAtt.Value.Equals(varindexAtt.Value)) 
										{
											root = child;
											bMatches = true;
											break;
										}
									}
								}
							}
							if(!bMatches)
							{
								// A shallow import copies only the element and its attributes, so
								// the path is rebuilt without dragging in sibling subtrees.
								root = newDatatypeDoc.ImportNode( parentNode, false );
								node.AppendChild(root);
							}
							node = root;
						}
						root = newDatatypeDoc.ImportNode(areaNode,true);
						node.AppendChild(root);
					}                    
				}
			}

            // Save the map in the given basepath and set the generated message Ids.
            xmlDocMap.Save(basePath);
            // Message IDs are assigned only after the files are saved, because SetMsgIDs reloads
            // them from disk.
            this.SetMsgIDs(basePath);
		}

		/// <summary>
		/// Sets a message ID for generated symbols.
		/// </summary>
		/// <param name="fileName">The XML file to store.</param>
		private void SetGeneratedMsgIDsInFile(string fileName)
		{
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.Load(fileName);
			XmlAttribute msgAttr = null;
			XmlNodeList nodes = doc.SelectNodes("/dataentry/descendant::*");
			object currMsgIDObj = null;
			foreach(XmlNode node in nodes)
			{
				// The lookup uses the full symbol name, so a generated file receives the same ID
				// that its MSG definition got in SetMsgIDs.
				currMsgIDObj = this._msgIDs[GetSymbolNameByXML(node)];
				if(currMsgIDObj != null)
				{
					msgAttr = doc.CreateAttribute("MSGID");
					msgAttr.Value = currMsgIDObj.ToString();
					node.Attributes.Append(msgAttr);
				}
			}
			doc.Save(fileName);
		}

		/// <summary>
		/// Sets the message IDs (MSGID attribute) 
		/// to distinct identifiers for all symbols. 
		/// </summary>
		/// <param name="basePath">The path to insert the message IDs</param>
		private void SetMsgIDs(string basePath)
		{
			// IDs are created only when a MSG subfolder exists; without it _msgIDs stays empty and
			// no generated file is changed.
			string msgIDPath = basePath+"\\MSG";
            this._msgIDs = new Hashtable();

			// Create all MSG[ID] nodes in the given document, as well as the 
			//MSGID attributes based on a distinct ID.
			//
			if (Directory.Exists(msgIDPath))
			{
				// Initialise message ID generator.
				MessageIDGenerator.SetInitialID(GetLastMsgID(msgIDPath));

				foreach (string file in Directory.GetFiles(msgIDPath, "*.xml", SearchOption.AllDirectories))
				{
					SetMsgIDsInFile(file);                   
				}

                // Create all MSGID attributes based on a distinct ID
                MessageIDGenerator.Reset();
                foreach (string file in Directory.GetFiles(basePath, "*.xml", SearchOption.AllDirectories))
                {
                    // Any path containing "MSG" is skipped, including folder names, because those
                    // files were handled in the loop above.
                    if (file.Contains("MSG") == false)
                    {
                        SetGeneratedMsgIDsInFile(file);
                    }
                }
			} 
		}

		// Sets the variable IDs in a loaded XML document.
		private void SetMsgIDsInXmlDocument(XmlDocument xmlDocument)
		{
			XmlAttribute msgidAttr = null;
			XmlNodeList childNodes = null;
			object msgIDObj = null;
			uint id = 0;
			string symbolName = null;
			// A message element that is not BOOL either has a SETBIT child, and then the element
			// itself gets one ID, or it has none, and then each non-MSG child gets its own ID.
			// Existing MSGID attributes are never changed, and reusing the _msgIDs entry gives a
			// symbol the same ID across files.
			foreach (XmlNode node in xmlDocument.SelectNodes("//*[@DATATYPE='MSG']"))
			{
				// BOOL-Type does not have childs
				//
				if(node.Attributes["VARTYPE"] != null && node.Attributes["VARTYPE"].Value.Equals("BOOL") )
				{
					symbolName = GetSymbolNameByXML(node);
					if(node.Attributes["MSGID"] == null)
					{
						msgidAttr = xmlDocument.CreateAttribute("MSGID");
						msgIDObj = this._msgIDs[symbolName];
						if(msgIDObj == null)
						{
							id = MessageIDGenerator.GetInstance().NextID();
							msgidAttr.Value = id.ToString();
							node.Attributes.Append(msgidAttr);
							this._msgIDs.Add(symbolName,id);
						}
						else
						{
							msgidAttr.Value = msgIDObj.ToString();
							node.Attributes.Append(msgidAttr);
						}
					}
				}
				else
				{
					childNodes = node.ChildNodes;
					if(node.SelectSingleNode("child::*[@SETBIT]") == null)
					{
						foreach(XmlNode childNode in childNodes)
						{
							symbolName = GetSymbolNameByXML(childNode);
							if(childNode.Attributes["MSGID"] == null)
							{
								// There shall be no point in doing a message id 
								// for the symbol "MSG"
								//
								if (childNode.Attributes["DATATYPE"] == null ||
									!childNode.Attributes["DATATYPE"].Value.Equals("MSG"))
								{
									msgidAttr = xmlDocument.CreateAttribute("MSGID");
									msgIDObj = this._msgIDs[symbolName];
									if(msgIDObj == null)
									{
										id = MessageIDGenerator.GetInstance().NextID();
										msgidAttr.Value = id.ToString();
										childNode.Attributes.Append(msgidAttr);
										this._msgIDs.Add(symbolName,id);
									}
									else
									{
										msgidAttr.Value = msgIDObj.ToString();
										childNode.Attributes.Append(msgidAttr);
									}
								}
							}
						}
						continue;
					}
					symbolName = GetSymbolNameByXML(node);
					if(node.Attributes["MSGID"] == null)
					{
						msgidAttr = xmlDocument.CreateAttribute("MSGID");
						msgIDObj = this._msgIDs[symbolName];
						if(msgIDObj == null)
						{
							id = MessageIDGenerator.GetInstance().NextID();
							msgidAttr.Value = id.ToString();
							node.Attributes.Append(msgidAttr);
							this._msgIDs.Add(symbolName,id);
						}
						else
						{
							msgidAttr.Value = msgIDObj.ToString();
							node.Attributes.Append(msgidAttr);
						}
					}
					continue;

				}
			}        
		}

		// Sets one message ID node in the given file.
		private void SetMsgIDsInFile(string xmlFilename)
		{
			XmlDocument xmlDocument = new XmlDocument();
			xmlDocument.XmlResolver = null;
			xmlDocument.Load(xmlFilename);
			this.SetMsgIDsInXmlDocument(xmlDocument);
			xmlDocument.Save(xmlFilename);
		}
      
        /// <summary>
        /// Auxiliary-Function for writing an xml file.
        /// </summary>
        /// <param name="areaListString">List of type-decorations.</param>
        /// <param name="basePath">path to xml file.</param>
        /// <remarks>set exportDeep to false.</remarks>
        public void WriteXmlData(string areaListString, string basePath)
        {
            this.ExtractSymbols(areaListString, false, false);
            this.SaveExportedStructure(basePath, areaListString);
        }
        /// <summary>
        /// Auxiliary-Function for writing an xml file.
        /// </summary>
        /// <param name="areaListString">List of type-decorations.</param>
        /// <param name="basePath">path to xml file.</param>
        /// <param name="bDefaultValues">set initial values.</param>
        /// <param name="bSubElements">export subsymbols</param>
        public void WriteXmlData(string areaListString, string basePath, bool bDefaultValues, bool bSubElements)
        {
            this.ExtractSymbols(areaListString, bDefaultValues, bSubElements);
            this.SaveExportedStructure(basePath, areaListString);
        }

		public XmlDocument ConvertedDocument
		{
			get
			{
				return this._convertedDocument;
			}
		}
		public TPYDocument TpyDocument
		{
			get
			{
				return this._tpyDocument;
			}
			set
			{
				this._tpyDocument = value;
			}
		}
		private TPYDocument _tpyDocument;
		private XmlDocument _convertedDocument;
        private Hashtable _msgIDs;



	}

	/// <summary>
	/// Settings-class for TPE Export.
	/// </summary>
	class TPYExportSettings
	{
		public bool ExportDeep
		{
			get
			{
				return this._bExportDeep;
			}
			set
			{
				this._bExportDeep = value;
			}
		}
		public bool FillDefaultValues
		{
			get{
				return this._bFillDefaultValues;
			}
			set
			{
				this._bFillDefaultValues = value;
			}
		}
		private bool _bExportDeep;
		private bool _bFillDefaultValues;
	}
	class TPYFileNotVaildException : System.Exception
	{
		public TPYFileNotVaildException(string message):base(message){}
	} 
	class TPYTypeNotFoundException : System.Exception
	{
		public TPYTypeNotFoundException(string message,string decoration):base(message)
		{
			System.Console.WriteLine("Type not Found: "+decoration);
		}
	} 
    public class MessageIDInitialiseException : System.Exception
    {
        public MessageIDInitialiseException(string message):base(message){}
    }

}
