/*
 * Defers an asynchronous factory until first access, then shares the one published task with every
 * awaiter.
 */
using System;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.Utilities
{
    public sealed class AsyncLazy<T> : Lazy<Task<T>>
    {
        /// <summary>
        /// Task.Run runs the factory's synchronous part on the thread pool.
        /// </summary>
        public AsyncLazy(Func<Task<T>> taskFactory) : base(() => Task.Run(taskFactory))
        {
        }

        public AsyncLazy(Func<Task<T>> taskFactory, System.Threading.LazyThreadSafetyMode mode) : base(() => Task.Run(taskFactory), mode)
        {
        }

        public TaskAwaiter<T> GetAwaiter() { return Value.GetAwaiter(); }
    }
}
