/*
 * A plain list of TPYIndexRange entries with no behavior of its own.
 */
using System.Collections.Generic;

namespace DrabeVex
{
	internal class TPYIndexRangeList : List<TPYIndexRange>
	{
		public TPYIndexRangeList ()
		{
		}
	}
}
