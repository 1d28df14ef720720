// Stand-in for ComponentAce ZipForge (namespace ComponentAce.Compression.Archiver): the option enums,
// the archive item and the exception that the program uses. Written from the program's calls only.
using System;

namespace ComponentAce.Compression.Archiver
{
    public enum Zip64Mode { Never, Disabled, Always }

    public enum CompressionLevel { None, Fastest, Normal }

    // No password is ever set, so the archives are written unencrypted whatever is chosen here.
    public enum EncryptionAlgorithm { None, Rijndael, Aes128 }

    /// <summary>One entry: StoredPath is its folder inside the archive ("" at the root, no trailing
    /// separator), FileName its name.</summary>
    public class ArchiveItem
    {
        public string StoredPath = string.Empty;
        public string FileName = string.Empty;
    }

    public class ArchiverException : Exception
    {
        public ArchiverException(string message, Exception inner = null) : base(message, inner) { }
    }
}
