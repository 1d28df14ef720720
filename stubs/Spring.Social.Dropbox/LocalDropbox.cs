// Stand-in for the Dropbox service behind Spring.Social.Dropbox: the remote side is a local folder. The environment
// variable MIRALIX_DROPBOX_DIR names the account folder (default: <LocalApplicationData>/Miralix/Dropbox); the files
// are in its subfolder "files", and "deleted.log" records each deletion (time, path) for DeltaAsync. A file's revision
// is its last write time in ticks, so it grows with every upload and stays the same until the file changes.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Spring.IO;

namespace Spring.Social.Dropbox.Api
{
  internal class LocalDropbox : IDropbox
  {
    static readonly object logLock = new object();

    static string Account
    {
      get
      {
        string folder = Environment.GetEnvironmentVariable("MIRALIX_DROPBOX_DIR");
        if (string.IsNullOrEmpty(folder))
          folder = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Miralix", "Dropbox");
        return folder;
      }
    }

    static string Root { get { return System.IO.Path.Combine(Account, "files"); } }

    static string DeletedLog { get { return System.IO.Path.Combine(Account, "deleted.log"); } }

    /// <summary>"/a/b", "a/b" and "\a\b" all give "/a/b".</summary>
    static string Normalize(string path)
    {
      return "/" + path.Replace('\\', '/').Trim('/');
    }

    static string LocalPath(string path)
    {
      return System.IO.Path.Combine(Root, Normalize(path).Substring(1).Replace('/', System.IO.Path.DirectorySeparatorChar));
    }

    static Entry EntryOf(string localPath)
    {
      bool isDirectory = Directory.Exists(localPath);
      if (!isDirectory && !File.Exists(localPath)) return null;
      string relative = localPath.Substring(Root.Length).Replace(System.IO.Path.DirectorySeparatorChar, '/');
      DateTime written = isDirectory ? Directory.GetLastWriteTimeUtc(localPath) : File.GetLastWriteTimeUtc(localPath);
      return new Entry { Path = Normalize(relative), IsDirectory = isDirectory, Revision = written.Ticks.ToString() };
    }

    static Entry Existing(string path)
    {
      Entry entry = EntryOf(LocalPath(path));
      if (entry == null) throw new DropboxApiException("Path not found: " + Normalize(path));
      return entry;
    }

    public Task<DropboxProfile> GetUserProfileAsync()
    {
      return Task.FromResult(new DropboxProfile { DisplayName = Environment.UserName });
    }

    public Task<DeltaPage> DeltaAsync(string cursor)
    {
      return Task.Run(() =>
      {
        long since = cursor == null ? long.MinValue : long.Parse(cursor);
        string now = DateTime.UtcNow.Ticks.ToString();
        Directory.CreateDirectory(Root);
        // Folders also come back in a later page when entries directly in them are added or
        // removed, since a folder's revision is its last write time and the file system updates
        // that time then.
        var entries = Directory.GetFileSystemEntries(Root, "*", SearchOption.AllDirectories).Select(EntryOf)
          .Where(e => e != null && long.Parse(e.Revision) > since)
          .Select(e => new DeltaEntry { Path = e.Path, Metadata = e }).ToList();
        if (cursor != null && File.Exists(DeletedLog))
        {
          lock (logLock)
            foreach (string[] line in File.ReadAllLines(DeletedLog).Select(l => l.Split('\t')))
              if (long.Parse(line[0]) > since && EntryOf(LocalPath(line[1])) == null)
                entries.Add(new DeltaEntry { Path = line[1] });
        }
        return new DeltaPage { Entries = entries, Cursor = now };
      });
    }

    public Task<IList<Entry>> SearchAsync(string path, string query)
    {
      return Task.Run(() =>
      {
        string folder = LocalPath(path);
        if (!Directory.Exists(folder)) return (IList<Entry>)new List<Entry>();
        // Only the folder's direct entries are searched, where Dropbox's search also looks through
        // its subfolders.
        return (IList<Entry>)Directory.GetFileSystemEntries(folder)
          .Where(p => System.IO.Path.GetFileName(p).IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0)
          .Select(EntryOf).ToList();
      });
    }

    public Task<DropboxFile> DownloadFileAsync(string path)
    {
      return Task.Run(() =>
      {
        Entry entry = Existing(path);
        if (entry.IsDirectory) throw new DropboxApiException("Path is a folder: " + entry.Path);
        return new DropboxFile { Metadata = entry, Content = File.ReadAllBytes(LocalPath(path)) };
      });
    }

    /// <summary>
    /// The cancellation token only stops a task that has not started yet; a copy under way runs to
    /// its end.
    /// </summary>
    public Task<Entry> UploadFileAsync(IResource file, string path, bool overwrite, string revision, CancellationToken cancellationToken)
    {
      return Task.Run(() =>
      {
        string target = LocalPath(path);
        Entry current = EntryOf(target);
        if (current != null && (!overwrite || (revision != null && revision != current.Revision)))
        {
          string stem = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(target), System.IO.Path.GetFileNameWithoutExtension(target));
          for (int n = 1; EntryOf(target) != null; n++)
            target = string.Format("{0} ({1}){2}", stem, n, System.IO.Path.GetExtension(path));
        }
        Directory.CreateDirectory(System.IO.Path.GetDirectoryName(target));
        using (Stream source = file.GetStream())
        using (Stream destination = File.Create(target))
          source.CopyTo(destination);
        return EntryOf(target);
      }, cancellationToken);
    }

    public Task<Entry> CreateFolderAsync(string path)
    {
      return Task.Run(() =>
      {
        if (EntryOf(LocalPath(path)) != null) throw new DropboxApiException("Path already exists: " + Normalize(path));
        Directory.CreateDirectory(LocalPath(path));
        return EntryOf(LocalPath(path));
      });
    }

    public Task<Entry> DeleteAsync(string path)
    {
      return Task.Run(() =>
      {
        Entry entry = Existing(path);
        if (entry.IsDirectory) Directory.Delete(LocalPath(path), true);
        else File.Delete(LocalPath(path));
        lock (logLock)
          File.AppendAllText(DeletedLog, DateTime.UtcNow.Ticks + "\t" + entry.Path + Environment.NewLine);
        return entry;
      });
    }
  }
}
