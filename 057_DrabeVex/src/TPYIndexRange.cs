/*
 * Describes a contiguous range of unsigned indices by its start and length, and derives the
 * inclusive end index as start plus length minus one.
 */
namespace DrabeVex
{
	internal class TPYIndexRange
	{
		private uint _length;
		private uint _startxIndex;


		public TPYIndexRange (uint index)
		{
			_startxIndex = index;
			_length = 1;
		}



		public TPYIndexRange (uint lowerIndex, uint upperIndex)
		{
			if (upperIndex < lowerIndex) {
				throw new TPYIndexRangeException ("Lower range bound is larger than upper");
			}
			_startxIndex = lowerIndex;
			// The bounds are inclusive: lower 3 and upper 5 give length 3 and EndIndex 5, and
			// equal bounds give length 1.
			_length = upperIndex - lowerIndex + 1;
		}



		public uint EndIndex
		{
			get
			{ return (_startxIndex + _length) - 1; }
		}



		public uint Length
		{
			get
			{ return _length; }
		}



		public uint StartxIndex
		{
			get
			{ return _startxIndex; }
		}
	}
}
