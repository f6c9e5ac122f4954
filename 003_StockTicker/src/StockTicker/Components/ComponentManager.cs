/*
 * Creates, stores and disposes the application's components, holding at most one instance per
 * requested type. Create builds an instance with Activator from the given constructor arguments
 * and registers it under typeof(T). Get returns it by the same key. Dispose disposes every
 * registered component and empties the registry.
 */
using System;
using System.Collections.Generic;
using StockTicker.Utility;
using StockTicker.Components.BugReporter;
using NLog;

namespace StockTicker.Components
{
    public class ComponentManager : IDisposable
    {
        #region Logging

        private static Logger Log = LogManager.GetCurrentClassLogger();
        #endregion
        #region Constructor

        /// <summary>
        /// The settings argument is only checked for null; it is not stored.
        /// </summary>
        public ComponentManager(Settings settings)
        {
            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }
            this.components = new Dictionary<Type, IComponent>();
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Components are keyed by the type parameter, not the runtime type of the created object,
        /// so Get must be called with the same T. A second Create for the same T throws before
        /// anything is constructed. Activator matches the args against T's constructors, e.g.
        /// Create&lt;BugReportManager&gt;(notifier, network).
        /// </summary>
        public T Create<T>(params object[] args) where T : IComponent
        {
            if (components.ContainsKey(typeof(T)))
            {
                throw new ApplicationException("Component Manager already has component of type " + typeof(T) + " registered.");
            }
            Log.Info("Creating component of type " + typeof(T).FullName);
            IComponent created = System.Activator.CreateInstance(typeof(T), args) as IComponent;
            if (created == null)
            {
                Log.Error("Failed to create component of type " + typeof(T).FullName);
                throw new ApplicationException("Failed to create component, expected it to inherit from IComponent.");
            }
            components[typeof(T)] = created;
            return (T)created;
        }

        public T Get<T>()
        {
            if (!components.ContainsKey(typeof(T)))
            {
                throw new ArgumentException("Component Manager doesn't contain component of requested type.");
            }
            // The cast goes through object because T is not constrained to IComponent here.
            return (T)(object)components[typeof(T)];
        }

        #endregion

        #region Private Fields

        private Dictionary<Type, IComponent> components;
        #endregion

        #region IDisposable
        #region Destructor
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                // After the registry is cleared, Get throws for every type and Create may register
                // any type again.
                foreach (IComponent component in components.Values)
                {
                    Log.Info("Disposing component: " + component.GetType());
                    component.Dispose();
                }
                components.Clear();
            }
        }
        #endregion
        #endregion
    }
}
