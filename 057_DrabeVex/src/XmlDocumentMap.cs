/*
 * Maps area keys to XML documents, each rooted at an empty <dataentry/> element created on first
 * request. Save writes each document to basePath\key\key.xml. When that file already exists, Save
 * first merges the file into the in-memory document. The merge adds nothing new: where paths
 * match, it copies missing attributes and replaces single text values with the ones from the file,
 * then saves over the file.
 */
using System.Collections;
using System.IO;
using System.Xml;

namespace DrabeVex
{
	internal class XmlDocumentMap : Hashtable
	{
		private string CreateXPath (XmlNode xmlNode, bool selectParent)
		{
			XmlNode tmpXmlNode = null;
			if (selectParent) {
				tmpXmlNode = xmlNode.ParentNode;
			}
			else {
				tmpXmlNode = xmlNode;
			}

			XmlAttribute indexAttribute = null;
			string returnString = "";
			string tmpString = null;
			while (tmpXmlNode.NodeType != XmlNodeType.Document) {
				tmpString = "/" + tmpXmlNode.Name;
				if (tmpXmlNode.Attributes != null) {
					indexAttribute = tmpXmlNode.Attributes ["index"];
					if (indexAttribute != null) {
						tmpString += "[@index=\"" + indexAttribute.Value + "\"]";
					}
				}
				returnString = tmpString + returnString;
				tmpXmlNode = tmpXmlNode.ParentNode;
			}
			return returnString;
		}



		internal XmlDocument GetDocument (string areaString)
		{
			XmlDocument doc = (XmlDocument) this[areaString];
			if (doc == null) {
				doc = new XmlDocument ();

				// Load basic xml document
				doc.LoadXml ("<dataentry/>");

				// The document is stored under the key, so later calls with that key return the
				// same instance.
				this[areaString] = doc;
			}
			return doc;
		}



		private void MergeXMLTrees (XmlNode srcNode, XmlNode destNode)
		{
			string srcPath = CreateXPath (srcNode, false);
			XmlNode destTree = null;
			try {
				// Text nodes reached through the recursion yield a "#text" step, which is not a
				// valid XPath and throws. The catch turns that into "not found".
				destTree = destNode.SelectSingleNode (srcPath);
			}
			catch {
				destTree = null;
			}
			if (destTree != null) // Tag already exists
			{
				XmlAttribute newAttribute = null;
				if (srcNode.Attributes != null) {
					foreach (XmlAttribute attribute  in srcNode.Attributes) {
						if (destTree.Attributes [attribute.Name] == null) {
							newAttribute = (XmlAttribute) destTree.OwnerDocument.ImportNode (attribute, false);
							destTree.Attributes.Append (newAttribute);
						}
					}
				}
			}
			if (srcNode.HasChildNodes) {
				XmlNodeList childNodeList = srcNode.ChildNodes;
				if (childNodeList.Count == 1 && childNodeList [0].NodeType == XmlNodeType.Text) // Only text node
				{
					if (destTree != null && destTree.FirstChild != null && destTree.FirstChild.NodeType == XmlNodeType.Text) {
						// The value from the existing file overwrites the in-memory text at the
						// same path.
						destTree.FirstChild.Value = childNodeList [0].Value;
					}
				}
				else // Several nodes
				{
					foreach (XmlNode childNode  in childNodeList) {
						// Children are merged by their own absolute paths, so they are found
						// anywhere in the destination document, not only under destTree.
						MergeXMLTrees (childNode, destNode);
					}
				}
			}
		}



		internal void Save (string basePath)
		{
			XmlDocument doc = null;
			string groupName = null;
			string fileName = null;

			foreach (DictionaryEntry docEntry  in this) {
				doc = (XmlDocument) docEntry.Value;
				groupName = (string) docEntry.Key;

				// CreateDirectory also succeeds when the directory already exists.
				Directory.CreateDirectory (basePath + @"\" + groupName);

				fileName = basePath + @"\" + groupName + @"\" + groupName + ".xml";
				if (!File.Exists (fileName)) {
					doc.Save (fileName);
				}
				else {
					XmlDocument existDoc = new XmlDocument ();
					existDoc.Load (fileName);
					// Merges from the first child of each document, then saves the in-memory
					// document.
					MergeXMLTrees (existDoc.FirstChild, doc.FirstChild);
					doc.Save (fileName);
				}
			}
		}
	}
}
