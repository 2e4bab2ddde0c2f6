/*
 * Parses a property string of "(name : value)" groups into TPYProperty items and checks whether
 * they appear in an XML property tree. The constructor keeps only well-formed pairs, and
 * ContainedInPropertyTree compares the items in order against consecutive Property children of a
 * root element.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace DrabeVex
{
    public class TPYPropertyList : List<TPYProperty>
    {
        public TPYPropertyList(String listString)
        {
            // E.g. "(Size: 4) (Kind :x)" splits into "", "Size: 4) " and "Kind :x)"; the empty
            // first token has no ':' and is dropped.
            String[] tokens = listString.Split(new char[]{'('});
            String[] propFields = null;
            TPYProperty prop = null;

            for (int i = 0; i < tokens.Length; i++)
            {
                String token = tokens[i];
                propFields = token.Split(':');
                // Tokens without exactly one ':' are skipped silently, including values that
                // themselves contain ':'.
                if (propFields.Length == 2)
                {
                    prop = new TPYProperty(propFields[0].Trim(), propFields[1].Trim(new char[] { ' ', '\t', ')' }));
                    this.Add(prop);
                }
            }
        }

        /// <summary>
        /// Looks for the list as a run of consecutive Property children; an empty list gives false.
        /// </summary>
        public Boolean ContainedInPropertyTree(XmlNode propertyRoot)
        {

            XmlNodeList properties = propertyRoot.SelectNodes("Property");
            XmlNode currentProperty = null;
            Boolean matched = false;
            for (int i = 0; i < properties.Count; i++)
            {
                currentProperty = properties[i];
                // Any child matching the first item starts a run, and a run that breaks returns
                // false at once, even if an earlier run matched.
                if (this.Count > 0 && this[0].MatchesPropertyNode(currentProperty))
                {
                    matched = true;
                    for (int j = 1; j < this.Count; j++)
                    {
                        if (!(this[j].MatchesPropertyNode(properties[i + j])))
                        {
                            return false;
                        }
                    }
                }
            }
            return matched;
        }
    }
}
