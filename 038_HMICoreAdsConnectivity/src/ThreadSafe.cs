/*
 * Applies a function to a shared field atomically using a compare-and-swap retry loop, for
 * references and for int.
 */
using System;
using System.Threading;

namespace HMI.Core.AdsConnectivity
{
    public static class ThreadSafe
    {
        /// <summary>
        /// Under contention the action may run several times, so it should have no side effects;
        /// the returned value is the one actually stored.
        /// </summary>
        public static T InterlockedModify<T>(ref T value, Func<T, T> action) where T : class
        {
            T old, temp;

            do
            {
                old = value;
                temp = action(old);
            }
            while (Interlocked.CompareExchange<T>(ref value, temp, old) != old);

            return temp;
        }
        
        // value types cannot use the class-constrained overload
        public static int InterlockedModify(ref int value, Func<int, int> action)
        {
            int old, temp;

            do
            {
                old = value;
                temp = action(old);
            }
            while (Interlocked.CompareExchange(ref value, temp, old) != old);

            return temp;
        }
    }
}
