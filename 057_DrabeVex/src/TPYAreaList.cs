/*
 * Holds a list of property lists and reports a match for an XML property tree as soon as any one
 * list, taken in list order, is contained in it.
 */
using System.Collections.Generic;
using System.Xml;

namespace DrabeVex
{
	public class TPYAreaList : List<TPYPropertyList>
	{
		public TPYAreaList ()
		{
		}



		public TPYAreaList (string areaListString) : this ()
		{
		}



		public bool MatchesPropertyTree (XmlNode propertyRoot)
		{
			foreach (TPYPropertyList propertyList  in this) {
				if (propertyList.ContainedInPropertyTree (propertyRoot)) {
					return true;
				}
			}
			return false;
		}
	}
}
