// Stand-in for ComponentAce ZipForge (class ComponentAce.Compression.ZipForge.ZipForge), written from the
// program's calls only. It hands the zip work on to System.IO.Compression: entry names are written with
// '/' and read with '\' or '/', and ExtractFiles writes nothing unless every entry lands inside BaseDir.
using System;
using System.IO;
using System.IO.Compression;
using System.Text.RegularExpressions;
using ComponentAce.Compression.Archiver;
using CompressionLevel = ComponentAce.Compression.Archiver.CompressionLevel;

namespace ComponentAce.Compression.ZipForge
{
    public class ZipForge
    {
        private Stream _stream;
        private ZipArchive _zip;
        private string _findMask;
        private int _findNext;

        public string FileName { get; set; }
        /// <summary>Entries are stored relative to this folder and extracted into it.</summary>
        public string BaseDir { get; set; }
        public bool UnicodeFilenames { get; set; }
        public Zip64Mode Zip64Mode { get; set; }
        public CompressionLevel CompressionLevel { get; set; } = CompressionLevel.Normal;
        public EncryptionAlgorithm EncryptionAlgorithm { get; set; }
        /// <summary>The entry that was added or extracted last.</summary>
        public ArchiveItem Current { get; private set; } = new ArchiveItem();

        /// <summary>FileMode.Open reads an existing archive; any other mode starts a new, empty one.</summary>
        public void OpenArchive(FileMode mode)
        {
            CloseArchive();
            try
            {
                bool create = mode != FileMode.Open;
                _stream = new FileStream(Norm(FileName), mode, create ? FileAccess.Write : FileAccess.Read);
                _zip = new ZipArchive(_stream, create ? ZipArchiveMode.Create : ZipArchiveMode.Read);
            }
            catch (Exception e) when (e is IOException || e is InvalidDataException || e is UnauthorizedAccessException || e is ArgumentException)
            {
                CloseArchive();
                throw new ArchiverException("Cannot open archive " + FileName + ": " + e.Message, e);
            }
        }

        /// <summary>Adds every file under BaseDir.</summary>
        public void AddFiles()
        {
            AddFiles(BaseDir);
        }

        /// <summary>Adds a file, or a folder with all that it holds, stored relative to BaseDir (or by
        /// its own name when it lies outside BaseDir). A path that doesn't exist adds nothing.</summary>
        public void AddFiles(string path)
        {
            Open();
            string full = Path.GetFullPath(Norm(path));
            string root = Root();
            string[] files = Directory.Exists(full) ? Directory.GetFiles(full, "*", SearchOption.AllDirectories)
                : File.Exists(full) ? new[] { full } : new string[0];
            foreach (string file in files)
            {
                if (string.Equals(file, Path.GetFullPath(Norm(FileName)), StringComparison.OrdinalIgnoreCase))
                    continue; // never the archive itself
                string name = file.StartsWith(root, StringComparison.OrdinalIgnoreCase)
                    ? file.Substring(root.Length)
                    : file.Substring(Path.GetDirectoryName(Directory.Exists(full) ? full : file).Length + 1);
                ZipArchiveEntry entry = _zip.CreateEntry(name.Replace(Path.DirectorySeparatorChar, '/'), Level());
                entry.LastWriteTime = File.GetLastWriteTime(file);
                using (Stream input = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                using (Stream output = entry.Open())
                    input.CopyTo(output);
                Current = Item(entry.FullName);
            }
        }

        /// <summary>Extracts the entries whose names fit the mask into BaseDir, keeping their stored
        /// folders and replacing files already there.</summary>
        public void ExtractFiles(string fileMask)
        {
            Open();
            string root = Root();
            foreach (ZipArchiveEntry entry in _zip.Entries)
                if (Fits(entry, fileMask) && !Target(root, entry).StartsWith(root, StringComparison.OrdinalIgnoreCase))
                    throw new ArchiverException("Entry " + entry.FullName + " lies outside " + BaseDir);
            foreach (ZipArchiveEntry entry in _zip.Entries)
            {
                if (!Fits(entry, fileMask)) continue;
                string target = Target(root, entry);
                Current = Item(entry.FullName);
                if (Current.FileName.Length == 0)
                {
                    Directory.CreateDirectory(target);
                    continue;
                }
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                using (Stream input = entry.Open())
                using (Stream output = File.Create(target))
                    input.CopyTo(output);
                File.SetLastWriteTime(target, entry.LastWriteTime.DateTime);
            }
        }

        public bool FindFirst(string fileMask, ref ArchiveItem item)
        {
            Open();
            _findMask = fileMask;
            _findNext = 0;
            return FindNext(ref item);
        }

        public bool FindNext(ref ArchiveItem item)
        {
            Open();
            while (_findNext < _zip.Entries.Count)
            {
                ZipArchiveEntry entry = _zip.Entries[_findNext++];
                if (Fits(entry, _findMask))
                {
                    item = Item(entry.FullName);
                    return true;
                }
            }
            return false;
        }

        /// <summary>Writes out a new archive and releases the file. Does nothing when no archive is open.</summary>
        public void CloseArchive()
        {
            _zip?.Dispose();
            _stream?.Dispose();
            _zip = null;
            _stream = null;
        }

        private void Open()
        {
            if (_zip == null) throw new ArchiverException("No archive is open");
        }

        private System.IO.Compression.CompressionLevel Level()
        {
            return CompressionLevel == CompressionLevel.None ? System.IO.Compression.CompressionLevel.NoCompression
                : CompressionLevel == CompressionLevel.Fastest ? System.IO.Compression.CompressionLevel.Fastest
                : System.IO.Compression.CompressionLevel.Optimal;
        }

        private string Root()
        {
            return Path.GetFullPath(Norm(BaseDir ?? ".")).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
        }

        private static string Target(string root, ZipArchiveEntry entry)
        {
            ArchiveItem item = Item(entry.FullName);
            try
            {
                return Path.GetFullPath(Path.Combine(root, item.StoredPath, item.FileName));
            }
            catch (Exception e) when (e is ArgumentException || e is NotSupportedException || e is PathTooLongException)
            {
                throw new ArchiverException("Bad entry name " + entry.FullName, e);
            }
        }

        private static bool Fits(ZipArchiveEntry entry, string fileMask)
        {
            string mask = fileMask == "*.*" ? "*" : fileMask;
            string pattern = "^" + Regex.Escape(mask).Replace(@"\*", ".*").Replace(@"\?", ".") + "$";
            return Regex.IsMatch(Item(entry.FullName).FileName, pattern, RegexOptions.IgnoreCase);
        }

        private static ArchiveItem Item(string entryName)
        {
            string name = entryName.Replace('\\', '/');
            int cut = name.LastIndexOf('/');
            return new ArchiveItem
            {
                StoredPath = cut < 0 ? string.Empty : name.Substring(0, cut).Replace('/', Path.DirectorySeparatorChar),
                FileName = name.Substring(cut + 1)
            };
        }

        /// <summary>Takes '\' and '/' in a path as this system's separator.</summary>
        private static string Norm(string path)
        {
            return path.Replace('\\', Path.DirectorySeparatorChar).Replace('/', Path.DirectorySeparatorChar);
        }
    }
}
