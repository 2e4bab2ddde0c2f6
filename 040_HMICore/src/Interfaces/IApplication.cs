namespace HMI.Core.Interfaces
{
    /// <summary>
    /// Interface for the application.
    /// Implements the run method that is used in the MainSTA
    /// </summary>
    public interface IApplication
    {
        /// <summary>
        /// method to run the application
        /// </summary>
        void Run();
    }
}
