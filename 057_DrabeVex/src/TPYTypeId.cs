/*
 * The type categories for symbols and data types; the parsers start from ERROR before reading a
 * category.
 */
namespace DrabeVex
{
	public enum TPYTypeId
	{
		SIMPLE, STRUCT, ARRAY, ENUM, STRING, ERROR
	}
}
