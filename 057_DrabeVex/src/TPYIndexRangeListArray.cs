/*
 * A list of TPYIndexRangeList entries, one per array dimension or nesting level, plus a
 * message-only exception type.
 */
using System;
using System.Collections.Generic;
using System.Xml.XPath;
using System.Windows.Forms;

namespace DrabeVex
{
    internal class TPYIndexRangeListArray : List<TPYIndexRangeList> { }

    internal class TPYArraySubSetParseException : System.Exception
    {
        public TPYArraySubSetParseException(string message) : base (message) { }
    }

}
