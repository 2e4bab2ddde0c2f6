using System;
using System.Xml;

namespace DrabeVex
{
    /// <summary>
    /// One "(Name: Value)" entry of a property list, matched against a tpy Property node
    /// (&lt;Property&gt;&lt;Name/&gt;&lt;Value/&gt;&lt;/Property&gt;).
    /// </summary>
    public class TPYProperty
    {
        private String _name;
        private String _value;

        public TPYProperty(String name, String value)
        {
            _name = name;
            _value = value;
        }

        /// <summary>
        /// True when the node's Name and Value equal this property's name and value; a node
        /// without Value matches an empty value.
        /// </summary>
        public Boolean MatchesPropertyNode(XmlNode propertyNode)
        {
            if (propertyNode == null)
                return false;
            XmlNode nameNode = propertyNode.SelectSingleNode("Name");
            if (nameNode == null || nameNode.InnerText.Trim() != _name)
                return false;
            XmlNode valueNode = propertyNode.SelectSingleNode("Value");
            String value = (valueNode == null) ? "" : valueNode.InnerText.Trim();
            return value == _value;
        }
    }
}
