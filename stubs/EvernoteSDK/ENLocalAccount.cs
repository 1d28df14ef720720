// Stand-in for the Evernote service behind the Evernote Cloud SDK: the account is a local folder. The environment
// variable MIRALIX_EVERNOTE_DIR names it (default: <LocalApplicationData>/Miralix/EvernoteAccount). Layout:
//   user.txt                                the signed-in user's name (no file: signed out)
//   <notebook guid>/notebook.txt            the notebook's name
//   <notebook guid>/<note guid>/note.xml    title, content, attributes and the list of resources
//   <notebook guid>/<note guid>/<n>_<name>  each resource's body
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Evernote.EDAM.Error;
using Evernote.EDAM.Type;
using Thrift.Transport;

namespace EvernoteSDK
{
  /// <summary>
  /// Keeps the account as plain files in one folder, read and written on each call with no network
  /// and no cache; every notebook and note call first requires user.txt to exist, and otherwise
  /// throws an EDAMUserException with INVALID_AUTH.
  /// </summary>
  internal static class ENLocalAccount
  {
    internal static string Folder
    {
      get
      {
        string folder = Environment.GetEnvironmentVariable("MIRALIX_EVERNOTE_DIR");
        if (string.IsNullOrEmpty(folder))
          folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Miralix", "EvernoteAccount");
        return folder;
      }
    }

    static string UserFile { get { return Path.Combine(Folder, "user.txt"); } }

    internal static string UserName { get { return File.Exists(UserFile) ? File.ReadAllText(UserFile).Trim() : null; } }

    internal static void SignIn(string userName)
    {
      Directory.CreateDirectory(Folder);
      File.WriteAllText(UserFile, userName);
    }

    internal static void SignOut()
    {
      if (File.Exists(UserFile)) File.Delete(UserFile);
    }

    static void RequireSignIn()
    {
      if (UserName == null) throw new EDAMUserException { ErrorCode = (int)EDAMErrorCode.INVALID_AUTH, Parameter = "authenticationToken" };
    }

    internal static List<Notebook> ListNotebooks()
    {
      RequireSignIn();
      return Directory.GetDirectories(Folder)
        .Where(dir => File.Exists(Path.Combine(dir, "notebook.txt")))
        .Select(dir => new Notebook { Guid = Path.GetFileName(dir), Name = File.ReadAllText(Path.Combine(dir, "notebook.txt")) })
        .OrderBy(nb => nb.Name, StringComparer.OrdinalIgnoreCase).ToList();
    }

    /// <summary>Adds a notebook. Names are unique regardless of case, as on the service.</summary>
    internal static Notebook CreateNotebook(Notebook notebook)
    {
      if (string.IsNullOrWhiteSpace(notebook.Name)) throw new EDAMUserException { ErrorCode = (int)EDAMErrorCode.BAD_DATA_FORMAT, Parameter = "Notebook.name" };
      if (ListNotebooks().Any(nb => string.Equals(nb.Name, notebook.Name, StringComparison.OrdinalIgnoreCase)))
        throw new EDAMUserException { ErrorCode = (int)EDAMErrorCode.DATA_CONFLICT, Parameter = "Notebook.name" };
      var created = new Notebook { Guid = Guid.NewGuid().ToString(), Name = notebook.Name };
      string dir = Path.Combine(Folder, created.Guid);
      Directory.CreateDirectory(dir);
      File.WriteAllText(Path.Combine(dir, "notebook.txt"), created.Name);
      return created;
    }

    static string NoteFolder(string notebookGuid, string noteGuid)
    {
      return Path.Combine(Folder, notebookGuid, noteGuid);
    }

    /// <summary>The notes of one notebook (all notebooks when null) whose title or content holds the search text, most
    /// recently updated first.</summary>
    internal static List<ENNoteRef> FindNotes(string notebookGuid, string searchText, int maxResults)
    {
      RequireSignIn();
      var notebooks = notebookGuid != null ? new[] { notebookGuid } : ListNotebooks().Select(nb => nb.Guid).ToArray();
      var found = new List<Tuple<DateTime, ENNoteRef>>();
      foreach (string nbGuid in notebooks)
      {
        string nbDir = Path.Combine(Folder, nbGuid);
        if (!Directory.Exists(nbDir)) continue;
        foreach (string noteDir in Directory.GetDirectories(nbDir))
        {
          string file = Path.Combine(noteDir, "note.xml");
          if (!File.Exists(file)) continue;
          XElement note = XDocument.Load(file).Root;
          string text = (string)note.Attribute("title") + "\n" + (string)note.Element("content");
          // Matching is a plain case-insensitive substring test over the title and the raw ENML,
          // tags included, not the service's search grammar.
          if (string.IsNullOrWhiteSpace(searchText) || text.IndexOf(searchText.Trim(), StringComparison.OrdinalIgnoreCase) >= 0)
            found.Add(Tuple.Create(File.GetLastWriteTimeUtc(file), new ENNoteRef(nbGuid, Path.GetFileName(noteDir))));
        }
      }
      return found.OrderByDescending(t => t.Item1).Take(maxResults).Select(t => t.Item2).ToList();
    }

    internal static ENNote ReadNote(ENNoteRef noteRef)
    {
      RequireSignIn();
      string dir = NoteFolder(noteRef.NotebookGuid, noteRef.Guid);
      // An unknown note fails here with the file system's not-found exception, not with the
      // EDAMNotFoundException the service throws.
      XElement root = XDocument.Load(Path.Combine(dir, "note.xml")).Root;
      var note = new ENNote();
      note.Title = (string)root.Attribute("title");
      note.Content = new ENNoteContent((string)root.Element("content"));
      foreach (XElement attribute in root.Elements("attribute"))
        note.Attributes[(string)attribute.Attribute("key")] = (string)attribute.Attribute("value");
      foreach (XElement resource in root.Elements("resource"))
        note.Resources.Add(new ENResource(File.ReadAllBytes(Path.Combine(dir, (string)resource.Attribute("file"))),
          (string)resource.Attribute("mime"), (string)resource.Attribute("name")));
      return note;
    }

    /// <summary>Writes the note into the notebook: a new note when noteRef is null, else in place of that note. A file
    /// system failure is the transport failure of this service.</summary>
    internal static ENNoteRef WriteNote(ENNote note, string notebookGuid, ENNoteRef noteRef)
    {
      RequireSignIn();
      if (!Directory.Exists(Path.Combine(Folder, notebookGuid))) throw new EDAMUserException { ErrorCode = (int)EDAMErrorCode.BAD_DATA_FORMAT, Parameter = "Note.notebookGuid" };
      var written = new ENNoteRef(notebookGuid, noteRef != null ? noteRef.Guid : Guid.NewGuid().ToString());
      try
      {
        if (noteRef != null && Directory.Exists(NoteFolder(noteRef.NotebookGuid, noteRef.Guid)))
          Directory.Delete(NoteFolder(noteRef.NotebookGuid, noteRef.Guid), true);
        string dir = NoteFolder(written.NotebookGuid, written.Guid);
        Directory.CreateDirectory(dir);
        var root = new XElement("note", new XAttribute("title", note.Title ?? ""),
          new XElement("content", note.Content != null ? note.Content.Enml : ""));
        foreach (var attribute in note.Attributes.Where(a => a.Value != null))
          root.Add(new XElement("attribute", new XAttribute("key", attribute.Key), new XAttribute("value", attribute.Value)));
        int index = 0;
        foreach (ENResource resource in note.Resources)
        {
          string name = resource.Filename ?? "";
          foreach (char c in Path.GetInvalidFileNameChars()) name = name.Replace(c, '_');
          string file = string.Format("{0}_{1}.{2}", ++index, name, resource.MimeType.Substring(resource.MimeType.IndexOf('/') + 1));
          File.WriteAllBytes(Path.Combine(dir, file), resource.Data);
          root.Add(new XElement("resource", new XAttribute("file", file), new XAttribute("mime", resource.MimeType), new XAttribute("name", resource.Filename ?? "")));
        }
        new XDocument(root).Save(Path.Combine(dir, "note.xml"));
      }
      catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
      {
        // File system errors come out as Thrift's TTransportException, the type a network failure
        // raises in a Thrift client.
        throw new TTransportException(ex.Message);
      }
      return written;
    }
  }
}
