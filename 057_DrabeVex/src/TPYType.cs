/*
 * Wraps a DataType element and expands it into output elements of the export document. Structures
 * are expanded member by member: undecorated or STRING members become leaf elements with VARTYPE,
 * VARLENGTH and property attributes, while decorated members are resolved by Decoration and
 * expanded recursively. Arrays are expanded by AddArraySubNodes, which writes one element per
 * index into a parent node using index ranges from rangeContainer. Nested arrays recurse through
 * AddArrayElementSubNodes with the depth raised by one. AddSubNodes is the entry point for a
 * member type and carries an AREA path that each AREA property extends with a slash.
 */
using System;
using System.Collections.Generic;

namespace DrabeVex
{
    class TPYType : TPYNode 
    {
        public TPYType(System.Xml.XmlNode typeNode) : base(typeNode) { }
        
        /// <summary>
        /// Fills one array element according to the element type. Simple, string and enum elements
        /// get nothing here, and structures get their properties and an unfiltered member
        /// expansion. Nested arrays are expanded into arrayElementNode itself at the next depth of
        /// rangeContainer.
        /// </summary>
        private void AddArrayElementSubNodes(System.Xml.XmlNode arrayElementNode,
                                System.Xml.XmlDocument document, 
                                string symbolName,
                                TPYIndexRangeContainer rangeContainer, 
                                string areaPath, 
                                int arrayDepth)
        {
            TPYType type = null;

            switch(SubTypeId)
            {
                case TPYTypeId.SIMPLE:
                    return;
                case TPYTypeId.STRING:
                    return;
                case TPYTypeId.ENUM:
                    return;
                case TPYTypeId.STRUCT:
                    type = this.SubType;                
                    // Properties of the structure type go onto the element before its members are
                    // added. AREA is excluded and is instead set by AddStructSubNodes from the
                    // type's own AREA property.
                    TPYTools.AppendProperties(type.XmlNode, arrayElementNode);
                    type.AddStructSubNodes(arrayElementNode, areaPath, document);
                    return;
                case TPYTypeId.ARRAY:
                    // The prefix increment selects the next entry of rangeContainer, so an array
                    // of arrays reads its inner index ranges from depth 1, then 2, and so on. The
                    // element's own attributes are passed as those to copy, so inner elements
                    // inherit them and then override index, VARTYPE and VARLENGTH with their own
                    // values.
                    this.SubType.AddArraySubNodes(arrayElementNode, arrayElementNode.Attributes, symbolName, document, rangeContainer, areaPath, ++arrayDepth);
                    return;
                default:
                    throw new NotImplementedException("Array subelements could not be added");
            }
        }

        /// <summary>
        /// Adds the subnodes from the caller as parent node.
        /// Subnodes will be array elements according to the parameter Dimensions.
        /// </summary>
        /// <param name="parentNode"></param>
        /// <param name="xmlAttributes">Attributes from the parent node</param>
        /// <param name="symbolName">Name of the symbol of the parent node</param>
        /// <param name="xmlDocument"></param>
        /// <param name="rangeContainer"></param>
        /// <param name="areaPath"></param>
        public void AddArraySubNodes(System.Xml.XmlNode parentNode, System.Xml.XmlAttributeCollection xmlAttributes, string symbolName, System.Xml.XmlDocument xmlDocument, TPYIndexRangeContainer rangeContainer, string areaPath, int arrayDepth)
        {
            string index = null;
            System.Xml.XmlNode arrayElement = null;
            System.Xml.XmlAttribute indexAttribute = null, vartype = null, varlength = null, attribute = null;
            // rangeList holds one entry per dimension for this nesting depth, and each entry is a
            // list of ranges with StartxIndex and Length, so a dimension can be covered by several
            // runs of indices. A count of 1 or 2 selects the one- or two-dimensional path; any
            // other count takes the three-dimensional path, which reads rangeList[2].
            TPYIndexRangeListArray rangeList = rangeContainer[arrayDepth];

            // Elements are produced in row-major order: first-dimension indices in the outer
            // loops, with the last dimension varying fastest.
            for (int i = 0; i < rangeList[0].Count; i++)
            {                          

                for (int k = 0; k < rangeList[0][i].Length; k++)
                {
                    // For a range starting at 3 with Length 2, k = 0 and k = 1 give the
                    // first-dimension indices "3" and "4".
                    index = (rangeList[0][i].StartxIndex + k).ToString();

                    //Dim = 1
                    if (rangeList.Count == 1)
                    {
                        // Each element is named after the symbol, so all array elements share one
                        // element name and differ only by their index attribute.
                        arrayElement = xmlDocument.CreateNode("element",symbolName,"");

                        // The caller's attributes are copied first so that the index, VARTYPE and
                        // VARLENGTH appended afterwards replace any same-named copy, since Append
                        // drops an existing attribute with that name.
                        foreach (System.Xml.XmlAttribute att in xmlAttributes)
                        {
                            attribute = xmlDocument.CreateAttribute(att.Name);
                            attribute.Value = att.Value;
                            arrayElement.Attributes.Append(attribute);
                        }

                        indexAttribute = xmlDocument.CreateAttribute("index");
                        indexAttribute.Value = index;
                        // Cleared once used; the next iteration rebuilds index from StartxIndex
                        // and k.
                        index = "";
                        arrayElement.Attributes.Append(indexAttribute);

                        vartype = xmlDocument.CreateAttribute("VARTYPE");
                        varlength = xmlDocument.CreateAttribute("VARLENGTH");
                        // A decorated subtype supplies its Name and its BitSize-based size. An
                        // elementary subtype falls back to its type text and the PLC size table,
                        // so an element type text of "INT" yields VARTYPE "INT" and VARLENGTH "2".
                        if (this.SubType != null)
                        {                            
                            vartype.Value = this.SubType.Name;
                            varlength.Value = this.SubType.TypeSize.ToString();
                        }
                        else
                        {
                            vartype.Value = this.SubTypeName;
                            varlength.Value = TPYTools.getPLCTypeSize(this.SubTypeName).ToString();
                        }

                        arrayElement.Attributes.Append(vartype);
                        arrayElement.Attributes.Append(varlength);
                        

                        // Children are added before any default text, and AddArrayElementSubNodes
                        // adds none for string or simple subtypes, so an element never gets both
                        // children and a default value.
                        this.AddArrayElementSubNodes(arrayElement, xmlDocument, symbolName, rangeContainer, areaPath, arrayDepth);

                        // Only string and simple element types get a placeholder: "" for strings
                        // and "0" otherwise; structures, enums and nested arrays get none.
                        if (TPYTools.Settings.FillDefaultValues)
                        {
                            if(this.SubTypeId == TPYTypeId.STRING || this.SubTypeId == TPYTypeId.SIMPLE)
                            {
                                if (SubTypeId == TPYTypeId.STRING)
                                {
                                    TPYTools.FillDefaultValues(arrayElement, true);
                                }
                                else
                                {
                                    TPYTools.FillDefaultValues(arrayElement, false);
                                }
                            }
                        }
                        
                        // The element is appended only after it is fully built, so any nested
                        // array elements are already inside it.
                        parentNode.AppendChild(arrayElement);                        
                    }

                    //Dim = 2
                    else
                    {
                        // indexCopy keeps the first-dimension index, so each second-dimension
                        // value is appended to it afresh: "3" becomes "3,0", then "3,1".
                        string indexCopy = index;
                        for (int j = 0; j < rangeList[1].Count; j++)
                        {
                            for (int l = 0; l < rangeList[1][j].Length; l++)
                            {
                                index = indexCopy;
                                index = index + "," + (rangeList[1][j].StartxIndex + l);

                                if (rangeList.Count == 2)
                                {
                                    arrayElement = xmlDocument.CreateNode("element",symbolName,"");
                                    
                                    foreach (System.Xml.XmlAttribute att in xmlAttributes)
                                    {
                                        attribute = xmlDocument.CreateAttribute(att.Name);
                                        attribute.Value = att.Value;
                                        arrayElement.Attributes.Append(attribute);
                                    }

                                    indexAttribute = xmlDocument.CreateAttribute("index");
                                    indexAttribute.Value = index;
                                    // Reset to the first-dimension prefix after use; the next
                                    // inner iteration rebuilds the pair from it.
                                    index = indexCopy;
                                    arrayElement.Attributes.Append(indexAttribute);
                                    vartype = xmlDocument.CreateAttribute("VARTYPE");
                                    // As in the one-dimensional case, a subtype without a
                                    // Decoration falls back to SubTypeName and the PLC size
                                    // table.
                                    vartype.Value = this.SubType != null ? this.SubType.Name : this.SubTypeName;
                                    varlength = xmlDocument.CreateAttribute("VARLENGTH");
                                    varlength.Value = this.SubType != null ? this.SubType.TypeSize.ToString() : TPYTools.getPLCTypeSize(this.SubTypeName).ToString();
                                    arrayElement.Attributes.Append(vartype);
                                    arrayElement.Attributes.Append(varlength);
                                    

                                    this.AddArrayElementSubNodes(arrayElement, xmlDocument, symbolName, rangeContainer, areaPath, arrayDepth);
                                    
                                    if (TPYTools.Settings.FillDefaultValues)
                                    {
                                        if (SubTypeId == TPYTypeId.STRING || SubTypeId == TPYTypeId.SIMPLE)
                                        {
                                            if (SubTypeId == TPYTypeId.STRING)
                                            {
                                                TPYTools.FillDefaultValues(arrayElement, true);
                                            }
                                            else
                                            {
                                                TPYTools.FillDefaultValues(arrayElement, false);
                                            }
                                        }
                                    }
                                    
                                    parentNode.AppendChild(arrayElement);                                    
                                }
                                //Dim = 3
                                else
                                {
                                    
                                    // indexCopy2 holds the two-dimensional prefix, such as "3,0".
                                    // Each third index is appended to it, giving for example
                                    // "3,0,5", and index is restored to the prefix after each
                                    // element.
                                    string indexCopy2 = index;
                                    for (int m = 0; m < rangeList[2].Count; m++)
                                    {
                                        for (int n = 0; n < rangeList[2][m].Length; n++)
                                        {

                                            index = index + "," + (rangeList[2][m].StartxIndex + n);

                                            arrayElement = xmlDocument.CreateNode("element",symbolName,"");
                                            
                                            foreach (System.Xml.XmlAttribute att in xmlAttributes)
                                            {
                                                attribute = xmlDocument.CreateAttribute(att.Name);
                                                attribute.Value = att.Value;
                                                arrayElement.Attributes.Append(attribute);
                                            }

                                            indexAttribute = xmlDocument.CreateAttribute("index");
                                            indexAttribute.Value = index;
                                            index = indexCopy2;
                                            arrayElement.Attributes.Append(indexAttribute);
                                            vartype = xmlDocument.CreateAttribute("VARTYPE");
                                            vartype.Value = this.SubType != null ? this.SubType.Name : this.SubTypeName;
                                            varlength = xmlDocument.CreateAttribute("VARLENGTH");
                                            varlength.Value = this.SubType != null ? this.SubType.TypeSize.ToString() : TPYTools.getPLCTypeSize(this.SubTypeName).ToString();
                                            arrayElement.Attributes.Append(vartype);
                                            arrayElement.Attributes.Append(varlength);
                                            

                                            this.AddArrayElementSubNodes(arrayElement, xmlDocument, symbolName, rangeContainer, areaPath, arrayDepth);
                                            

                                            if (TPYTools.Settings.FillDefaultValues)
                                            {
                                                if (SubTypeId == TPYTypeId.STRING || SubTypeId == TPYTypeId.SIMPLE)
                                                {
                                                    if (SubTypeId == TPYTypeId.STRING)
                                                    {
                                                        TPYTools.FillDefaultValues(arrayElement, true);
                                                    }
                                                    else
                                                    {
                                                        TPYTools.FillDefaultValues(arrayElement, false);
                                                    }
                                                }
                                            }
                                            
                                            parentNode.AppendChild(arrayElement);                                    
                                        }
                                    }
                                }
                            }
                        }
                    }                                                                                                
                }
            }
        }

        /// <summary>
        /// Adds the subnodes from the caller as parent node.
        /// Subnodes will be ordinary structure elements.
        /// </summary>
        /// <param name="symbolNode"></param>
        /// <param name="areaPath">Contains position data of any surounding symbol name</param>
        /// <param name="xmlDocument"></param>
        public void AddStructSubNodes(System.Xml.XmlNode symbolNode, string areaPath, System.Xml.XmlDocument xmlDocument)
        {
            // Unfiltered member expansion used below array elements: every member whose type can
            // be resolved becomes an element, with no area or selection check. area starts from
            // the caller's path and, if this type has an AREA property, is extended and written on
            // symbolNode, so "/IN" plus "M" gives "/IN/M". Nested members receive the extended
            // path.
            System.Xml.XmlNodeList subItems = this._xmlNode.SelectNodes("SubItem");
            System.Xml.XmlAttribute dataType = null;
            System.Xml.XmlAttribute vartype = null, varlength = null;
            System.Xml.XmlNode element = null;
            TPYType subType = null;
            string area = areaPath;
            

            //Check Properties of this type
            System.Xml.XmlNode properties = this.XmlNode.SelectSingleNode("Properties");                                
            if(properties != null)
            {
                System.Xml.XmlNode area_node = properties.SelectSingleNode("Property[Name='AREA']");
                if(area_node != null)
                {
                    symbolNode.Attributes.Append(xmlDocument.CreateAttribute("AREA"));
                    area = area + "/" + area_node.SelectSingleNode("Value").FirstChild.Value;
                    symbolNode.Attributes["AREA"].Value = area;
                }
            }



            System.Xml.XmlAttribute attribute;
            System.Xml.XmlNode properties_node, prop, type_node, bitsize_node;
            
            foreach(System.Xml.XmlNode subItem in subItems)
            {                
                // Requires every SubItem to have a Type child, whose Decoration attribute decides
                // how the member is expanded.
                attribute = subItem.SelectSingleNode("Type").Attributes["Decoration"];
                type_node = null;
                bitsize_node = null;
                                            
                // A member is a leaf when its type text starts with STRING or its Type has no
                // Decoration; the STRING check comes first, so string members are leaves even when
                // decorated.
                if(subItem.SelectSingleNode("Type").FirstChild.Value.StartsWith("STRING") || attribute == null)
                {                                        
                    element = xmlDocument.CreateNode("element",subItem.SelectSingleNode("Name").FirstChild.Value, "");
                    type_node = subItem.SelectSingleNode("Type");
                    if(type_node != null)
                    {                                                                        
                        vartype = xmlDocument.CreateAttribute("VARTYPE");
                        vartype.Value = type_node.FirstChild.Value;
                        element.Attributes.Append(vartype);
                    }
                    bitsize_node = subItem.SelectSingleNode("BitSize");
                    if(bitsize_node != null)
                    {                        
                        varlength = xmlDocument.CreateAttribute("VARLENGTH");
                        // BitSize is converted with integer division, so 16 bits give "2" and a
                        // single bit gives "0".
                        varlength.Value = ((int.Parse(bitsize_node.FirstChild.Value)) / 8).ToString();
                        element.Attributes.Append(varlength);
                    }
                    properties_node = subItem.SelectSingleNode("Properties");
                    if(properties_node != null)
                    {
                        System.Xml.XmlNode datatype_node = properties_node.SelectSingleNode("Property[Name='DATATYPE']");
                        if(datatype_node != null)
                        {
                            element.Attributes.Append(xmlDocument.CreateAttribute("DATATYPE"));
                            element.Attributes["DATATYPE"].Value = datatype_node.SelectSingleNode("Value").FirstChild.Value;
                        }
                    }


                    // Copies every member property except AREA; the DATATYPE written just above is
                    // replaced by the same value, since Append overwrites same-named attributes.
                    TPYTools.AppendProperties(subItem, element);

                    // With FillDefaultValues on, STRING members get an empty text node and all
                    // other leaves get "0".
                    if (TPYTools.Settings.FillDefaultValues)
                    {
                        if (subItem.SelectSingleNode("Type").FirstChild.Value.StartsWith("STRING"))
                        {
                            element.AppendChild(element.OwnerDocument.CreateTextNode(string.Empty));
                        }
                        else
                        {
                            element.AppendChild(element.OwnerDocument.CreateTextNode("0"));
                        }
                    }

                    symbolNode.AppendChild(element);
                    continue;
                }


                // Decorated members are resolved against the whole project document; a decoration
                // without a matching DataType drops the member from the output.
                subType = TPYTools.getTypeByDecoration(this._xmlNode.OwnerDocument, attribute.Value);
                if (subType != null)
                {
                    element = xmlDocument.CreateNode("element",subItem.SelectSingleNode("Name").FirstChild.Value, "");

                    type_node = subItem.SelectSingleNode("Type");
                    if (type_node != null)
                    {
                        vartype = xmlDocument.CreateAttribute("VARTYPE");
                        vartype.Value = type_node.FirstChild.Value;
                        element.Attributes.Append(vartype);
                    }
                    bitsize_node = subItem.SelectSingleNode("BitSize");
                    if (bitsize_node != null)
                    {                        
                        varlength = xmlDocument.CreateAttribute("VARLENGTH");
                        varlength.Value = ((int.Parse(bitsize_node.FirstChild.Value)) / 8).ToString();
                        element.Attributes.Append(varlength);
                    }
                    
                    // The sub type is expanded as a structure whatever its kind, so a type without
                    // SubItem children adds no members, only its AREA attribute if it has one.
                    // Members are added before the properties, and AppendProperties never copies
                    // AREA, so the path written by this call stays.
                    subType.AddStructSubNodes(element, area, xmlDocument);

                    TPYTools.AppendProperties(subItem, element);
                    // The sub type's own properties are appended after the member's, so a property
                    // present on both ends up with the type's value.
                    TPYTools.AppendProperties(subType.XmlNode, element);

                    symbolNode.AppendChild(element);                                        
                }
            }  
        }

        public void AddStructSubNodes(System.Xml.XmlNode symbolNode, System.Xml.XmlDocument xmlDocument, TPYTypeList selectedTypes, TPYAreaList areaList, string areaPath, bool selectedBySymbol)
        {
            // Filtered member expansion. matches is computed once from this type's Properties
            // against areaList; when it is true, or when selectedBySymbol is set, every leaf
            // member is exported with default values. Otherwise a leaf is exported only if it has
            // Properties: unconditionally when areaList is null, or only when its own properties
            // match. In the matched case no default value is written.
            System.Xml.XmlNodeList subItems = this._xmlNode.SelectNodes("SubItem");
            System.Xml.XmlNode node = null;
            System.Xml.XmlAttribute attribute = null, vartype = null, varlength = null;
            System.Xml.XmlNode symbol = null;
            bool matches = false;
            // area is passed through unchanged; this overload does not add this type's AREA, which
            // AddSubNodes has already added when it is the caller.
            string area = areaPath;
            
            node = this._xmlNode.SelectSingleNode("Properties");

            if(node != null && areaList != null)
            {                
                matches = areaList.MatchesPropertyTree(node);
            }

            System.Xml.XmlNode type_node;
            
            foreach(System.Xml.XmlNode subItem in subItems)
            {
                type_node = subItem.SelectSingleNode("Type");
                attribute = type_node.Attributes["Decoration"];
                if(type_node.FirstChild.Value.StartsWith("STRING") || attribute == null)
                {
                    // selectedBySymbol is true when TPYSymbol runs with ExportDeep off, and in
                    // every call reaching here from the decorated-member branch below through
                    // AddSubNodes.
                    if (matches || selectedBySymbol)
                    {
                        symbol = xmlDocument.CreateNode("element",subItem.SelectSingleNode("Name").FirstChild.Value, "");
                        node = subItem.SelectSingleNode("Type");
                        if (node != null)
                        {
                            vartype = xmlDocument.CreateAttribute("VARTYPE");
                            vartype.Value = node.FirstChild.Value;
                            symbol.Attributes.Append(vartype);
                        }
                        node = subItem.SelectSingleNode("BitSize");
                        if (node != null)
                        {
                            varlength = xmlDocument.CreateAttribute("VARLENGTH");
                            varlength.Value = ((int.Parse(node.FirstChild.Value)) / 8).ToString();
                            symbol.Attributes.Append(varlength);
                        }

                        node = subItem.SelectSingleNode("Properties");
                        if (node != null)
                        {
                            System.Xml.XmlNode datatype_node = node.SelectSingleNode("Property[Name='DATATYPE']");
                            if (datatype_node != null)
                            {
                                symbol.Attributes.Append(xmlDocument.CreateAttribute("DATATYPE"));
                                symbol.Attributes["DATATYPE"].Value = datatype_node.SelectSingleNode("Value").FirstChild.Value;
                            }
                        }

                        TPYTools.AppendProperties(subItem, symbol);

                        if (TPYTools.Settings.FillDefaultValues)
                        {
                            if (subItem.SelectSingleNode("Type").FirstChild.Value.StartsWith("STRING"))
                            {
                                symbol.AppendChild(symbol.OwnerDocument.CreateTextNode(string.Empty));
                            }
                            else
                            {
                                symbol.AppendChild(symbol.OwnerDocument.CreateTextNode("0"));
                            }
                        }

                        symbolNode.AppendChild(symbol);

                        continue;
                    }
                    else
                    {
                        // A leaf without Properties is skipped in this branch, even when areaList
                        // is null.
                        node = subItem.SelectSingleNode("Properties");
                        if (node != null)
                        {
                            if(areaList != null)
                            {
                                // Leaves emitted through an area match get no default value text,
                                // unlike the other two leaf paths.
                                if (areaList.MatchesPropertyTree(node))
                                {
                                    symbol = xmlDocument.CreateNode("element",subItem.SelectSingleNode("Name").FirstChild.Value, "");
                                    node = subItem.SelectSingleNode("Type");
                                    if (node != null)
                                    {
                                        vartype = xmlDocument.CreateAttribute("VARTYPE");
                                        vartype.Value = node.FirstChild.Value;
                                        symbol.Attributes.Append(vartype);
                                    }
                                    node = subItem.SelectSingleNode("BitSize");
                                    if (node != null)
                                    {
                                        varlength = xmlDocument.CreateAttribute("VARLENGTH");
                                        varlength.Value = ((int.Parse(node.FirstChild.Value)) / 8).ToString();
                                        symbol.Attributes.Append(varlength);
                                    }

                                    node = subItem.SelectSingleNode("Properties");
                                    if (node != null)
                                    {
                                        System.Xml.XmlNode datatype_node = node.SelectSingleNode("Property[Name='DATATYPE']");
                                        if (datatype_node != null)
                                        {
                                            symbol.Attributes.Append(xmlDocument.CreateAttribute("DATATYPE"));
                                            symbol.Attributes["DATATYPE"].Value = datatype_node.SelectSingleNode("Value").FirstChild.Value;
                                        }
                                    }

                                    TPYTools.AppendProperties(subItem, symbol);

                                    symbolNode.AppendChild(symbol);
                                }
                            }
                            else
                            {
                                // Without an area list, any leaf that has Properties is exported
                                // with default values.
                                symbol = xmlDocument.CreateNode("element", subItem.SelectSingleNode("Name").FirstChild.Value, "");
                                node = subItem.SelectSingleNode("Type");
                                if (node != null)
                                {
                                    vartype = xmlDocument.CreateAttribute("VARTYPE");
                                    vartype.Value = node.FirstChild.Value;
                                    symbol.Attributes.Append(vartype);
                                }
                                node = subItem.SelectSingleNode("BitSize");
                                if (node != null)
                                {
                                    varlength = xmlDocument.CreateAttribute("VARLENGTH");
                                    varlength.Value = ((int.Parse(node.FirstChild.Value)) / 8).ToString();
                                    symbol.Attributes.Append(varlength);
                                }

                                node = subItem.SelectSingleNode("Properties");
                                if (node != null)
                                {
                                    System.Xml.XmlNode datatype_node = node.SelectSingleNode("Property[Name='DATATYPE']");
                                    if (datatype_node != null)
                                    {
                                        symbol.Attributes.Append(xmlDocument.CreateAttribute("DATATYPE"));
                                        symbol.Attributes["DATATYPE"].Value = datatype_node.SelectSingleNode("Value").FirstChild.Value;
                                    }
                                }

                                TPYTools.AppendProperties(subItem, symbol);

                                if (TPYTools.Settings.FillDefaultValues)
                                {
                                    if (subItem.SelectSingleNode("Type").FirstChild.Value.StartsWith("STRING"))
                                    {
                                        symbol.AppendChild(symbol.OwnerDocument.CreateTextNode(string.Empty));
                                    }
                                    else
                                    {
                                        symbol.AppendChild(symbol.OwnerDocument.CreateTextNode("0"));
                                    }
                                }

                                symbolNode.AppendChild(symbol);
                            }
                            
                        }                                                                        

                        continue;
                    }
                }


                // A decorated member is exported only when its decoration resolves to a non-null
                // entry of selectedTypes; other members are omitted together with all their
                // contents.
                TPYType type = selectedTypes[attribute.Value];
                if (type != null)
                {
                    symbol = xmlDocument.CreateNode("element", subItem.SelectSingleNode("Name").FirstChild.Value, "");

                    node = subItem.SelectSingleNode("Type");
                    if (node != null)
                    {
                        vartype = xmlDocument.CreateAttribute("VARTYPE");
                        vartype.Value = node.FirstChild.Value;
                        symbol.Attributes.Append(vartype);
                    }
                    node = subItem.SelectSingleNode("BitSize");
                    if (node != null)
                    {
                        varlength = xmlDocument.CreateAttribute("VARLENGTH");
                        varlength.Value = ((int.Parse(node.FirstChild.Value)) / 8).ToString();
                        symbol.Attributes.Append(varlength);
                    }

                    TPYTools.AppendProperties(subItem, symbol);
                    TPYTools.AppendProperties(type.XmlNode, symbol);
                    // This element always gets a "0" text child, regardless of the
                    // FillDefaultValues setting.
                    TPYTools.FillDefaultValues(symbol,false);

                    // symbol must be attached before AddSubNodes runs, because an array type
                    // replaces it in symbolNode through its ParentNode.
                    symbolNode.AppendChild(symbol);
                    
                    // The type is fetched again from the project document by decoration, which
                    // must find a DataType. Passing true for selectedBySymbol makes every leaf of
                    // a nested structure exported.
                    type = TPYTools.getTypeByDecoration(_xmlNode.OwnerDocument ,attribute.Value);
                    type.AddSubNodes(symbol, xmlDocument, selectedTypes, areaList, area, true);
                }

            }
        
        }

        /// <summary>
        /// Adds subnodes (child elements) of the type to symbolNode
        /// according to the DataType of the type (Structure, Array)
        /// </summary>
        /// <param name="symbolNode"></param>
        /// <param name="xmlDocument"></param>
        public void AddSubNodes(System.Xml.XmlNode symbolNode, System.Xml.XmlDocument xmlDocument, TPYTypeList selectedTypes, TPYAreaList areaList, string areaPath, bool selectedBySymbol )
        {
            TPYType type = this;
            string area = areaPath;
            // DATATYPE and AREA from this type's Properties are written on symbolNode first. The
            // AREA value extends the incoming path, so "/IN" and "M" give "/IN/M", and that
            // extended path is passed to the structure expansion.
            System.Xml.XmlNode properties = _xmlNode.SelectSingleNode("Properties");


            //Check for area attributes if there exist any
            if (properties != null)
            {
                System.Xml.XmlNode datatype_node = properties.SelectSingleNode("Property[Name='DATATYPE']");
                if(datatype_node != null) 
                {
                    symbolNode.Attributes.Append(xmlDocument.CreateAttribute("DATATYPE"));
                    symbolNode.Attributes["DATATYPE"].Value = datatype_node.SelectSingleNode("Value").FirstChild.Value;
                }
                System.Xml.XmlNode area_node = properties.SelectSingleNode("Property[Name='AREA']");
                if(area_node != null)
                {
                    symbolNode.Attributes.Append(xmlDocument.CreateAttribute("AREA"));
                    area = area + "/" + area_node.SelectSingleNode("Value").FirstChild.Value;
                    symbolNode.Attributes["AREA"].Value = area;
                }
            }            
            

            // Simple, string and enum types end here with only the attributes written above.
            switch(TypeId)
            {
                case TPYTypeId.SIMPLE:
                    return;
                case TPYTypeId.STRING:
                    return;
                case TPYTypeId.ENUM:
                    return;
                case TPYTypeId.STRUCT:
                    this.AddStructSubNodes(symbolNode, xmlDocument,selectedTypes, areaList, area, selectedBySymbol);
                    return;
                case TPYTypeId.ARRAY:
                    // ParentNode is read before the removal because it becomes null afterwards.
                    // symbolNode.Name and its attribute collection stay readable on the detached
                    // node, so the array elements take its name and attributes, including the AREA
                    // written above. They are appended at the end of the former parent, not where
                    // symbolNode stood.
                    System.Xml.XmlNode parentNode = symbolNode.ParentNode;
                    System.Xml.XmlAttributeCollection xmlAttributes = symbolNode.Attributes;
                    parentNode.RemoveChild(symbolNode);
                    // The elements receive the incoming areaPath; the extended AREA reaches them
                    // only as a copied attribute.
                    type.AddArraySubNodes(parentNode, xmlAttributes, symbolNode.Name, xmlDocument, extractArraySubSet(type.ArrayDimensions),areaPath, 0);
                    return;
                default:
                    throw new NotImplementedException("Subnodes could not be added");
            }            
        }

        /// <summary>
        /// Gets list with all EnumInfos of this DataType
        /// </summary>
        /// <returns>System.Collections.ArrayList of TypeEnumInfo</returns>
        public System.Collections.ArrayList GetEnumElements()
        {
            // Returns one TPYEnumInfo per EnumInfo child in document order; a type without
            // EnumInfo children yields an empty list.
            System.Collections.ArrayList list = new System.Collections.ArrayList();
            System.Xml.XmlNodeList enumInfos = this._xmlNode.SelectNodes("EnumInfo");

            foreach(System.Xml.XmlNode enumElem in enumInfos)
            {
                list.Add(new TPYEnumInfo(enumElem));
            }

            return list;
        }

        /// <summary>
        /// Gets a list of all non SIMPLE(EBOOL, INT16,...) types
        /// needed for this type (including this).
        /// </summary>
        /// <returns>List with all types needed by this file</returns>
        public TPYTypeList GetInnerTypes()
        {
            // Collects the structure and enumeration types reachable through SubItems, depth
            // first: each such member's type is added, followed by the types it needs in turn.
            // Array and simple members are skipped, and this type itself is not added.
            TPYTypeList types = new TPYTypeList();
            System.Collections.ArrayList subItems = this.GetSubItemList();
            TPYType subType = null;

            foreach(TPYStructSubItem item in subItems)
            {
                switch(item.TypeId)
                {
                    case TPYTypeId.STRUCT:
                        // The member's decoration must resolve to a DataType of the project,
                        // because the result is used right away.
                        subType = TPYTools.getTypeByDecoration(this._xmlNode.OwnerDocument, item.Decoration);
                        types.Add(subType);
                        types.AddTypeList(subType.GetInnerTypes());
                        break;
                    case TPYTypeId.ENUM:
                        subType = TPYTools.getTypeByDecoration(this._xmlNode.OwnerDocument, item.Decoration);
                        types.Add(subType);
                        types.AddTypeList(subType.GetInnerTypes());
                        break;
                    default:
                        break;
                }
            }

            return types;
        }

        /// <summary>
        /// Creates list with the TPYSubItem elements of the DataType.
        /// (those are all the elements on which this DataType depends)
        /// e.g. A struct depends on its members, be they ordinarily types 
        /// or again DataType of another inner structure.
        /// </summary>
        /// <returns>System.Collections.ArrayList of TPYSubItem</returns>
        public System.Collections.ArrayList GetSubItemList()
        {
            // One TPYStructSubItem per SubItem child, in document order; empty when the type has
            // none.
            System.Collections.ArrayList elements = new System.Collections.ArrayList();
            System.Xml.XmlNodeList subItems = this._xmlNode.SelectNodes("SubItem");

            foreach(System.Xml.XmlNode item in subItems)
            {
                elements.Add(new TPYStructSubItem(item));
            }

            return elements;
        }

        /// <summary>
        /// Walks an array-of-array chain and requires a Type child. If the element type is
        /// decorated as an array ("2" prefix), the matching DataType among this node's siblings is
        /// found, its own dimensions are appended, and the walk continues from it. For an array
        /// [1..3] whose element type is an array over [0..1], dimensions grows from [[1..3]] to
        /// [[1..3],[0..1]].
        /// </summary>
        public void insertSubArrayDimensions(TPYIndexRangeListArray dimensions)
        {

            System.Xml.XmlAttribute attribute = this._xmlNode.SelectSingleNode("Type").Attributes["Decoration"];
            if (attribute != null)
            {
                string decoration = attribute.Value;
                if (decoration.StartsWith("2"))
                {                                    
                    TPYType subType = new TPYType(this._xmlNode.SelectSingleNode("../DataType[Name/@Decoration='" + decoration + "']"));
                    dimensions.Add(subType.LocalArrayDimensions);
                    subType.insertSubArrayDimensions(dimensions);
                }
            }
        }


        /// <summary>
        /// Lists the outermost dimensions first, then one entry per nested array level gathered by
        /// insertSubArrayDimensions; throws InvalidOperationException for non-array types.
        /// </summary>
        public TPYIndexRangeListArray ArrayDimensions
        {
            get
            {
                if (this.TypeId != TPYTypeId.ARRAY)
                {
                    throw new System.InvalidOperationException("Tried to get dimensions of non array type");
                }
                
                TPYIndexRangeListArray array = new TPYIndexRangeListArray();

                TPYIndexRangeList @base = new TPYIndexRangeList();
                @base = this.LocalArrayDimensions;

                array.Add(@base);
                insertSubArrayDimensions(array);

                return array;
            }
        }

        public override string Decoration
        {
            get
            {
                // Requires a Name child; returns null when that child has no Decoration attribute.
                System.Xml.XmlNode name_node = _xmlNode.SelectSingleNode("Name");
                System.Xml.XmlAttribute attribute = name_node.Attributes["Decoration"];
                if (attribute != null)
                {
                    return attribute.Value;
                }

                return null;
            }
        }

        /// <summary>
        /// One TPYIndexRange per ArrayInfo child, i.e. per dimension of this level, running from
        /// LBound to LBound + Elements - 1: LBound 1 with Elements 10 gives 1..10. Both values are
        /// parsed as uint, so a negative bound throws OverflowException.
        /// </summary>
        public TPYIndexRangeList LocalArrayDimensions
        {
            get
            {
                if (this.TypeId != TPYTypeId.ARRAY)
                {
                    throw new System.InvalidOperationException("Tried to get dimensions of non array type");
                }

                TPYIndexRangeList slice = new TPYIndexRangeList();
                System.Xml.XmlNodeList arrayInfos = _xmlNode.SelectNodes("ArrayInfo");
                uint high = 0;
                uint low = 0;
                foreach (System.Xml.XmlNode node in arrayInfos)
                {
                    low = uint.Parse(node.SelectSingleNode("LBound").FirstChild.Value);
                    high = uint.Parse(node.SelectSingleNode("Elements").FirstChild.Value);
                    slice.Add(new TPYIndexRange(low, low + high - 1));
                }

                return slice;
            }
        }

        public TPYType SubType
        {
            get
            {
                // Throws NotSupportedException without a Type child. Returns null for an
                // undecorated element type, and also when no DataType carries the decoration.
                System.Xml.XmlNode type = this._xmlNode.SelectSingleNode("Type");
                if (type == null)
                {
                    throw new System.NotSupportedException("DataType has no SubType");
                }
                System.Xml.XmlAttribute attribute = type.Attributes["Decoration"];
                if (attribute == null)
                {
                    return null;
                }
                return TPYTools.getTypeByDecoration(this._xmlNode.OwnerDocument, attribute.Value);
            }
        }

        /// <summary>
        /// Gets the data type form Type node of the element in question.
        /// Type identification is taken from the decoration information.
        /// if those are not available we're dealing with a VT type.
        /// This is true for element types like STRING or any int type.
        /// </summary>
        public TPYTypeId SubTypeId
        {
            get
            {

                // An undecorated element type counts as SIMPLE; a decorated one is classified by
                // its first character through getTypeIdByDecoration.
                System.Xml.XmlNode type = this._xmlNode.SelectSingleNode("Type");
                if (type == null)
                {
                    throw new System.NotSupportedException("DataType has no SubType");
                }
                System.Xml.XmlAttribute attribute = type.Attributes["Decoration"];
                if (attribute == null)
                {
                    return TPYTypeId.SIMPLE;
                }

                return TPYTools.getTypeIdByDecoration(attribute.Value);
            }
        }

        /// <summary>
        /// Gets the name of the type
        /// Type information is not from decorations,
        /// since we are only interested in simple element
        /// types like STRING, INT16, EINT8, ...
        /// </summary>
        public string SubTypeName
        {
            get
            {
                System.Xml.XmlNode type = this._xmlNode.SelectSingleNode("Type");
                if (type == null)
                {
                    throw new System.NotSupportedException("DataType has no SubType");
                }

                // Text of the Type element, used as VARTYPE for array elements when no decorated
                // subtype exists.
                return type.FirstChild.Value;
            }
        }

        /// <summary>
        /// Gets the size of the type. This information is only available
        /// if the type has not been downward serialized (e.g an array of an array).
        /// In this case the type of this type is downwardSerialized.
        /// </summary>
        public int TypeSize
        {
            get
            {
                // BitSize divided by 8 with integer division, or 0 when absent, so 80 bits give
                // 10.
                System.Xml.XmlNode bitSize = this._xmlNode.SelectSingleNode("BitSize");
                if (bitSize == null)
                {
                    return 0;
                }

                return int.Parse(bitSize.FirstChild.Value) / 8;                
            }
        }
    }
}
