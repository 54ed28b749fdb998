// Stand-in for the outside Renvaren.IO.Zip library (ZipArchive), used by 003's backup and by the updaters of 003 and 002.
// It hands the work on to System.IO.Compression in the framework. Paths may use "\" as on Windows CE.
using System;
using System.IO;
using Compression = System.IO.Compression;

namespace Renvaren.IO.Zip
{
    public enum ZipArchiveMode { Create, Open }

    /// <summary>Told each file's name and the share of the work done, 0 to 100.</summary>
    public delegate void ZipProgressDelegate(object sender, string name, int percent);

    public class ZipArchive
    {
        private FileStream stream;
        private Compression.ZipArchive archive;

        public ZipArchive(string path, ZipArchiveMode mode, FileShare share)
        {
            path = Local(path);
            bool create = mode == ZipArchiveMode.Create;
            stream = new FileStream(path, create ? FileMode.Create : FileMode.Open, create ? FileAccess.ReadWrite : FileAccess.Read, share);
            try { archive = new Compression.ZipArchive(stream, create ? Compression.ZipArchiveMode.Create : Compression.ZipArchiveMode.Read); }
            catch { stream.Dispose(); throw; }
        }

        /// <summary>Adds one file, or a folder with all it holds, under pathInArchive ("" is the root).</summary>
        public void Add(string filePath, string pathInArchive, bool recurse, ZipProgressDelegate progress)
        {
            filePath = Local(filePath).TrimEnd(Path.DirectorySeparatorChar);
            string prefix = EntryName(pathInArchive);
            if (prefix.Length > 0) prefix += "/";
            string name = prefix + Path.GetFileName(filePath);
            if (Directory.Exists(filePath))
            {
                string[] files = Directory.GetFiles(filePath, "*", recurse ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly);
                for (int i = 0; i < files.Length; i++)
                {
                    string entry = name + "/" + files[i].Substring(filePath.Length + 1).Replace(Path.DirectorySeparatorChar, '/');
                    AddFile(files[i], entry);
                    if (progress != null) progress(this, entry, (i + 1) * 100 / files.Length);
                }
            }
            else
            {
                AddFile(filePath, name);
                if (progress != null) progress(this, name, 100);
            }
        }

        /// <summary>Extracts every entry under pathInArchive ("\" is the root) into destination, overwriting.</summary>
        public void Extract(string pathInArchive, string destination, ZipProgressDelegate progress)
        {
            destination = Local(destination);
            string prefix = EntryName(pathInArchive);
            if (prefix.Length > 0) prefix += "/";
            var entries = archive.Entries;
            for (int i = 0; i < entries.Count; i++)
            {
                Compression.ZipArchiveEntry entry = entries[i];
                string name = entry.FullName.Replace('\\', '/');
                if (!name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)) continue;
                string target = Path.Combine(destination, name.Substring(prefix.Length).Replace('/', Path.DirectorySeparatorChar));
                if (name.EndsWith("/"))
                    Directory.CreateDirectory(target);
                else
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(target));
                    using (Stream input = entry.Open())
                    using (FileStream output = new FileStream(target, FileMode.Create, FileAccess.Write))
                        input.CopyTo(output);
                }
                if (progress != null) progress(this, name, (i + 1) * 100 / entries.Count);
            }
        }

        /// <summary>Writes the archive out (when created) and lets the file go.</summary>
        public void Close()
        {
            if (archive != null) archive.Dispose();
            if (stream != null) stream.Dispose();
            archive = null;
            stream = null;
        }

        private void AddFile(string file, string entryName)
        {
            Compression.ZipArchiveEntry entry = archive.CreateEntry(entryName);
            entry.LastWriteTime = File.GetLastWriteTime(file);
            using (FileStream input = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (Stream output = entry.Open())
                input.CopyTo(output);
        }

        private static string EntryName(string path)
        {
            return (path ?? "").Replace('\\', '/').Trim('/');
        }

        private static string Local(string path)
        {
            return Path.DirectorySeparatorChar == '\\' ? path : path.Replace('\\', Path.DirectorySeparatorChar);
        }
    }
}
