using System.Collections.Generic;

namespace HMI.Core.Interfaces
{
    /// <summary>
    /// Interface for user
    /// </summary>
    public interface IUser
    {
        /// <summary>
        /// Gets or sets the username
        /// </summary>
        string Username { get; set; }

        /// <summary>
        /// Gets or sets the password
        /// </summary>
        string Password { get; set; }

        /// <summary>
        /// Gets or sets the users language
        /// </summary>
        int Language { get; set; }

        /// <summary>
        /// Gets the user level
        /// </summary>
        IEnumerable<IUserGroup> UserGroup { get; }

        /// <summary>
        /// Adds a new User Group
        /// </summary>
        /// <param name="group">User Group</param>
        void AddUserGroup(IUserGroup group);

        /// <summary>
        /// Deletes a User Group
        /// </summary>
        /// <param name="group">Users Group</param>
        void DeleteUserGroup(IUserGroup group);

        /// <summary>
        /// Finds a group according to its name
        /// </summary>
        /// <param name="name">Group name</param>
        /// <returns>The user group from its name</returns>
        IUserGroup FindUserGroup(string name);
    }
}
