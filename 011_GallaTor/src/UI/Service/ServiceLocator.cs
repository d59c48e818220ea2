using System;
using System.Collections.Generic;
using GallaTor.Extensions;

namespace GallaTor.UI.Service
{
    /// <summary>
    /// Process-wide registry keyed by the exact generic type used at registration; registering as
    /// an interface and asking for the concrete class does not match.
    /// </summary>
    public sealed class ServiceLocator
    {
        private static readonly object _mylock = new object();

        /// <summary>
        /// Created via a singleton pattern...
        /// </summary>
        private ServiceLocator() 
        { 
        }

        #region static

        /// <summary>
        /// The single instance.
        /// </summary>
        private static ServiceLocator _instance;

        /// <summary>
        /// The main container.
        /// </summary>
        private readonly Dictionary<Type, object> _container = new Dictionary<Type, object>();


        /// <summary>
        /// Adding a new service
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="element">Something</param>
        private void InternalRegister<T>(T element)
        {
            // A second registration of the same type throws; unregister it first to replace it.
            // The dictionary itself is unlocked, so only getting the instance is thread-safe.
            _container.Add(typeof(T), element);
        }

        /// <summary>
        /// Removing a service.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        private void InternalUnregister<T>()
        {
            // Removing a type that was never registered does nothing.
            if (_container.ContainsKey(typeof(T)))
                _container.Remove(typeof(T));
        }

        /// <summary>
        /// Removing a service.
        /// </summary>
        private void InternalUnregisterAll()
        {
            _container.Clear();
        }

        /// <summary>
        /// Retrieving a service.
        /// </summary>
        /// <typeparam name="T">Any type of services/object.</typeparam>
        /// <returns></returns>
        private T InternalRetrieve<T>()
        {
            // A null that was registered is returned as null, not reported as missing.
            if (_container.TryGetValue(typeof(T), out object result))
                return (T)result;

            // Unknown types raise ArgumentException with the type's full name, not a null result.
            throw new ArgumentException(CB_UI_Service.ServiceLocator_InternalRetrieve_ArgumentException.ToFormatInvariant(typeof(T).FullName));
        }

        /// <summary>
        /// Number of services registered.  
        /// </summary>
        private int InternalServiceCount => _container.Count;

        #endregion

        #region public static

        /// <summary>
        /// The main instance of this class (singleton)
        /// </summary>
        private static ServiceLocator Instance
        {
            get
            {
                // The lock ensures concurrent first calls create a single instance.
                lock (_mylock)
                {
                    if (_instance == null)
                        _instance = new ServiceLocator();

                    return _instance;
                }
            }
        }

        /// <summary>
        /// Registers a new service
        /// </summary>
        /// <typeparam name="T">Any type of services/object. Usually, an interface.</typeparam>
        /// <param name="element">Single service. Usually, implementation of an interface.</param>
        public static void Register<T>(T element) => Instance.InternalRegister<T>(element);

        /// <summary>
        /// Unregisters a service
        /// </summary>
        /// <typeparam name="T">Any type of services/object. Usually, an interface.</typeparam>
        public static void Unregister<T>() => Instance.InternalUnregister<T>();

        /// <summary>
        /// Unregisters all services
        /// </summary>
        public static void UnregisterAll() => Instance.InternalUnregisterAll();

        /// <summary>
        /// Retrieves a service
        /// </summary>
        /// <typeparam name="T">Any type of services/object. Usually, an interface.</typeparam>
        /// <returns>Single service. Usually, implementation of an interface.</returns>
        public static T Retrieve<T>() => Instance.InternalRetrieve<T>();

        /// <summary>
        /// Counts registered services and components
        /// </summary>
        public static int ServiceCount => Instance.InternalServiceCount;
        #endregion
    }
}
