namespace HMI.Core.Interfaces
{

    /// <summary>
    /// Access level
    /// </summary>
    public enum UserLevel
    {
        /// <summary>
        /// Administrator
        /// </summary>
        Administrator,

        /// <summary>
        /// Service
        /// </summary>
        Service,

        /// <summary>
        /// User
        /// </summary>
        Users,

        /// <summary>
        /// None
        /// </summary>
        None
    }
}
