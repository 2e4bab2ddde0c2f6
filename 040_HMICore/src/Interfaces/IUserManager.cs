using System;
using System.Collections.Generic;

namespace HMI.Core.Interfaces
{
    /// <summary>
    /// Interface to manage the users
    /// </summary>
    public interface IUserManager
    {
        /// <summary>
        /// Saves the users, groups and access levels
        /// </summary>
        void Save();

        /// <summary>
        /// Adds a new user and sets the language
        /// </summary>
        /// <param name="name">username</param>
        /// <param name="password">password</param>
        /// <param name="language">language of the user</param>
        void AddUser(string name, string password, int language);

        /// <summary>
        /// Adds a new user
        /// </summary>
        /// <param name="newUser">new user object</param>
        void AddUser(IUser newUser);

        /// <summary>
        /// Add a group to an user
        /// </summary>
        /// <param name="userName">Users name</param>
        /// <param name="group">Group to add</param>
        void AddGroupToUser(string userName, IUserGroup group);

        /// <summary>
        /// Removes a user
        /// </summary>
        /// <param name="name">username</param>
        void RemoveUser(string name);
 
        /// <summary>
        /// Removes a user
        /// </summary>
        /// <param name="user">user object</param>
        void RemoveUser(IUser user);
 
        /// <summary>
        /// Removes a user
        /// </summary>
        /// <param name="index">index of the list</param>
        void RemoveUser(int index);

        /// <summary>
        /// Add an existing group to the list
        /// </summary>
        /// <param name="name">Group name</param>
        /// <param name="description">Group description</param>
        void AddGroup(string name, string description);

        /// <summary>
        /// Adds an existing group to the list
        /// </summary>
        /// <param name="group">Group to add</param>
        void AddGroup(IUserGroup group);

        /// <summary>
        /// Removes a group
        /// </summary>
        /// <param name="name">Group name</param>
        void RemoveUserGroup(string name);
        
        /// <summary>
        /// Removes a group
        /// </summary>
        /// <param name="group">Group to remove</param>
        void RemoveUserGroup(IUserGroup group);
        
        /// <summary>
        /// Removes a group
        /// </summary>
        /// <param name="index">Index of the group in the list</param>
        void RemoveUserGroup(int index);

        /// <summary>
        /// Adds an access level
        /// </summary>
        /// <param name="name">Name of the access level</param>
        /// <param name="description">Description of the access level</param>
        void AddAccessLevel(string name, string description);

        /// <summary>
        /// Adds an access level to the list
        /// </summary>
        /// <param name="level">The access level</param>
        void AddAccessLevel(IAccessLevel level);

        /// <summary>
        /// Add an existing access level to a user group
        /// </summary>
        /// <param name="userGroupName">User group name</param>
        /// <param name="level">The existing Access level</param>
        void AddAccessLevelToUserGroup(string userGroupName, IAccessLevel level);

        /// <summary>
        /// Removes an Access level
        /// </summary>
        /// <param name="name">The name</param>
        void RemoveAccessLevel(string name);

        /// <summary>
        /// Removes an Access level
        /// </summary>
        /// <param name="level">The level</param>
        void RemoveAccessLevel(IAccessLevel level);
        
        /// <summary>
        /// Removes an Access level
        /// </summary>
        /// <param name="index">The index of the level to remove</param>
        void RemoveAccessLevel(int index);

        /// <summary>
        /// Gets an access level list
        /// </summary>
        /// <returns>Access lavel list</returns>
        List<IAccessLevel> GetAccessLevel();

        /// <summary>
        /// Checks if an acces level exits
        /// </summary>
        /// <param name="name">The name of the access level to check (not case sensitive)</param>
        /// <returns>true if the access level exits, otherwise false</returns>
        bool AccessLevelExists(string name);

        /// <summary>
        /// Gets the user list
        /// </summary>
        /// <returns>User list</returns>
        List<IUser> GetUser();

        /// <summary>
        /// Returns a users of the user list by its index
        /// </summary>
        /// <param name="index">Index of the user list</param>
        /// <returns>User object</returns>
        IUser GetUserByIndex(int index);

        /// <summary>
        /// Gets the user group list
        /// </summary>
        /// <returns>User group list</returns>
        List<IUserGroup> GetUserGroup();

        /// <summary>
        /// Gets a group by its index of the list
        /// </summary>
        /// <param name="index">Index of the group list</param>
        /// <returns>Group object</returns>
        IUserGroup GetUserGroupByIndex(int index);

        /// <summary>
        /// Verifys the username and password
        /// </summary>
        /// <param name="username">username</param>
        /// <param name="password">password</param>
        /// <returns>true if the user can login</returns>
        bool VerifyUser(string username, string password);

        /// <summary>
        /// The current user was changed, generates an event
        /// </summary>
        event EventHandler<UserChangedEventArgs> CurrentUserChanged;
    }
}
