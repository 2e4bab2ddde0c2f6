namespace HMI.Core.Interfaces
{
    /// <summary>
    /// Interface to implement a specific access level
    /// </summary>
    public interface IAccessLevel
    {
        /// <summary>
        /// Gets or sets the name of the access level, this has to be unique
        /// </summary>
        string Name { get; set; }

        /// <summary>
        /// Gets or sets a description of the access level
        /// </summary>
        string Description { get; set; }
    }
}
