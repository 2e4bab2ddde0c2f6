/*
 * ArgumentException subtype holding only a message; TPYNode.parseArraySubset catches it while
 * building ranges.
 */
using System;

namespace DrabeVex
{
    class TPYIndexRangeException : ArgumentException
    {
        public TPYIndexRangeException(String message) : base(message)
        {
        }
    }
}
