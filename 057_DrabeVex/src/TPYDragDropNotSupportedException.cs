/*
 * Exception that only carries a message, passed unchanged to the base Exception.
 */
using System;

namespace DrabeVex
{
    public class TPYDragDropNotSupportedException : Exception
    {
        public TPYDragDropNotSupportedException(String message) : base(message)
        {
        }
    }
}
