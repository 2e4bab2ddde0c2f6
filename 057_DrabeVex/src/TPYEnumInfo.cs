/*
 * Wraps one enumeration entry node and reads its Text and Enum children afresh on every access;
 * CSStatement joins them as a pair such as "Red=2".
 */
using System;
using System.Xml;

namespace DrabeVex
{
    public class TPYEnumInfo
    {
        private XmlNode _enumInfoNode;

        public TPYEnumInfo(XmlNode enumInfoNode)
        {
            _enumInfoNode = enumInfoNode;
        }

        public string CSStatement
        {
            get
            {
                return Name + "=" + Value;
            }
        }

        public string Name
        {
            get
            {
                return _enumInfoNode.SelectSingleNode("Text").FirstChild.Value;
            }
        }

        public short Value
        {
            get
            {
                // Int16.Parse throws on text that is not numeric or lies outside -32768..32767.
                return Int16.Parse(_enumInfoNode.SelectSingleNode("Enum").FirstChild.Value);
            }
        }
    }
}
