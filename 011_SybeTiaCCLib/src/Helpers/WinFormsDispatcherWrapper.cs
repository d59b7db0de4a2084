/*
 * Adapts a WinForms Control to IMCDispatcher so callers can run work on the control's UI thread.
 * Each method checks InvokeRequired: from another thread it marshals the work through Invoke or
 * BeginInvoke, and on the UI thread it runs the delegate inline.
 */
using SybeTia.CCLib.Interface;
using System;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace SybeTia.CCLib.Helpers
{
    public class WinFormsDispatcherWrapper : IMCDispatcher
    {
        private readonly Control _control;

        public WinFormsDispatcherWrapper(Control control)
        {
            _control = control ?? throw new ArgumentNullException(nameof(control));
        }

        /// <summary>
        /// Blocks until the action has run on the UI thread; an exception from the action surfaces
        /// in the caller.
        /// </summary>
        public void Invoke(Action action)
        {
            if (action == null)
                throw new ArgumentNullException(nameof(action));

            if (_control.InvokeRequired)
            {
                _control.Invoke(action);
            }
            else
            {
                action();
            }
        }

        /// <summary>
        /// From another thread, queues the action with BeginInvoke and returns a task that
        /// completes or faults once it has run, without blocking the caller. On the UI thread the
        /// action runs at once, so an exception is thrown directly rather than stored in the task.
        /// </summary>
        public Task InvokeAsync(Action action)
        {
            if (action == null)
                throw new ArgumentNullException(nameof(action));

            if (_control.InvokeRequired)
            {
                TaskCompletionSource<bool> tcs = new TaskCompletionSource<bool>();

                _control.BeginInvoke(new Action(() =>
                {
                    try
                    {
                        action();

                        tcs.SetResult(true);

                        return;
                    }
                    catch (Exception ex)
                    {
                        tcs.SetException(ex);
                    }
                }));


                return tcs.Task;
            }
            else
            {
                action();

                return Task.CompletedTask;
            }
        }

        /// <summary>
        /// Same pattern as InvokeAsync(Action), with the function's result carried by the task. On
        /// the UI thread Task.FromResult wraps a value already computed, so an exception escapes
        /// synchronously.
        /// </summary>
        public Task<T> InvokeAsync<T>(Func<T> function)
        {
            if (function == null)
                throw new ArgumentNullException(nameof(function));

            if (_control.InvokeRequired)
            {
                TaskCompletionSource<T> tcs = new TaskCompletionSource<T>();

                _control.BeginInvoke(new Action(() =>
                {
                    try
                    {
                        var result = function();

                        tcs.SetResult(result);

                        return;
                    }
                    catch (Exception ex)
                    {
                        tcs.SetException(ex);
                    }
                }));


                return tcs.Task;
            }
            else
            {
                return Task.FromResult(function());
            }
        }

        /// <summary>
        /// True when the caller is already on the control's thread, so the control can be used
        /// without marshaling.
        /// </summary>
        public bool CheckAccess()
        {
            return !_control.InvokeRequired;
        }
    }
}
