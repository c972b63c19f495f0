/*
 * Builds a Word report in a hidden temporary file beside the destination and moves it into place
 * only if every step completes without cancellation. Caller callbacks create, finalize and prepare
 * publishing in a fixed order, with cancellation checked before each step and before the final
 * move. A lock on the normalized destination path is requested with zero wait; if none is
 * returned, OutputDestinationInUseException is thrown. The temporary file is removed on every
 * exit.
 */
using System;
using System.IO;

namespace TorroTec
{
    public static class WordReportPublisher
    {
        public static bool CreateAndPublish(string outputPath, bool replaceExisting, Action<string> createDocument,
            Action<string> finalizeDocument, Func<bool> isCancelled, Action beforePublish)
        {
            if (string.IsNullOrWhiteSpace(outputPath))
            {
                throw new ArgumentException("An output path is required.", nameof(outputPath));
            }
            if (createDocument == null)
            {
                throw new ArgumentNullException(nameof(createDocument));
            }
            if (finalizeDocument == null)
            {
                throw new ArgumentNullException(nameof(finalizeDocument));
            }
            if (isCancelled == null)
            {
                throw new ArgumentNullException(nameof(isCancelled));
            }
            if (beforePublish == null)
            {
                throw new ArgumentNullException(nameof(beforePublish));
            }

            var destinationLockPath = SharedResourceLock.NormalizePath(outputPath);
            using (var destinationLock = SharedResourceLock.TryAcquireOrNull(
                       "destination", destinationLockPath, TimeSpan.Zero)
                   ?? throw new OutputDestinationInUseException(outputPath))
            {
                var destination = Path.GetFullPath(outputPath);
                var directory = Path.GetDirectoryName(destination);
                // Keeping the temporary file in the destination's directory keeps File.Replace and
                // File.Move on the same volume, and the GUID name avoids clashing with existing
                // files.
                var temporaryPath = Path.Combine(directory, $".{Guid.NewGuid():N}.docx");

                try
                {
                    // Returning false at any check leaves the destination untouched, and the
                    // finally block discards whatever partial file exists.
                    if (isCancelled())
                    {
                        return false;
                    }

                    createDocument(temporaryPath);

                    if (isCancelled())
                    {
                        return false;
                    }

                    finalizeDocument(temporaryPath);

                    if (isCancelled())
                    {
                        return false;
                    }

                    beforePublish();

                    if (isCancelled())
                    {
                        return false;
                    }

                    // Replace passes no backup path, so the old file is not kept; when
                    // replaceExisting is false and the destination exists, File.Move throws
                    // instead.
                    if (replaceExisting && File.Exists(destination))
                    {
                        File.Replace(temporaryPath, destination, null);
                    }
                    else
                    {
                        File.Move(temporaryPath, destination);
                    }

                    return true;
                }
                finally
                {
                    // After a successful move or replace the temporary path no longer exists, so
                    // this deletes only leftovers from cancellation or failure.
                    if (File.Exists(temporaryPath))
                    {
                        File.Delete(temporaryPath);
                    }
                }
            }
        }
    }
}
