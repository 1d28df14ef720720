// Stand-in for the Evernote Cloud SDK's session and note classes (namespace EvernoteSDK), with only the members that
// Miralix calls. Notes and notebooks go to the local account folder of ENLocalAccount; sign-in is a plain stand-in.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security;

namespace EvernoteSDK
{
  public class ENSession
  {
    public enum SearchScope { All }

    /// <summary>The order of FindNotes' results; the stand-in keeps the one the program asks for.</summary>
    public enum SortOrder { RecentlyUpdated }

    public enum UploadPolicy { Create, Replace }

    static readonly Advanced.ENSessionAdvanced shared = new Advanced.ENSessionAdvanced();

    public static ENSession SharedSession { get { return shared; } }

    public bool IsAuthenticated { get { return ENLocalAccount.UserName != null; } }

    public string UserDisplayName { get { return ENLocalAccount.UserName; } }

    /// <summary>Sign-in stand-in: the account of the local folder is opened for the current Windows user, with no
    /// browser and no password.</summary>
    public void AuthenticateToEvernote()
    {
      ENLocalAccount.SignIn(Environment.UserName);
    }

    public void Unauthenticate()
    {
      ENLocalAccount.SignOut();
    }

    /// <summary>Nothing when signed out.</summary>
    public List<ENNotebook> ListNotebooks()
    {
      if (!IsAuthenticated) return null;
      return ENLocalAccount.ListNotebooks().Select(nb => new ENNotebook(nb)).ToList();
    }

    public List<ENSessionFindNotesResult> FindNotes(ENNoteSearch noteSearch, ENNotebook notebook, SearchScope scope, SortOrder order, int maxResults)
    {
      return ENLocalAccount.FindNotes(notebook != null ? notebook.Guid : null, noteSearch.SearchString, maxResults)
        .Select(noteRef => new ENSessionFindNotesResult(noteRef)).ToList();
    }

    public ENNote DownloadNote(ENNoteRef noteRef)
    {
      return ENLocalAccount.ReadNote(noteRef);
    }

    public ENNoteRef UploadNote(ENNote note, ENNotebook notebook)
    {
      return UploadNote(note, UploadPolicy.Create, notebook, null);
    }

    /// <summary>Replace writes the note in place of noteToReplace, keeping its identity; Create adds a new note.</summary>
    public ENNoteRef UploadNote(ENNote note, UploadPolicy policy, ENNotebook notebook, ENNoteRef noteToReplace)
    {
      return ENLocalAccount.WriteNote(note, notebook.Guid, policy == UploadPolicy.Replace ? noteToReplace : null);
    }
  }

  public class ENNotebook
  {
    internal ENNotebook(Evernote.EDAM.Type.Notebook notebook)
    {
      Guid = notebook.Guid;
      Name = notebook.Name;
    }

    internal string Guid { get; private set; }

    public string Name { get; private set; }

    /// <summary>Taken from the notebook's guid, so the same notebook gives the same value in every run.</summary>
    public override int GetHashCode()
    {
      return System.Guid.Parse(Guid).GetHashCode();
    }

    public override bool Equals(object obj)
    {
      var other = obj as ENNotebook;
      return other != null && other.Guid == Guid;
    }
  }

  public class ENNoteRef
  {
    internal ENNoteRef(string notebookGuid, string guid)
    {
      NotebookGuid = notebookGuid;
      Guid = guid;
    }

    internal string NotebookGuid { get; private set; }

    public string Guid { get; private set; }
  }

  public class ENSessionFindNotesResult
  {
    internal ENSessionFindNotesResult(ENNoteRef noteRef)
    {
      NoteRef = noteRef;
    }

    public ENNoteRef NoteRef { get; private set; }
  }

  public class ENNoteSearch
  {
    internal string SearchString { get; private set; }

    /// <summary>A search for the words in the title or content; an empty text finds every note.</summary>
    public static ENNoteSearch NoteSearch(string searchString)
    {
      return new ENNoteSearch { SearchString = searchString };
    }
  }

  public class ENNoteContent
  {
    internal ENNoteContent(string enml)
    {
      Enml = enml;
    }

    internal string Enml { get; private set; }

    /// <summary>Plain text wrapped as a note body (ENML).</summary>
    public static ENNoteContent NoteContentWithString(string contentString)
    {
      return new ENNoteContent("<en-note>" + SecurityElement.Escape(contentString) + "</en-note>");
    }
  }

  public class ENResource
  {
    public ENResource(byte[] data, string mimeType, string filename)
    {
      Data = data;
      MimeType = mimeType;
      Filename = filename;
    }

    public byte[] Data { get; private set; }

    public string MimeType { get; private set; }

    public string Filename { get; private set; }
  }

  public class ENNote
  {
    /// <summary>The EDAM note attributes by name (SourceApplication, Source), set through ENNoteAdvanced.</summary>
    internal readonly Dictionary<string, object> Attributes = new Dictionary<string, object>();

    public string Title { get; set; }

    public ENNoteContent Content { get; set; }

    public List<ENResource> Resources { get; } = new List<ENResource>();

    /// <summary>The note as an EDAM note, with its attributes.</summary>
    public Evernote.EDAM.Type.Note EdmNote()
    {
      object sourceApplication, source;
      Attributes.TryGetValue("SourceApplication", out sourceApplication);
      Attributes.TryGetValue("Source", out source);
      return new Evernote.EDAM.Type.Note
      {
        Title = Title,
        Content = Content != null ? Content.Enml : null,
        Attributes = new Evernote.EDAM.Type.NoteAttributes { SourceApplication = (string)sourceApplication, Source = (string)source }
      };
    }
  }
}
