/*
 * Loads a TPY project file as XML and builds a new document rooted at dataentry from its symbols.
 * ExtractSymbols drives the work. extractSelectedTypes picks data types whose properties match the
 * area list, and findContainingTypes widens them to every type that holds them.
 * extractSelectedSymbols then takes the matching symbols plus the symbols of those types. Each
 * symbol name is split at dots into nested elements, and the symbol fills its leaf element through
 * its own methods. ExtractMachineDatatypes and getSymbolNameList are separate read-only queries
 * over the same loaded XML.
 */
using System;
using System.Xml;
using System.Collections;
using System.Resources;
using System.IO;

namespace DrabeVex
{
    public class TPYDocument : XmlDocument
    {
        private bool _bFillDefaultValues = false;

        public TPYDocument()
            : base()
        {
        }

        public TPYDocument(Stream xmlStream)
            : base()
        {
            try
            {
                // Clearing the resolver before Load stops external DTDs and entities from being
                // fetched while the stream is parsed.
                XmlResolver = null;
                base.Load(xmlStream);
            }
            catch (Exception)
            {
                // Any failure, whether in reading or in parsing, surfaces as this one exception
                // type, and the inner exception is not kept.
                throw new TPYFileNotVaildException("TPY file could not be parsed");
            }
        }

        public ArrayList ExtractMachineDatatypes()
        {
            ArrayList typeList = new ArrayList();
            XmlNodeList machineNodeList = null;

            // Matches DATATYPE properties at any depth, in symbols and data types alike.
            machineNodeList = SelectNodes("//Properties/Property[Name=\"DATATYPE\"]");
            XmlNode valueNode = null;

            foreach (XmlNode machinePropertyNode in machineNodeList)
            {
                valueNode = machinePropertyNode.SelectSingleNode("Value");
                // Each Value text is kept once, in first-seen order; values A, B, A give [A, B].
                if (!typeList.Contains(valueNode.FirstChild.Value))
                    typeList.Add(valueNode.FirstChild.Value);

            }

            return typeList;
        }

        /// <summary>
        /// With an area list, keeps the symbols whose own Properties match it and then adds every
        /// symbol whose type is in typeList. Symbols without a Properties child can then come in
        /// only through their type. Without an area list, every symbol is returned.
        /// </summary>
        private TPYSymbolList extractSelectedSymbols(TPYAreaList areaList, TPYTypeList typeList)
        {
            TPYSymbolList symbolList = new TPYSymbolList();

            string findSymbolString = "/PlcProjectInfo/Symbols/Symbol";

            XmlNode propertyNode = null;
            XmlNodeList symbolNodeList = SelectNodes(findSymbolString);

            if (areaList != null)
            {
                foreach (XmlNode symbolNode in symbolNodeList)
                {
                    propertyNode = symbolNode.SelectSingleNode("Properties");
                    if (propertyNode != null)
                        if (areaList.MatchesPropertyTree(propertyNode))
                            symbolList.Add(new TPYSymbol(symbolNode, true));
                }

                symbolList.AddRange(findSymbolsByType(typeList));
                return symbolList;

            }
            else // areaList == null, select all Symbols
            {
                foreach (XmlNode symbolNode in symbolNodeList)
                {
                    symbolList.Add(new TPYSymbol(symbolNode, true));
                }
            }

            return symbolList;
        }

        // returns null if areaList is null
        private TPYTypeList extractSelectedTypes(TPYAreaList areaList)
        {
            if (areaList == null)
                return null;

            XmlNodeList typeNodeList = null;
            TPYTypeList typeList = new TPYTypeList();

            // Only types that carry a DATATYPE property, on themselves or on a SubItem, are
            // candidates; the area test below decides which of them stay.
            string findTypeString = "/PlcProjectInfo/DataTypes/DataType[Properties/Property/Name='DATATYPE' or SubItem/Properties/Property/Name='DATATYPE']";

            typeNodeList = SelectNodes(findTypeString);

            XmlNode subPropertyNode = null;

            foreach (XmlNode typeNode in typeNodeList)
            {
                subPropertyNode = typeNode.SelectSingleNode("Properties");
                if (subPropertyNode != null)
                {
                    // The top-level Properties are tested first. The first SubItem/Properties is
                    // tried only when top-level Properties exist and do not match, so a type with
                    // no top-level Properties is never taken.
                    if (areaList.MatchesPropertyTree(subPropertyNode))
                        typeList.AddXmlNode(typeNode);
                    else
                    {
                        subPropertyNode = typeNode.SelectSingleNode("SubItem/Properties");
                        if (subPropertyNode != null)
                            if (areaList.MatchesPropertyTree(subPropertyNode))
                                typeList.AddXmlNode(typeNode);
                    }

                }
            }
            // The direct matches are widened to every data type that contains them, directly or
            // through nesting.
            return findContainingTypes(typeList);
        }

        public XmlDocument ExtractSymbols(TPYAreaList areaList, bool bFillDefaultValues, bool bSubElements)
        {
            // These settings are static, so they stay set after this call returns;
            // FillDefaultValues is read again for each new leaf below.
            TPYTools.Settings.FillDefaultValues = bFillDefaultValues;
            TPYTools.Settings.ExportDeep = bSubElements;

            XmlDocument resultDocument = new XmlDocument();
            resultDocument.LoadXml("<dataentry></dataentry>");

            // This is null when areaList is null; in that case every symbol is taken and
            // AddSubNodes receives a null type list.
            TPYTypeList datatypeList = extractSelectedTypes(areaList);

            TPYSymbolList symbolList = extractSelectedSymbols(areaList, datatypeList);

            string symbolName = null;
            string xpath = null;
            string[] nameElements = null;
            string[] tmpArr = null;
            string nameElement = null;

            XmlNode newNode = null;
            XmlNode newSubNode = null;
            XmlNode subNode = null;
            XmlNode rootNode = null;
            XmlAttribute typeAttribute = null;
            XmlAttribute lengthAttribute = null;

            int i = 0;

            foreach (TPYSymbol symbol in symbolList)
            {
                // The counter starts at 0, so output runs from "Sym 0 of N" to "Sym N-1 of N".
                Console.WriteLine("Sym " + (i++) + " of " + symbolList.Count);
                symbolName = symbol.Name;

                // A leading dot marks a global: ".MAIN.x" becomes ["Global.", "MAIN", "x"], while
                // "MAIN.x" becomes ["MAIN", "x"].
                if (symbolName.StartsWith("."))    //global variables
                {
                    tmpArr = symbolName.Substring(1).Split('.');
                    nameElements = new string[tmpArr.Length + 1];
                    nameElements[0] = "Global.";

                    for (int j = 1; j < nameElements.Length; j++)
                        nameElements[j] = tmpArr[j - 1];
                }
                else  // subelement of application
                    nameElements = symbolName.Split('.');

                xpath = "/dataentry";  // starting path

                rootNode = resultDocument.SelectSingleNode(xpath);

                // Walks down the existing path. At the first missing element the whole remaining
                // chain is built at once, and later iterations just find those new nodes. If the
                // full path already exists, nothing is added for this symbol.
                for (int index = 0; index < nameElements.Length; index++)
                {
                    nameElement = nameElements[index];
                    xpath = xpath + "/" + nameElement;

                    subNode = resultDocument.SelectSingleNode(xpath);
                    if (subNode == null)  // no node with this name exists, create it
                    {
                        newNode = resultDocument.CreateNode(XmlNodeType.Element, nameElement, "");
                        newSubNode = newNode;

                        // add missing subnodes
                        for (int subIndex = index + 1; subIndex < nameElements.Length; subIndex++)
                        {
                            nameElement = nameElements[subIndex];
                            newSubNode = newSubNode.AppendChild(resultDocument.CreateNode(XmlNodeType.Element, nameElement, ""));
                        }

                        // copy attributes from symbol node to new node
                        typeAttribute = resultDocument.CreateAttribute("VARTYPE");
                        // The VARTYPE and VARLENGTH attributes and the symbol properties all go on
                        // the deepest new node, the one named by the last name part.
                        typeAttribute.Value = symbol.TypeName;
                        
                        lengthAttribute = resultDocument.CreateAttribute("VARLENGTH");
                        lengthAttribute.Value = symbol.TypeSize.ToString();

                        // we consider all symbol properties (formerly only system comment)
                        symbol.AppendProperties(newSubNode);

                        if (TPYTools.Settings.FillDefaultValues)
                        {
                            symbol.FillDefaultValues(newSubNode);
                        }

                        newSubNode.Attributes.Append(typeAttribute);
                        newSubNode.Attributes.Append(lengthAttribute);

                        // The branch is attached under the deepest existing ancestor only after
                        // its leaf is filled.
                        rootNode.AppendChild(newNode);

                        // Sub-elements are added once the branch is in the document; they receive
                        // the selected type list and the area list.
                        symbol.AddSubNodes(newSubNode, resultDocument, datatypeList, areaList);

                    }
                    else
                        rootNode = subNode;

                }

            }

            return resultDocument;

        }

        // collects all datatypes which contain the types of baseList (recursively)
        // and returns the list of these datatypes
        private TPYTypeList findContainingTypes(TPYTypeList baseList)
        {
            string findBaseString = "/PlcProjectInfo/DataTypes/DataType[SubItem/Type/@Decoration='";
            string findArrayBaseString = "Type/@Decoration='";
            string findString = null;
            XmlNodeList foundNodeList = null;
            TPYTypeList typeList = new TPYTypeList(baseList);

            // For each base type T, the query finds data types that have a SubItem of type T or
            // whose own Type is T, as for arrays of T. Example: A matches, B has a SubItem of A
            // and C a SubItem of B. The first pass adds B, the recursive call adds C, and a
            // further call adds nothing and returns. The Decoration is placed between single
            // quotes unescaped.
            foreach (TPYType searchType in baseList)
            {
                findString = findBaseString + searchType.Decoration + "' or " +
                             findArrayBaseString + searchType.Decoration + "']";

                foundNodeList = SelectNodes(findString);


                // check the typelist with new matching datatypes for the lastly added datatype

                // AddTypeList returns false, if no new (not contained) types has been added
                // -> recursion can be canceled
                if (typeList.AddTypeList(new TPYTypeList(foundNodeList)))
                    typeList = findContainingTypes(typeList);   // this also works when typeList is empty ! 

            }
            return typeList;
        }

        private TPYSymbolList findSymbolsByType(TPYTypeList typeList)
        {
            TPYSymbolList symbolList = new TPYSymbolList();
            string basePath = "/PlcProjectInfo/Symbols/Symbol[Type/@Decoration='";
            string symbolPath = null;
            XmlNodeList symbolNodeList = null;

            // Symbols are added type by type, in typeList order, matched on Type Decoration.
            foreach (TPYType tmpType in typeList)
            {
                symbolPath = basePath + tmpType.Decoration + "']";
                symbolNodeList = SelectNodes(symbolPath);
                symbolList.AddXmlNodeList(symbolNodeList);
            }

            return symbolList;
        }

        public ArrayList getSymbolNameList()
        {
            XmlNodeList symbolNodeList = SelectNodes("/PlcProjectInfo/Symbols/Symbol");
            if (symbolNodeList == null)
                return null;

            ArrayList nameList = new ArrayList(symbolNodeList.Count);
            string name = null;

            foreach (XmlNode symbolNode in symbolNodeList)
            {
                // Each symbol must have a Name child with text; the names keep document order.
                name = symbolNode.SelectSingleNode("Name").FirstChild.Value;
                nameList.Add(name);
            }
            return nameList;
        }

    }
}
