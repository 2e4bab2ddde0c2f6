/*
 * Groups an index group, index offset and length into one internal value type.
 */
using HMI.Core.DataUtilities;

namespace HMI.Core.AdsConnectivity
{
    internal struct VariableInfo 
    {
        public int indexGroup;
        public int indexOffset;
        public int length;
    }
}
