// Stand-in for Spring.Social.Dropbox's API types (namespace Spring.Social.Dropbox.Api), with only the members that
// Miralix calls. LocalDropbox implements IDropbox over a local folder.
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using Spring.IO;

namespace Spring.Social.Dropbox.Api
{
  public enum AccessLevel { Full, AppFolder }

  public interface IDropbox
  {
    Task<DropboxProfile> GetUserProfileAsync();

    /// <summary>The changes since the cursor of an earlier page; all entries when the cursor is null.</summary>
    Task<DeltaPage> DeltaAsync(string cursor);

    /// <summary>The entries directly in the folder whose names hold the query, case ignored.</summary>
    Task<IList<Entry>> SearchAsync(string path, string query);

    Task<DropboxFile> DownloadFileAsync(string path);

    /// <summary>Writes the file. When overwrite is false, or revision is not the file's current one, an existing file
    /// is kept and the upload takes a new name "name (n).ext".</summary>
    Task<Entry> UploadFileAsync(IResource file, string path, bool overwrite, string revision, CancellationToken cancellationToken);

    Task<Entry> CreateFolderAsync(string path);

    Task<Entry> DeleteAsync(string path);
  }

  public class DropboxProfile
  {
    public string DisplayName { get; internal set; }
  }

  public class Entry
  {
    /// <summary>The path from the Dropbox root, "/" separated, e.g. "/B1.lol2/info.lol".</summary>
    public string Path { get; internal set; }

    /// <summary>A number that grows each time the file changes.</summary>
    public string Revision { get; internal set; }

    public bool IsDirectory { get; internal set; }
  }

  public class DropboxFile
  {
    public Entry Metadata { get; internal set; }

    public byte[] Content { get; internal set; }
  }

  public class DeltaEntry
  {
    public string Path { get; internal set; }

    /// <summary>Null when the entry was deleted.</summary>
    public Entry Metadata { get; internal set; }
  }

  public class DeltaPage
  {
    public IList<DeltaEntry> Entries { get; internal set; }

    /// <summary>Passed to the next DeltaAsync call to get the changes after this page.</summary>
    public string Cursor { get; internal set; }
  }

  public class DropboxApiException : Exception
  {
    public DropboxApiException(string message) : base(message) { }
  }
}
