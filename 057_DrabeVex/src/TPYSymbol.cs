/*
 * Wraps a symbol element of the project XML and writes its exported form into an output document.
 * AddSubNodes first collects an AREA path from the symbol's own AREA property and, for non-array
 * types, from its DataType's AREA property. It then copies a DATATYPE property and finally hands
 * structures and arrays to TPYType for expansion. The DataType is found through Type by matching
 * the Decoration of the symbol's Type child against DataType names two levels up. For arrays, the
 * symbol's output element is replaced in its parent by one element per index.
 */
using System;

namespace DrabeVex
{
    class TPYSymbol : TPYNode
    {
        /// <summary>
        /// Passed on to the structure expansion only when ExportDeep is on; when true, that
        /// expansion emits every leaf member instead of only those whose area properties match.
        /// </summary>
        private bool _selectedBySymbol = false;

        public TPYSymbol(System.Xml.XmlNode symbolNode) : base(symbolNode) { }

        public TPYSymbol(System.Xml.XmlNode xmlNode, bool selectedBySymbol) : base(xmlNode)
        {
            this._selectedBySymbol = selectedBySymbol;
        }

        /// <summary>
        /// Adds subnodes (child elements) of the symbol to symbolNode
        /// according to the DataType of the symbol (Structure, Array)
        /// </summary>
        /// <param name="symbolNode"></param>
        /// <param name="xmlDocument"></param>
        public void AddSubNodes(System.Xml.XmlNode symbolNode, System.Xml.XmlDocument xmlDocument, TPYTypeList selectedTypes, TPYAreaList areaList)
        {
            TPYType type = this.Type;
            // Starts empty, and each AREA value found is appended after a slash, so a symbol AREA
            // "IN" followed by a type AREA "X" gives "/IN/X".
            string area = "";

            //Do we have a AREA property on the Symbol?
            System.Xml.XmlNode symbol_properties = _xmlNode.SelectSingleNode("Properties");
            if (symbol_properties != null)
            {
                System.Xml.XmlNode symbol_area_prop = symbol_properties.SelectSingleNode("Property[Name='AREA']");
                if (symbol_area_prop != null)
                {
                    area = area + "/" + symbol_area_prop.SelectSingleNode("Value").FirstChild.Value;
                }
            }

            //Do we have a AREA property of the DataType?
            if (type != null)
            {
                System.Xml.XmlNode type_node = type.XmlNode;
                // type_node is null when no DataType matched the decoration, because Type wraps
                // the lookup result without checking it.
                if (type_node != null)
                {
                    System.Xml.XmlNode properties = type_node.SelectSingleNode("Properties");
                    if (properties != null)
                    {
                        System.Xml.XmlNode datatype = properties.SelectSingleNode("Property[Name='DATATYPE']");
                        if (datatype != null)
                        {
                            // Appending an attribute whose name is already present replaces the
                            // old one, so any DATATYPE already on symbolNode is overwritten here.
                            symbolNode.Attributes.Append(xmlDocument.CreateAttribute("DATATYPE"));
                            symbolNode.Attributes["DATATYPE"].Value = datatype.SelectSingleNode("Value").FirstChild.Value;
                        }

                        //Area information only if not array. Arrays save Area information in each array element.
                        if (this.TypeId != TPYTypeId.ARRAY)
                        {
                            System.Xml.XmlNode area_node = properties.SelectSingleNode("Property[Name='AREA']");
                            if (area_node != null)
                            {
                                area = area + "/" + area_node.SelectSingleNode("Value").FirstChild.Value;
                            }
                        }
                    }
                }
            }

            // area is non-empty only if at least one AREA property was found, and only then is an
            // AREA attribute written on the symbol.
            if (!area.Equals(""))
            {
                symbolNode.Attributes.Append(xmlDocument.CreateAttribute("AREA"));
                if (area.StartsWith("/"))
                {
                    symbolNode.Attributes["AREA"].Value = area;
                }
                else
                {
                    symbolNode.Attributes["AREA"].Value = "/" + area;
                }                
            }
            
            switch (this.TypeId)
            {
                case TPYTypeId.SIMPLE:
                    return;
                case TPYTypeId.STRING:
                    return;
                case TPYTypeId.ENUM:
                    return;
                case TPYTypeId.STRUCT:
                    // With ExportDeep off, selectedBySymbol is forced to true, so every leaf
                    // member of the structure is exported. With it on, members are filtered
                    // through areaList unless this symbol was selected by symbol.
                    if (!TPYTools.Settings.ExportDeep)
                    {
                        this.Type.AddStructSubNodes(symbolNode, xmlDocument, selectedTypes, areaList, area, true);
                    }
                    else
                    {
                        this.Type.AddStructSubNodes(symbolNode, xmlDocument, selectedTypes, areaList, area, this.SelectedBySymbol);
                    }
                    return;
                case TPYTypeId.ARRAY:                                            
                    // Without an area list, arrays are not expanded, and the symbol stays as one
                    // element carrying its attributes.
                    if (areaList == null)
                    {
                        return;
                    }
                    else
                    {
                        // The parent is read before the symbol element is removed, since
                        // ParentNode is null afterwards, so symbolNode must already be attached
                        // here. The array elements copy symbolNode's attributes, including the
                        // AREA and DATATYPE written above, and are appended at the end of the
                        // parent before the symbol element itself is dropped.
                        System.Xml.XmlNode parentNode = symbolNode.ParentNode;
                        System.Xml.XmlAttributeCollection xmlAttributes = symbolNode.Attributes;                        
                        type.AddArraySubNodes(parentNode, xmlAttributes, symbolNode.Name, xmlDocument, extractArraySubSet(type.ArrayDimensions), area, 0);
                        parentNode.RemoveChild(symbolNode);
                    }                                        
                    return;
                default:
                    throw new NotImplementedException("Subnodes could not be added");
            }            
        }       
        

        public override string Decoration
        {
            get
            {
                // Requires a Type child and returns null when it carries no Decoration attribute,
                // which makes Type return null as well.
                System.Xml.XmlNode name_node = _xmlNode.SelectSingleNode("Type");
                System.Xml.XmlAttribute attribute = name_node.Attributes["Decoration"];
                if (attribute == null)
                {
                    return null;
                }

                return attribute.Value;
            }
        }

        public bool SelectedBySymbol
        {
            get
            {
                return _selectedBySymbol;
            }
            set
            {
                _selectedBySymbol = value;
            }
        }

        public TPYType Type
        {
            get
            {
                string decoration = Decoration;
                if (decoration == null)
                {
                    return null;
                }

                // The decoration is placed inside single quotes in the XPath, and the search
                // covers DataType elements under DataTypes two levels above the symbol node.
                string path = "../../DataTypes/DataType[Name/@Decoration='" + decoration + "']";
                return new TPYType(this._xmlNode.SelectSingleNode(path));
            }
        }

        public string TypeName
        {
            get
            {
                System.Xml.XmlNode type = this._xmlNode.SelectSingleNode("Type");
                if (type == null)
                {
                    return null;
                }

                return type.FirstChild.Value;
            }
        }

        public int TypeSize
        {
            get
            {
                System.Xml.XmlNode bitSize = this._xmlNode.SelectSingleNode("BitSize");
                if (bitSize == null)
                {
                    return 0;
                }

                // BitSize is in bits and is divided with integer division, so 16 gives 2 and 1
                // gives 0; a missing BitSize yields 0.
                return int.Parse(bitSize.FirstChild.Value) / 8;
            }
        }
    }
}
