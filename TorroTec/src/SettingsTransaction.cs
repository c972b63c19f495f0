/*
 * Serializes loading, saving and merged updating of an ApplicationSettingsBase instance under a
 * shared lock keyed by the entry assembly's path and version, retrying reads and writes that fail
 * with I/O errors. Each settings object gets one tracker through a weak table, and it records the
 * names of settings changed via SettingChanging. UpdateLocked captures those pending values,
 * reloads from disk with tracking suppressed, reapplies the captured values, runs the caller's
 * change and then the caller's write. Every public method clears the tracker once its work inside
 * the lock is done.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Threading;

namespace TorroTec
{
    public static class SettingsTransaction
    {
        private static readonly TimeSpan s_lockTimeout = TimeSpan.FromSeconds(30);
        /// <summary>
        /// With MaxAttempts at 5, a steadily failing file is retried four times with about 800 ms
        /// of total sleep, and the fifth failure propagates.
        /// </summary>
        private static readonly TimeSpan s_retryDelay = TimeSpan.FromMilliseconds(200);
        /// <summary>
        /// Keyed weakly on the settings instance, so GetValue creates at most one tracker per
        /// instance and does not keep that instance alive.
        /// </summary>
        private static readonly ConditionalWeakTable<ApplicationSettingsBase, ChangeTracker> s_trackers
            = new ConditionalWeakTable<ApplicationSettingsBase, ChangeTracker>();
        private const int MaxAttempts = 5;

        /// <summary>
        /// Discards unsaved in-memory edits: Reload replaces the values, then the tracker forgets
        /// the recorded names.
        /// </summary>
        public static void LoadLocked(ApplicationSettingsBase settings)
        {
            var tracker = GetTracker(settings);
            using (AcquireSettingsLock())
            {
                // The opened configuration is thrown away; the call only makes a read failure
                // surface here, where it can be retried, before Reload runs.
                ValidateWithRetry();
                ReloadWithoutTracking(settings, tracker);
                tracker.Clear();
            }
        }

        /// <summary>
        /// Nothing is reloaded first, so the write works from the current in-memory values without
        /// merging in other processes' saves.
        /// </summary>
        public static void SaveLocked(ApplicationSettingsBase settings, Action write)
        {
            var tracker = GetTracker(settings);
            using (AcquireSettingsLock())
            {
                WriteWithRetry(write);
                tracker.Clear();
            }
        }

        public static void UpdateLocked<T>(T settings, Action<T> change, Action write)
            where T : ApplicationSettingsBase
        {
            var tracker = GetTracker(settings);
            using (AcquireSettingsLock())
            {
                ValidateWithRetry();
                // Must come before Reload, which would overwrite these values. For example, a
                // local change to Theme is kept while a Width saved elsewhere comes in from disk.
                var changed = CaptureChanged(settings, tracker.GetNames());
                ReloadWithoutTracking(settings, tracker);
                foreach (var item in changed)
                    settings[item.Key] = item.Value;
                // Runs after the merge, so the change sees fresh disk values plus the reapplied
                // local edits.
                change(settings);
                WriteWithRetry(write);
                tracker.Clear();
            }
        }

        private static KeyValuePair<string, object>[] CaptureChanged(ApplicationSettingsBase settings, string[] names)
        {
            var changed = new KeyValuePair<string, object>[names.Length];
            for (int i = 0; i < names.Length; i++)
                changed[i] = new KeyValuePair<string, object>(names[i], settings[names[i]]);
            return changed;
        }

        private static void ReloadWithoutTracking(ApplicationSettingsBase settings,
                                                 ChangeTracker tracker)
        {
            // Keeps any SettingChanging raised during the reload out of the recorded names; the
            // finally block restores tracking even if Reload throws.
            tracker.Suppressed = true;
            try { settings.Reload(); }
            finally { tracker.Suppressed = false; }
        }

        private static void ValidateWithRetry()
        {
            for (int attempt = 1; ; attempt++)
            {
                try
                {
                    ConfigurationManager.OpenExeConfiguration(
                        ConfigurationUserLevel.PerUserRoamingAndLocal);
                    return;
                }
                catch (ConfigurationErrorsException ex) when (attempt < MaxAttempts && IsSharingViolation(ex))
                {
                    Thread.Sleep(s_retryDelay);
                }
            }
        }

        private static void WriteWithRetry(Action write)
        {
            for (int attempt = 1; ; attempt++)
            {
                try
                {
                    write();
                    return;
                }
                catch (Exception ex) when (attempt < MaxAttempts && IsSharingViolation(ex))
                {
                    Thread.Sleep(s_retryDelay);
                }
            }
        }

        private static bool IsSharingViolation(Exception ex)
        {
            return ex is IOException ||
                   (ex is ConfigurationErrorsException && ex.InnerException is IOException);
        }

        private static IDisposable AcquireSettingsLock()
        {
            return SharedResourceLock.Acquire("settings", GetSettingsIdentity(), s_lockTimeout);
        }

        private static string GetSettingsIdentity()
        {
            var assembly = Assembly.GetEntryAssembly() ?? typeof(SettingsTransaction).Assembly;
            // Including the version gives each version its own lock; a null version leaves nothing
            // after the separator.
            return SharedResourceLock.NormalizePath(assembly.Location) + "|" +
                   assembly.GetName().Version?.ToString();
        }

        private static ChangeTracker GetTracker(ApplicationSettingsBase settings)
        {
            return s_trackers.GetValue(settings, CreateTracker);
        }

        private static ChangeTracker CreateTracker(ApplicationSettingsBase settings)
        {
            var tracker = new ChangeTracker();
            // Record can run on whichever thread raises the event, which is why ChangeTracker
            // locks its set.
            settings.SettingChanging += (sender, e) => tracker.Record(e.SettingName);
            return tracker;
        }

        private sealed class ChangeTracker
        {
            private readonly object _syncRoot = new object();
            private readonly HashSet<string> _changedNames
                = new HashSet<string>(StringComparer.Ordinal);
            /// <summary>
            /// Volatile, so a flag set on one thread is seen by Record on another without taking
            /// the lock.
            /// </summary>
            private volatile bool _suppressed;

            public bool Suppressed
            {
                get { return _suppressed; }
                set { _suppressed = value; }
            }

            public void Record(string name)
            {
                if (_suppressed) return;

                lock (_syncRoot)
                    _changedNames.Add(name);
            }

            /// <summary>
            /// Copies under the lock so callers get a snapshot that later Record calls cannot
            /// alter.
            /// </summary>
            public string[] GetNames()
            {
                lock (_syncRoot)
                    return new List<string>(_changedNames).ToArray();
            }

            public void Clear()
            {
                lock (_syncRoot)
                    _changedNames.Clear();
            }
        }
    }
}
