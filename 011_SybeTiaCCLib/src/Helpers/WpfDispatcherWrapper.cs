using System;
using System.Windows.Threading;
using SybeTia.CCLib.Interface;

namespace SybeTia.CCLib.Helpers
{
    /// <summary>
    /// Wrapper for System.Windows.Threading.Dispatcher
    /// Allows sharing UI thread dispatcher across assemblies without direct WPF dependency
    /// </summary>
    public class WpfDispatcherWrapper : IMCDispatcher
    {
        /// <summary>
        /// Every call is marshalled through this one dispatcher, so all work runs on the thread
        /// that owns it.
        /// </summary>
        private readonly Dispatcher _dispatcher;

        public WpfDispatcherWrapper(Dispatcher dispatcher)
        {
            // A null dispatcher is rejected at construction, so later calls never need to check
            // for it.
            _dispatcher = dispatcher ?? throw new ArgumentNullException(nameof(dispatcher));
        }

        /// <summary>
        /// Execute action on UI thread synchronously
        /// </summary>
        public void Invoke(Action action)
        {
            if (action == null)
                throw new ArgumentNullException(nameof(action));

            // Blocks the caller until the action has run; an exception thrown by the action
            // reaches the caller.
            _dispatcher.Invoke(action, DispatcherPriority.Normal);
        }

        /// <summary>
        /// Execute action on UI thread asynchronously
        /// </summary>
        public async System.Threading.Tasks.Task InvokeAsync(Action action)
        {
            if (action == null)
                throw new ArgumentNullException(nameof(action));

            // Awaiting the operation lets exceptions from the action surface in the returned task.
            await _dispatcher.InvokeAsync(action, DispatcherPriority.Normal);
        }

        /// <summary>
        /// Execute function on UI thread asynchronously and return result
        /// </summary>
        public async System.Threading.Tasks.Task<T> InvokeAsync<T>(Func<T> function)
        {
            if (function == null)
                throw new ArgumentNullException(nameof(function));

            // The value returned by the function on the UI thread becomes the result of the task.
            return await _dispatcher.InvokeAsync(function, DispatcherPriority.Normal);
        }

        /// <summary>
        /// Check if current thread has access to dispatcher
        /// </summary>
        public bool CheckAccess()
        {
            // True only on the dispatcher's own thread, where Invoke can be skipped and the code
            // run directly.
            return _dispatcher.CheckAccess();
        }
    }
}
