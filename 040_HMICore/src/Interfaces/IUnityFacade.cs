namespace HMI.Core.Interfaces
{
    /// <summary>
    /// Exposes only the generic Resolve, a narrower view than IBAContainerFacade, for callers that
    /// never register types.
    /// </summary>
    public interface IUnityFacade
    {
        /// <summary>
        /// Resolve an instance of the requested type from BAContainer.
        /// </summary>
        /// <typeparam name="T">Type of object to get from BAContainer.</typeparam>
        /// <returns>The retrieved object.</returns>
        T Resolve<T>();
    }
}
