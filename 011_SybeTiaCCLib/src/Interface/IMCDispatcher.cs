using System;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    /// <summary>
    /// Interface to abstract dispatcher behavior across assemblies
    /// Allows sharing UI thread access without direct WPF dependency
    /// </summary>
    public interface IMCDispatcher
    {
        /// <summary>
        /// Execute action on UI thread synchronously
        /// </summary>
        void Invoke(Action action);
        
        /// <summary>
        /// Execute action on UI thread asynchronously
        /// </summary>
        Task InvokeAsync(Action action);
        
        /// <summary>
        /// Execute function on UI thread asynchronously
        /// </summary>
        Task<T> InvokeAsync<T>(Func<T> function);
        
        /// <summary>
        /// Check if current thread has access to dispatcher
        /// </summary>
        bool CheckAccess();
    }
}
