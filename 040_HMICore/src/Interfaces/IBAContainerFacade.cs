using System;
using System.Collections.Generic;

namespace HMI.Core.Interfaces
{
    /// <summary>
    /// Interface for the container hosting the business objects of every core module.
    /// 
    /// The repository is a main concept in core. The design pattern used here is called DIP - Dependency injection 
    /// pattern and decouples the various objects in the system.
    /// 
    /// A core project should never store the returned object as instance variable between method calls. Resolve the 
    /// object directly prior to it use instead.
    /// Bad:   
    /// public class MyClass
    /// {
    ///     //Instance variable holding the dependent object
    ///     private ILanguageManager testmanager;
    /// 
    ///     public void DoSomething()
    ///     {
    ///         //Implicit resolved here
    ///         this.testmanager = HMI.Core.Business.Entities.HMIApplication.ApplicationRepository.Resolve<ILanguageManager>();
    ///         //OK to use testmanager here...
    ///     }
    /// 
    ///     public void DoSomethingElse()
    ///     {
    ///         //BAD to use testmanger here, this might break the code, the program has to resolve the object again!
    ///     }
    /// }
    /// 
    /// Good:   
    /// public class MyClass
    /// {
    ///     //Do not define a variable for later use
    /// 
    ///     public void DoSomething()
    ///     {
    ///         //Implicit resolve here
    ///         ILanguageManager testmanager = HMI.Core.Business.Entities.HMIApplication.ApplicationRepository.Resolve<ILanguageManager>();
    ///         //OK to use testmanager here...
    ///     }
    /// 
    ///     public void DoSomethingElse()
    ///     {
    ///         //Here we resolve the object we want to use
    ///         ILanguageManager testmanager = HMI.Core.Business.Entities.HMIApplication.ApplicationRepository.Resolve<ILanguageManager>();
    ///         //OK to use testmanager here...
    ///     }
    /// }
    /// A complete example:
    /// 
    /// 1) Register the ILanguageManager object in the container. This should be done at system start in the Main 
    /// method of a project.
    /// HMI.Core.Business.Entities.HMIApplication.ApplicationRepository.RegisterAsSingleton&lt;ILanguageManager, LanguageManager&gt;();
    /// </summary>
    public interface IBAContainerFacade
    {
        /// <summary>
        /// Registers a type mapping with the container.
        /// When a parent type is registered with this method, instances of the registered type.
        /// will be injected for any dependency that is detected.
        /// </summary>
        /// <typeparam name="I">Type to register. This can be an open generic type.</typeparam>
        /// <typeparam name="T">Type that will be injected.</typeparam>
        /// <returns>The <see cref="IBAContainerFacade"/> object that this method was called on.</returns>
        IBAContainerFacade RegisterType<I, T>() where T : class;

        /// <summary>
        /// Registers a type mapping with the container.
        /// When a parent type is registered with this method, instances of the registered type.
        /// will be injected for any dependency that is detected.
        /// </summary>
        /// <typeparam name="I">Type to register. This can be an open generic type.</typeparam>
        /// <typeparam name="T">Type that will be injected.</typeparam>
        /// <param name="name">Name for registration.</param>
        /// <returns>The <see cref="IBAContainerFacade"/> object that this method was called on.</returns>
        IBAContainerFacade RegisterType<I, T>(string name) where T : class;

        /// <summary>
        /// Registers a type and a mapping to that type with the container.
        /// When a parent type is registered with this method, instances of 
        /// the type it maps to will be returned.
        /// </summary>
        /// <param name="I">Type that will be requested.</param>
        /// <param name="T">Type that will actually be returned.</param>
        /// <returns>The <see cref="IBAContainerFacade"/> object that this method was called on.</returns>
        IBAContainerFacade RegisterType(Type I, Type T);

        /// <summary>
        /// Registers a type and a mapping to that type with the container.
        /// When a parent type is registered with this method, instances of 
        /// the type it maps to will be returned.
        /// </summary>
        /// <param name="I">Type that will be requested.</param>
        /// <param name="T">Type that will actually be returned.</param>
        /// <param name="name">Name for registration.</param>
        /// <returns>The <see cref="IBAContainerFacade"/> object that this method was called on.</returns>
        IBAContainerFacade RegisterType(Type I, Type T, string name);

        /// <summary>
        /// Register an existing instance as a singleton
        /// </summary>
        /// <typeparam name="T">type of instance</typeparam>
        /// <param name="instance">instance</param>
        /// <returns>the container</returns>
        IBAContainerFacade RegisterInstance<T>(object instance);

        /// <summary>
        /// Registers a type mapping with the container. The mapping is set up as a singleton, meaning that
        /// every time an instance of this type is resolved, the same instance is returned.
        /// </summary>
        /// <typeparam name="I">Type to register.</typeparam>
        /// <typeparam name="T">Concrete type to resolve for <typeparamref name="I"/>.</typeparam>
        /// <returns>The <see cref="IBAContainerFacade"/> object that this method was called on.</returns>
        IBAContainerFacade RegisterAsSingleton<I, T>() where T : class;

        /// <summary>
        /// Registers a type mapping with the container. The mapping is set up as a singleton, meaning that
        /// every time an instance of this type is resolved, the same instance is returned.
        /// </summary>
        /// <typeparam name="I">Type to register.</typeparam>
        /// <typeparam name="T">Concrete type to resolve for <typeparamref name="I"/>.</typeparam>
        /// <param name="name">Name for registration.</param>
        /// <returns>The <see cref="IBAContainerFacade"/> object that this method was called on.</returns>
        IBAContainerFacade RegisterAsSingleton<I, T>(string name) where T : class;

        /// <summary>
        /// Registers a type mapping with the container. The mapping is set up as a singleton, meaning that
        /// every time an instance of this type is resolved, the same instance is returned.
        /// </summary>
        /// <param name="I">Type to register.</param>
        /// <param name="T">Concrete type to resolve for <paramref name="I"/>.</param>
        /// <returns>The <see cref="IBAContainerFacade"/> object that this method was called on.</returns>
        IBAContainerFacade RegisterAsSingleton(Type I, Type T);

        /// <summary>
        /// Registers a type mapping with the container. The mapping is set up as a singleton, meaning that
        /// every time an instance of this type is resolved, the same instance is returned.
        /// </summary>
        /// <param name="I">Type to register.</param>
        /// <param name="T">Concrete type to resolve for <paramref name="I"/>.</param>
        /// <param name="name">Name for registration.</param>
        /// <returns>The <see cref="IBAContainerFacade"/> object that this method was called on.</returns>
        IBAContainerFacade RegisterAsSingleton(Type I, Type T, string name);

        /// <summary>
        /// Resolve an instance of the requested type from BAContainer.
        /// </summary>
        /// <typeparam name="T">Type of object to get from BAContainer.</typeparam>
        /// <returns>The retrieved object.</returns>
        T Resolve<T>();

        /// <summary>
        /// Resolve an instance of the requested type from BAContainer.
        /// </summary>
        /// <typeparam name="T">Type of object to get from BAContainer.</typeparam>
        /// <param name="parameter">Dictionary with the constructor parameters (mathing a string with a object)</param>
        /// <returns>The retrieved object.</returns>
        T Resolve<T>(IDictionary<string, object> parameter);

        /// <summary>
        /// Resolve an instance of the requested type from the container.
        /// </summary>
        /// <typeparam name="T">Type of object to get from the BAcontainer.</typeparam>
        /// <param name="name">Name of registered object to get from BAContainer.</param>
        /// <returns>The retrieved object.</returns>
        T Resolve<T>(string name);

        /// <summary>
        /// Resolve an instance of the requested type from the container.
        /// </summary>
        /// <param name="t">Type of object to get from BAContainer.</param>
        /// <param name="parameter">Dictionary with the constructor parameters (mathing a string with a object)</param>
        /// <returns>The retrieved object.</returns>
        object Resolve(Type t, IDictionary<string, object> parameter);

        /// <summary>
        /// Resolve an instance of the requested type from the container.
        /// </summary>
        /// <param name="t">Type of object to get from BAContainer.</param>
        /// <returns>The retrieved object.</returns>
        object Resolve(Type t);

        /// <summary>
        /// Resolve all instances of the requested type.
        /// </summary>
        /// <typeparam name="T">Type of object to get from BAContainer.</typeparam>
        /// <returns>All the registered objects of that type.</returns>
        IEnumerable<T> ResolveAll<T>() where T : class;

        /// <summary>
        /// Returns if the object is registered
        /// </summary>
        /// <param name="typeToCheck">Objecttype to check</param>
        /// <returns>True if the object is registered else false</returns>
        bool IsRegistered(Type typeToCheck);
    }
}
