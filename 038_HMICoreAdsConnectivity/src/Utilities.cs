/*
 * Provides a digit-only string check and an inclusive range test for comparable values.
 */
using System;
using System.Collections.Generic;

namespace HMI.Core.AdsConnectivity
{
    public static class Utilities
    {
        public static bool IsNumeric(string input)
        {
            if (String.IsNullOrEmpty(input))
                return false;

            for (int i = 0; i < input.Length; i++)
            {
                // Char.IsNumber also accepts non-ASCII numerals, while signs, spaces and decimal
                // points make the result false.
                if (!Char.IsNumber(input[i]))
                    return false;
            }
            return true;
        }

        public static bool IsBetween<T>(T value, T lowest, T highest) where T : IComparable
        {
            // Both bounds are inclusive: IsBetween(5, 1, 5) is true.
            return ((Comparer<T>.Default.Compare(lowest, value) <= 0) && (Comparer<T>.Default.Compare(highest, value) >= 0));
        }
    }
}
