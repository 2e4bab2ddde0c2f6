/*
 * Wraps one XML node describing a structure member and derives the member's name, type, size and
 * category from its Name, Type and BitSize children and the Type node's Decoration attribute.
 * CSStatement combines these into one C# field declaration line, picking the form from TypeId and
 * the array or string sizes from the other properties. Every value is read from the node again on
 * each access; nothing is cached.
 */
using System;
using System.Xml;

namespace DrabeVex
{
	public class TPYStructSubItem
	{

		public TPYStructSubItem(XmlNode xmlNode)
		{
			this._xmlNode = xmlNode;
		}

		public int[] ArrayDimensions
		{
			get
			{
				// Skips the first seven characters and cuts at the first ']'; for a type text
				// "ARRAY [0..9,1..3] OF INT" this leaves "0..9,1..3".
				string dim = this._xmlNode.SelectSingleNode("Type").FirstChild.Value.Substring(7);
				dim = dim.Substring(0,dim.IndexOf(']'));

				string[] dimensions = dim.Split(',');
				string[] lowerUpper = null;

				int low=0,upper=0,dimlength;
				int[] retVal = new int[dimensions.Length];
				
				for(int i=0;i<dimensions.Length;i++)
				{
					lowerUpper = dimensions[i].Split(new string[] {".."},StringSplitOptions.None);
					low = int.Parse(lowerUpper[0].Trim());
					upper = int.Parse(lowerUpper[1].Trim());
					// Bounds are inclusive, so "0..9" gives 10 and "1..3" gives 3, and the example
					// returns {10, 3}.
					dimlength = (upper-low)+1;
					retVal[i] = dimlength;
				}
				return retVal;
			}
		}

		/// <summary>
		/// Gets the c# type of the array for host.
		/// </summary>
		/// <returns>The c# array type of the array.</returns>
		public System.Type ArraySubType
		{
			get
			{
				string symbolType = this._xmlNode.SelectSingleNode("Type").FirstChild.Value;
				// The element type starts five characters after the last ']', skipping "] OF ", so
				// "ARRAY [0..9] OF INT" yields "INT"; the result is null when TPYTools has no
				// mapping, which CSStatement checks.
				int pos = symbolType.LastIndexOf(']');
				return TPYTools.getCSTypeByPLCType(
					symbolType.Substring(pos+5)
					);
			}
		}

		public uint ByteSize
		{
			get
			{
				XmlNode bitSizeNode = this._xmlNode.SelectSingleNode("BitSize");
				if(bitSizeNode != null)
				{
					// Integer division truncates, so a BitSize of 81 gives 10; a missing BitSize
					// node gives 0.
					return (uint.Parse(bitSizeNode.FirstChild.Value) / 8);
				}
				return 0;
			}
		} 

		public string CSStatement
		{
			get
			{
                string statement, integerSizes;
                System.Type arraySubType;
                int[] arrayDimensions;
                int arrayLength;
                string arrayDimensionString;
                string arrayInitializer;


				TPYTypeId type = this.TypeId;
				switch(type)
				{

					case TPYTypeId.SIMPLE:
                        statement = this.CSTypeString;
						if(statement == null)
						{
							throw new TPYDragDropNotSupportedException("Basic Type not supported");
						}
						return 	"public "+statement+" "+
							this.Name+";\r\n";

					case TPYTypeId.STRUCT:
						// Structure members refer to a generated class named "TcPLC" plus the PLC
						// type name and are created inline.
						return "public TcPLC"+this.Type+" "+
							this.Name+" = new TcPLC"+this.Type+"();\r\n";
					
					case TPYTypeId.ARRAY:
                         
					     arraySubType = this.ArraySubType;
						if(arraySubType == null)
						{
							throw new TPYDragDropNotSupportedException("Only arrays of basic types are supported");
						}
						arrayDimensions = this.ArrayDimensions;
						statement = this.Name;
						arrayLength = 1;
						arrayDimensionString = "[";
						arrayInitializer = "[";
						// Builds the total element count for SizeConst, a rank specifier holding
						// only commas, and an initializer holding the lengths; for dimensions {10,
						// 3} this gives 30, "[,]" and "[10,3]", i.e. "public T[,] a = new
						// T[10,3];".
						for(int i=0;i<arrayDimensions.Length;i++)
						{
							arrayLength *= arrayDimensions[i];
							if(i>=1)
							{
								arrayDimensionString += ",";
								arrayInitializer += ",";
							}
							arrayInitializer += arrayDimensions[i];
						}
						arrayDimensionString += "]";
						arrayInitializer += "]";

						return "[System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst = " +arrayLength+" )]\r\n"+"public "+arraySubType.ToString()+arrayDimensionString+" "+statement
								+" = new "+arraySubType.ToString()+arrayInitializer+";\r\n";

                        
					case TPYTypeId.ENUM:
						return 	"public TcPLCEnum"+this.Type+" "+
								this.Name+";\r\n";

					case TPYTypeId.STRING:
						integerSizes = this.ByteSize.ToString();
						statement = this.Name;

                        // Emits both variants under the WindowsCE conditional-compilation symbol:
                        // a fixed byte array there, otherwise a ByValTStr string, each sized by
                        // ByteSize.
                        return "#if WindowsCE\r\n"+
                            "	[System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst = " + integerSizes + " )]\r\n" +
                            "	public byte[] " + statement + " = new byte[" + integerSizes + "];\r\n" +
                            "#else\r\n"+
                            "	[System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst = " + integerSizes + " )]\r\n" +
                            "	public string " + statement + ";\r\n"+
                            "#endif\r\n";


					default:
						throw new TPYDragDropNotSupportedException("Unknown type");
				}
			}
		}

        /// <summary>
        /// Gets the corresponding CS type.
		/// </summary>
		public string CSTypeString
		{
            get
            {
                System.Type retval = TPYTools.getCSTypeByPLCType( this.Type );
                if(retval != null)
                {
                    return retval.ToString();
                }
                else
                {
                    return null;
                }
            }
		}


		/// <summary>
		/// Gets the type Decoration.
		/// </summary>
		/// <returns>The type decoration.</returns>
		public string Decoration
		{
			get
			{
				XmlNode typeNode = this._xmlNode.SelectSingleNode("Type");
				if(typeNode != null)
				{
					XmlAttribute type = typeNode.Attributes["Decoration"];
					if(type != null)
					{
						return type.Value;
					}
				}
				return null;
			}
		}



		/// <summary>
		/// Gets the name.
		/// </summary>
		/// <returns>The name.</returns>
		public string Name
		{
			get
			{
                XmlNode nameNode = this._xmlNode.SelectSingleNode("Name");
                if (nameNode != null)
                {
                    return nameNode.FirstChild.Value;
                }
                else
                {
                    return null;
                }
			}
		}


		/// <summary>
		/// Gets the type.
		/// </summary>
		/// <returns>The type.</returns>
		public string Type
		{
			get
			{
				XmlNode typeNode = this._xmlNode.SelectSingleNode("Type");
                if (typeNode != null)
                {
                    return typeNode.FirstChild.Value;
                }
                else
                {
                    return null;
                }
			}
		}

		/// <summary>
		/// Gets the type id.
		/// </summary>
		/// <returns>The type id.</returns>
		public TPYTypeId TypeId
		{
			get
			{
				XmlNode typeNode = this._xmlNode.SelectSingleNode("Type");
				// A missing Type node yields ERROR, a Type without Decoration is treated as
				// SIMPLE, and any decoration is resolved by TPYTools.
				if(typeNode == null) 
				{
					return TPYTypeId.ERROR;
				}
				XmlAttribute typeattr = typeNode.Attributes["Decoration"];
				if(typeattr != null)
				{
					return TPYTools.getTypeIdByDecoration(typeattr.Value);
				}
				else
				{
					return TPYTypeId.SIMPLE;
				}
			}
		}

		private XmlNode _xmlNode;
	}
}
