/*
 * Copies, deletes and inspects folders and files, and turns raw path strings into folder paths,
 * names or cleaned paths. CopyDirectory walks a tree recursively and falls back to
 * TryCopyInUseFile, which can read a source another process holds open for writing;
 * TryDeleteFolders uses IsFileLocked to skip any folder holding a file it cannot open exclusively.
 * GetAbsoluteFolderPathOrEmpty relies on IsAbsoluteWindowsPath to reject relative input. Copy and
 * delete failures are mostly written to the console rather than thrown.
 */
using System.IO;


namespace SybeTia.CLib.Helpers
{
    public class FolderHelper
    {

        public static void CopyDirectory(DirectoryInfo source, DirectoryInfo targetParent, string newName = null)
        {



            // With no newName the files land directly in targetParent; recursive calls always pass
            // a name, so each subfolder gets a matching directory under the target.
            DirectoryInfo target = string.IsNullOrEmpty(newName) ? targetParent : targetParent.CreateSubdirectory(newName);

            foreach (FileInfo fi in source.GetFiles())
            {
                try
                {
                    // Copies overwrite existing files; any exception, not only a lock, sends the
                    // file to the shared-read fallback.
                    fi.CopyTo(Path.Combine(target.FullName, fi.Name), true);
                }
                catch
                {
                    TryCopyInUseFile(fi.FullName, Path.Combine(target.FullName, fi.Name));


                }

            }

            foreach (DirectoryInfo dir in source.GetDirectories())
            {
                CopyDirectory(dir, target, dir.Name);

            }

        }

        public static bool TryCopyInUseFile(string sourcePath, string destPath)
        {
            try
            {

                // FileShare.ReadWrite lets this open succeed while another process still has the
                // file open for writing.
                using var sourceStream = new FileStream(
                     sourcePath,
                     FileMode.Open,
                     FileAccess.Read,
                     FileShare.ReadWrite);

                // FileMode.Create truncates an existing destination; only IOException is caught,
                // so an access-denied error reaches the caller.
                using var destStream = new FileStream(
                    destPath,
                    FileMode.Create,
                    FileAccess.Write,
                    FileShare.None);

                sourceStream.CopyTo(destStream);


                return true;
            }
            catch (IOException ex)
            {
                Console.WriteLine("Copy failed: " + ex.Message);
                return false;

            }
        }

        public static void TryDeleteFolders(List<string> selectedFoldersPath, TimeSpan? allOlderThanThisTime = null)
        {
            // A null or zero age disables the age check; otherwise a folder created two hours ago
            // is skipped under a one-day minimum, since 2 h is less than 1 day.
            TimeSpan minAge = allOlderThanThisTime ?? TimeSpan.Zero;
            DateTime now = DateTime.Now;

            foreach (var folder in selectedFoldersPath)
            {
                if (!Directory.Exists(folder))
                    continue;

                if (minAge != TimeSpan.Zero)
                {
                    DateTime creation = Directory.GetCreationTime(folder);
                    if (now - creation < minAge)
                        continue;
                }

                // Check for locked files
                if (Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
                              .Any(IsFileLocked))
                    continue; // skip locked folder

                // Safe deletion
                try
                {
                    // A folder is deleted only when it exists, is old enough and no file in it, at
                    // any depth, is locked; a failure here still lets the loop go on to the next
                    // folder.
                    Directory.Delete(folder, recursive: true);
                    Console.WriteLine("Deleted: " + folder);
                }
                catch (Exception ex)
                {
                    Console.WriteLine($"Failed to delete {folder}: {ex.Message}");
                }
            }
        }

        private static bool IsFileLocked(string filePath)
        {
            try
            {
                // Opening for read and write with FileShare.None fails if any other handle is open
                // on the file, so success means no process is using it at this moment.
                using var stream = new FileStream(filePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None);
                return false; // if opened successfully, not locked
            }
            catch (IOException)
            {
                return true; // file is locked
            }
            catch (UnauthorizedAccessException)
            {
                return true; // read-only or denied: the folder can't be deleted either
            }
        }

        /// <summary>
        /// Returns the last segment of the path whether or not it exists: C:\data\reports gives
        /// reports.
        /// </summary>
        public static string GetFolderName(string path)
        {
            if (string.IsNullOrEmpty(path))
                return string.Empty;

            DirectoryInfo di = new(path);

            return di.Name;


        }

        public static string GetFileName(string path)
        {
            if (string.IsNullOrEmpty(path))
                return string.Empty;

            FileInfo di = new(path);
            // Name drops the folder and GetFileNameWithoutExtension the last extension:
            // C:\x\archive.tar.gz gives archive.tar.
            string fileName = Path.GetFileNameWithoutExtension(di.Name);

            return fileName;

        }

        public static string GetFileFolderPath(string path)
        {
            if (string.IsNullOrEmpty(path))
                return string.Empty;

            // GetDirectoryName returns null for a root such as C:\, which becomes an empty string.
            return Path.GetDirectoryName(path) ?? string.Empty;

        }


        /// <summary>
        /// On Windows, C:/data/file.txt gives C:\data, and C:\data\ also gives C:\data because the
        /// trailing separator leaves an empty file name; blank or relative input gives an empty
        /// string.
        /// </summary>
        public static string GetAbsoluteFolderPathOrEmpty(string path)
        {
            if (string.IsNullOrWhiteSpace(path))
                return string.Empty;

            // 1. Baseline cleanup — normalize separators, trim spaces.
            path = path.Trim().Replace(Path.AltDirectorySeparatorChar, Path.DirectorySeparatorChar);

            // 2. Fast reject: not absolute → return empty.
            if (!IsAbsoluteWindowsPath(path))
                return string.Empty;

            // 3. Strip filename (if present), leaving only the folder.
            string? folder = Path.GetDirectoryName(path);

            // Happens with malformed UNC like \server  or \\server
            if (string.IsNullOrWhiteSpace(folder))
                return string.Empty;

            // 4. Keep it tidy.
            return folder.Replace(Path.AltDirectorySeparatorChar, Path.DirectorySeparatorChar);
        }



        /// <summary>
        /// "C:\x" counts as absolute; "C:x" and "\x" do not. A UNC path needs at least three
        /// segments. Where "/" separates folders, "/x" counts as absolute too.
        /// </summary>
        private static bool IsAbsoluteWindowsPath(string path)
        {
            if (Path.DirectorySeparatorChar == '/' && path.StartsWith("/"))
                return true;

            // Case A: classic local path  C:\something
            if (path.Length >= 3 &&
                char.IsLetter(path[0]) &&
                path[1] == ':' &&
                path[2] == Path.DirectorySeparatorChar)
                return true;

            // Case B: UNC paths starting with \\
            if (path.StartsWith(@"\\") == false)
                return false;

            // Verify UNC structure: \\server\share\...
            var parts = path.Split(
                Path.DirectorySeparatorChar,
                StringSplitOptions.RemoveEmptyEntries);

            // For \\srv\share\file the empty entries vanish and three parts remain, so it passes;
            // \\srv\share alone has two and fails.
            return parts.Length >= 3;   // server + share + anything
        }


        /// <summary>
        /// Takes a file path and creates its parent folder with any missing ancestors; a bare file
        /// name has no directory part, so nothing is created.
        /// </summary>
        public static void EnsureDirectoryExists(string filePath)
        {
            string directory = Path.GetDirectoryName(filePath);
            if (!string.IsNullOrEmpty(directory) && !Directory.Exists(directory))
            {
                Directory.CreateDirectory(directory);
            }
        }

        public static string RemoveInvalidPathCharacters(string path)
        {
            if (string.IsNullOrWhiteSpace(path))
                return string.Empty;

            // Normalize all slashes to Windows style for consistent handling
            path = path.Replace(Path.AltDirectorySeparatorChar, Path.DirectorySeparatorChar);

            // Extract root (e.g., "D:\" or "\\server\share\")
            string root = Path.GetPathRoot(path) ?? string.Empty;
            // The root is kept as is, so the drive colon in C:\ survives while a colon later in
            // the path is removed.
            string rest = path.Substring(root.Length);

            // Clean invalid characters for the rest of the path
            var invalidPathChars = new HashSet<char>(Path.GetInvalidPathChars()
                .Where(c => c != Path.DirectorySeparatorChar && c != Path.AltDirectorySeparatorChar));

            // Remove any invalid path chars except separators
            string cleanedRest = new string(rest.Where(c => !invalidPathChars.Contains(c)).ToArray());

            // Also remove invalid file name chars per segment
            var invalidFileNameChars = new HashSet<char>(Path.GetInvalidFileNameChars()
                .Where(c => c != Path.DirectorySeparatorChar && c != Path.AltDirectorySeparatorChar));

            // Empty segments are kept, so doubled separators stay doubled; on Windows
            // C:\re?ports\a*b.txt becomes C:\reports\ab.txt.
            var segments = cleanedRest
                .Split(Path.DirectorySeparatorChar)
                .Select(segment => new string(segment.Where(c => !invalidFileNameChars.Contains(c)).ToArray()));

            string cleanedPath = root + string.Join(Path.DirectorySeparatorChar, segments);

            return cleanedPath;
        }


        /// <summary>
        /// Both streams use 81920-byte async buffers; the destination is created or truncated, and
        /// a cancelled or failed copy leaves the bytes already written in it.
        /// </summary>
        public static async Task CopyFileAsync(string sourcePath, string destinationPath, CancellationToken cancellationToken = default)
        {
            using var sourceStream = new FileStream(
                sourcePath,
                FileMode.Open,
                FileAccess.Read,
                FileShare.Read,
                bufferSize: 81920,
                useAsync: true);

            using var destinationStream = new FileStream(
                destinationPath,
                FileMode.Create,
                FileAccess.Write,
                FileShare.None,
                bufferSize: 81920,
                useAsync: true);

            await sourceStream.CopyToAsync(destinationStream, 81920, cancellationToken)
                              .ConfigureAwait(false);
        }





    }

}
