using System;
using System.Collections.Generic;

namespace HMI.Core.Interfaces
{
    /// <summary>
    /// Defines a user changed event
    /// </summary>
    public class UserChangedEventArgs :EventArgs
    {
        /// <summary>
        /// Gets the user that is currently logged
        /// </summary>
        public IUser User
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the current accesslevel of the user
        /// </summary>
        public List<IAccessLevel> AccessLevel
        {
            // The setter is private, but the list stays mutable, so a change made by one handler
            // is seen by every later handler.
            get;
            private set;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="user">user that is now logged</param>
        /// <param name="level">the current accesslevel of the user</param>
        public UserChangedEventArgs(IUser user, List<IAccessLevel> level)
        {
            // Both values are stored as passed, with no null check or copy, so a handler sees the
            // same list instance the caller built.
            User = user;
            AccessLevel = level;
        }
    }
}
