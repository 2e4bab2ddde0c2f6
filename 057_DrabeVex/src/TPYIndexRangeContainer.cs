/*
 * A plain list of TPYIndexRangeListArray entries with no behavior of its own.
 */
using System.Collections.Generic;

namespace DrabeVex
{
	internal class TPYIndexRangeContainer : List<TPYIndexRangeListArray>
	{
		public TPYIndexRangeContainer ()
		{
		}
	}
}
