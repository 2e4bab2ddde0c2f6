namespace HMI.Core.Interfaces
{
    using System.Collections.Generic;
    /// <summary>
    /// Interface to manage user groups
    /// </summary>
    public interface IUserGroup
    {
        /// <summary>
        /// Gets or sets the user group name
        /// </summary>
        string Name {get; set;}

        /// <summary>
        /// Gets or sets the user group description
        /// </summary>
        string Description {get; set;}

        /// <summary>
        /// Gets all the access levels in the group
        /// </summary>
        IEnumerable<IAccessLevel> AccessLevel {get;}

        /// <summary>
        /// Adds a new access level to the user groups
        /// </summary>
        /// <param name="level">New Access level</param>
        void AddAccessLevel(IAccessLevel level);

        /// <summary>
        /// Deletes an Access level from the users group
        /// </summary>
        /// <param name="level">Access level</param>
        void DeleteAccessLevel(IAccessLevel level);
    }
}
