/*
 * Gives mutual exclusion over a named resource across processes with a session-local named mutex.
 * The name is a hash of kind and identity, so any string fits. Acquire throws on timeout and
 * TryAcquire reports failure. The returned handle releases and disposes the mutex when disposed.
 */
using System;
using System.Security.Cryptography;
using System.Text;
using System.Threading;

namespace TorroTec
{
    public static class SharedResourceLock
    {
        public static readonly TimeSpan SharedFileTimeout = TimeSpan.FromSeconds(120);

        /// <summary>
        /// The Local\ prefix scopes the mutex to the current Windows session.
        /// </summary>
        private const string MutexNamePrefix = @"Local\CALNEVIO.Lock.";

        public static IDisposable Acquire(string kind, string identity, TimeSpan timeout)
        {
            IDisposable handle;
            if (!TryAcquire(kind, identity, timeout, out handle))
                throw new SharedResourceBusyException($"Another process is using {identity}. Try again later.");

            return handle;
        }

        public static bool TryAcquire(string kind, string identity, TimeSpan timeout, out IDisposable handle)
        {
            Mutex mutex = new Mutex(false, GetMutexName(kind, identity));
            bool acquired;
            try
            {
                // A mutex whose owner exited without releasing it is still granted to this waiter,
                // so that case counts as acquired.
                acquired = mutex.WaitOne(timeout);
            }
            catch (AbandonedMutexException)
            {
                acquired = true;
            }

            if (!acquired)
            {
                mutex.Dispose();
                handle = null;
                return false;
            }

            handle = new Releaser(mutex);
            return true;
        }

        public static IDisposable TryAcquireOrNull(string kind, string identity, TimeSpan timeout)
        {
            IDisposable handle;
            return TryAcquire(kind, identity, timeout, out handle) ? handle : null;
        }

        public static string NormalizePath(string path)
        {
            // Relative, trailing-slash and differently cased paths to one file map to the same
            // lock.
            return System.IO.Path
                .GetFullPath(path)
                .TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
                .ToUpperInvariant();
        }

        public static string GetMutexName(string kind, string identity)
        {
            using (SHA256 sha256 = SHA256.Create())
            {
                // Keeps the first 16 of the 32 hash bytes as 32 hex characters.
                byte[] hash = sha256.ComputeHash(Encoding.UTF8.GetBytes(kind + "|" + identity));
                return MutexNamePrefix + BitConverter.ToString(hash, 0, 16).Replace("-", string.Empty);
            }
        }

        /// <summary>
        /// Mutex ownership is per thread, so the handle must be disposed on the thread that
        /// acquired it; a second Dispose does nothing.
        /// </summary>
        private sealed class Releaser : IDisposable
        {
            private Mutex _mutex;

            public Releaser(Mutex mutex)
            {
                _mutex = mutex;
            }

            public void Dispose()
            {
                if (_mutex == null)
                    return;

                try
                {
                    _mutex.ReleaseMutex();
                }
                finally
                {
                    _mutex.Dispose();
                    _mutex = null;
                }
            }
        }
    }

    /// <summary>
    /// Derives from TimeoutException so callers that catch timeouts also catch a busy lock.
    /// </summary>
    public sealed class SharedResourceBusyException : TimeoutException
    {
        public SharedResourceBusyException(string message)
            : base(message)
        {
        }
    }

    public sealed class OutputDestinationInUseException : InvalidOperationException
    {
        public OutputDestinationInUseException(string outputPath)
            : base($"Another run is writing this output file: {outputPath}")
        {
        }
    }
}
