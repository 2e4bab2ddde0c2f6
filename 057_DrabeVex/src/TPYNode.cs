/*
 * Wraps an XML element that describes a symbol or type, and reads its Name, its
 * Properties/Property children and a Decoration string that each subclass supplies. TypeId
 * classifies the node by the first character of Decoration, and FillDefaultValues uses that class
 * to add a default text child to an output node. AppendProperties copies the wrapped properties
 * onto another node as attributes. extractArraySubSet builds nested index-range lists (subarray,
 * then dimension, then ranges). It parses them from an ARRAYSUBSET property through
 * parseArraySubset, or copies the declared dimensions when that property is absent.
 */
using System;
using System.Linq;
using System.Xml;

namespace DrabeVex
{
    abstract class TPYNode
    {
        /// <summary>
        /// The wrapped element; every property below reads from it through XPath paths relative to
        /// this node.
        /// </summary>
        protected XmlNode _xmlNode;

        public TPYNode(XmlNode xmlNode)
        {
            _xmlNode = xmlNode;
        }

        /// <summary>
        /// Copies each Properties/Property of the wrapped element onto node as an attribute named
        /// by the property's Name text; node must belong to a document, because its OwnerDocument
        /// creates the attributes.
        /// </summary>
        public void AppendProperties(XmlNode node)
        {
            XmlNodeList properties = _xmlNode.SelectNodes("Properties/Property");
            XmlAttribute attribute = null;
            XmlDocument doc = node.OwnerDocument;
            foreach (XmlNode property in properties)
            {
                // The attribute is created before the AREA test, so a property named AREA yields
                // an attribute that is simply never attached.
                attribute = doc.CreateAttribute(property.SelectSingleNode("Name").FirstChild.Value);
                if (!attribute.Name.Equals("AREA"))
                {
                    // A property without a Value child is still appended, just with no value
                    // assigned.
                    if (property.SelectSingleNode("Value") != null)
                    {
                        attribute.Value = property.SelectSingleNode("Value").FirstChild.Value;
                    }
                    // Appending an attribute whose name is already present replaces the earlier
                    // one, so with duplicate property names the last one wins.
                    node.Attributes.Append(attribute);
                }
            }
        }

        /// <summary>
        /// Returns the selected index ranges, grouped as one list array per subarray and one range
        /// list per dimension, in the same shape as arrayDimensions so that callers can index both
        /// the same way.
        /// </summary>
        public TPYIndexRangeContainer extractArraySubSet(TPYIndexRangeListArray arrayDimensions)
        {
            XmlNode arraySubSetNode = _xmlNode.SelectSingleNode("Properties/Property[Name='ARRAYSUBSET']");

            // Without ARRAYSUBSET the whole array is selected: e.g. dimensions [[0..9, 1..3]] give
            // one list array holding [0..9] and [1..3], each in its own single-element list,
            // reusing the same range objects.
            if (arraySubSetNode == null)
            {
                TPYIndexRangeContainer arraySubSet = new TPYIndexRangeContainer();
                TPYIndexRangeListArray tpySubArraySubset = null;
                TPYIndexRangeList newIndexRangeList = null;
                TPYIndexRangeList rangeList = null;

                foreach (TPYIndexRangeList subArrayDimensions in arrayDimensions)
                {
                    tpySubArraySubset = new TPYIndexRangeListArray();
                    foreach (TPYIndexRange subDimension in subArrayDimensions)
                    {
                        newIndexRangeList = new TPYIndexRangeList();
                        newIndexRangeList.Add(subDimension);
                        rangeList = newIndexRangeList;
                        tpySubArraySubset.Add(rangeList);
                    }
                    arraySubSet.Add(tpySubArraySubset);
                }
                return arraySubSet;
            }
            else
            {
                String arraySubSetString = arraySubSetNode.SelectSingleNode("Value").FirstChild.Value;
                return parseArraySubset(arraySubSetString, arrayDimensions);
            }
        }

        /// <summary>
        /// Adds "0" for simple values and an empty text node for strings; structs, enums and error
        /// types get nothing appended.
        /// </summary>
        public void FillDefaultValues(XmlNode node)
        {
            TPYSymbol symbol = null;
            if(TypeId == TPYTypeId.SIMPLE)
            {
                node.AppendChild(node.OwnerDocument.CreateTextNode("0"));
            }
            else if (TypeId == TPYTypeId.STRING)
            {
                node.AppendChild(node.OwnerDocument.CreateTextNode(""));
            }
            else if (TypeId == TPYTypeId.ARRAY)
            {
                // Only a TPYSymbol exposes Type, so an array node that isn't a symbol gets no
                // default; the element type decides between "0" and empty text.
                if ((symbol = this as TPYSymbol) != null)
                {
                    if (symbol.Type.SubTypeId == TPYTypeId.SIMPLE)
                    {
                        node.AppendChild(node.OwnerDocument.CreateTextNode("0"));
                    }
                    else if (symbol.Type.SubTypeId == TPYTypeId.STRING)
                    {
                        node.AppendChild(node.OwnerDocument.CreateTextNode(""));
                    }
                }
            }
        }

        /// <summary>
        /// Parses text such as "[0..3,*][5|7]" against two subarrays of 2 and 1 dimensions:
        /// splitting on '[' gives "0..3,*]" and "5|7]". The first gives range 0..3 and the declared
        /// second dimension, and the second gives single indices 5 and 7. Every value is checked
        /// against the declared bounds, and any mismatch throws TPYArraySubSetParseException.
        /// </summary>
        private TPYIndexRangeContainer parseArraySubset(String subSetString, TPYIndexRangeListArray arrayDimensions)
        {
            UInt32 startIndex = 0;
            UInt32 endIndex = 0;
            String subArray = null;
            String[] tokens = null;
            String[] indexRanges = null;
            String[] subRanges = null;
            TPYIndexRangeContainer arraySubSet = null;
            TPYIndexRangeListArray tpySubArraySubset = null;
            TPYIndexRangeList tpyIndexRangeList = null;

            String[] subarrays = subSetString.Split(new Char[] { '[' }, StringSplitOptions.RemoveEmptyEntries);

            // The count of bracket groups must equal the count of subarrays, because group i is
            // paired with arrayDimensions[i].
            if (subarrays.Length != arrayDimensions.Count)
            {
                throw new TPYArraySubSetParseException("Number of subarrays don't match");
            }

            arraySubSet = new TPYIndexRangeContainer();


            for (int i = 0; i < subarrays.Length; i++)
            {
                subArray = subarrays[i];
                //cut off closing bracket
                String arrayRanges = subArray.Substring(0, subArray.Length - 1);
                // Commas separate dimensions inside one group, and their count must match that
                // subarray's dimension count.
                indexRanges = arrayRanges.Split(',');
                if (indexRanges.Length != arrayDimensions[i].Count)
                {
                    throw new TPYArraySubSetParseException("Number of dimensions in subarray " + i + "don't match");
                }

                tpySubArraySubset = new TPYIndexRangeListArray();
                arraySubSet.Add(tpySubArraySubset);

                for (int j = 0; j < indexRanges.Length; j++)
                {
                    tpyIndexRangeList = new TPYIndexRangeList();
                    tpySubArraySubset.Add(tpyIndexRangeList);
                    // '|' separates alternatives within one dimension; each is a single index, a
                    // "start..end" range or '*'.
                    tokens = indexRanges[j].Split('|');
                    for (int k = 0; k < tokens.Length; k++)
                    {
                        subRanges = tokens[k].Split(new String[] { ".." }, System.StringSplitOptions.None);
                        if (subRanges.Length == 1)
                        {
                            if (subRanges[0].Equals("*"))
                            {
                                // '*' means the whole dimension and is accepted only as the sole
                                // alternative, e.g. "*|3" is rejected.
                                if (tokens.Length != 1)
                                {
                                    throw new TPYArraySubSetParseException("'*' is not the only element in array list of sub index " + j + " in sub array " + i);
                                }
                                else
                                {
                                    tpyIndexRangeList.Add(arrayDimensions[i][j]);
                                }
                            }
                            else
                            {
                                try
                                {
                                    startIndex = UInt32.Parse(subRanges[0]);
                                    // Bounds are inclusive at both ends; the exception thrown here
                                    // is not a FormatException, so it passes the catch below
                                    // unchanged.
                                    if(startIndex < arrayDimensions[i][j].StartxIndex || startIndex > arrayDimensions[i][j].EndIndex)
                                    {
                                        throw new TPYArraySubSetParseException(this.Name + ": Array subset " + k + " in dimension " + j + " in sub array " + i + " does not fit in array dimensions");
                                    }
                                    else
                                    {
                                        tpyIndexRangeList.Add(new TPYIndexRange(startIndex));
                                    }
                                }
                                catch (FormatException)
                                {
                                    throw new TPYArraySubSetParseException(this.Name + ": Number not valid in subset " + k + " in dimension " + j + " in sub array " + i);
                                }
                            }
                        }
                        else if (subRanges.Length == 2)
                        {
                            try
                            {
                                startIndex = UInt32.Parse(subRanges[0]);
                                endIndex = UInt32.Parse(subRanges[1]);
                                // Each end is tested on its own, so start greater than end isn't
                                // rejected here; the TPYIndexRangeException catch below converts
                                // any error raised while building the range.
                                if (startIndex < arrayDimensions[i][j].StartxIndex 
                                    || startIndex > arrayDimensions[i][j].EndIndex 
                                    || endIndex < arrayDimensions[i][j].StartxIndex
                                    || endIndex > arrayDimensions[i][j].EndIndex
                                    )
                                {
                                    throw new TPYArraySubSetParseException(this.Name + ": Array subset " + k + " in dimension " + j + " in sub array " + i + " does not fit in array dimensions");
                                }
                                else
                                {
                                    tpyIndexRangeList.Add(new TPYIndexRange(startIndex, endIndex));
                                }
                            }
                            catch (FormatException)
                            {
                                throw new TPYArraySubSetParseException(this.Name + ": Number not valid in subrange " + k + " in dimension " + j + " in sub array " + i);
                            }
                            catch (TPYIndexRangeException)
                            {
                                throw new TPYArraySubSetParseException(this.Name + ": Sub range not valid subrange " + k + " in dimension " + j + " in sub array " + i);
                            }

                        }
                        else
                        {
                            // Text with two or more ".." markers, such as "1..2..3", splits into
                            // three or more parts and lands here.
                            throw new TPYArraySubSetParseException(this.Name + ": Sub range not valid subrange " + k + " in dimension " + j + " in sub array " + i);
                        }
                    }
                }
            }
            return arraySubSet;
        }

        /// <summary>
        /// Text of the wrapped element's Name child; used in parse error messages.
        /// </summary>
        public String Name
        {
            get
            {
                return _xmlNode.SelectSingleNode("Name").FirstChild.Value;
            }
        }

        /// <summary>
        /// Maps a null Decoration to SIMPLE and otherwise picks by its first character, "1" to "4"
        /// giving STRUCT, ARRAY, ENUM and STRING; anything else gives ERROR.
        /// </summary>
        public TPYTypeId TypeId
        {
            get
            {
                String decoration = this.Decoration;
                if(decoration == null)
                {
                    return TPYTypeId.SIMPLE;
                }
                else if (decoration.StartsWith("1"))
                {
                    return TPYTypeId.STRUCT;
                }
                else if (decoration.StartsWith("2"))
                {
                    return TPYTypeId.ARRAY;
                }
                else if (decoration.StartsWith("3"))
                {
                    return TPYTypeId.ENUM;
                }
                else if (decoration.StartsWith("4"))
                {
                    return TPYTypeId.STRING;
                }
                else
                {
                    return TPYTypeId.ERROR;
                }
            }
        }

        /// <summary>
        /// Supplied by each subclass; returning null makes the node count as SIMPLE.
        /// </summary>
        public abstract String Decoration
        {
            get;
        }


        public XmlNode XmlNode
        {
            get
            {
                return _xmlNode;
            }
        }
    }
}
