// Stand-in for the Evernote Cloud SDK's advanced classes (namespace EvernoteSDK.Advanced), with only the members that
// Miralix calls.
using System.Collections.Generic;
using Evernote.EDAM.Type;

namespace EvernoteSDK.Advanced
{
  public class ENSessionAdvanced : ENSession
  {
    internal ENSessionAdvanced() { }

    public static new ENSessionAdvanced SharedSession { get { return (ENSessionAdvanced)ENSession.SharedSession; } }

    /// <summary>The local account needs no application key; the key the program passes is taken as it is.</summary>
    public static void SetSharedSessionConsumerKey(string consumerKey, string consumerSecret, string host) { }

    /// <summary>The account's note store; Nothing when signed out.</summary>
    public ENNoteStoreClient PrimaryNoteStore { get { return IsAuthenticated ? new ENNoteStoreClient() : null; } }
  }

  public class ENNoteStoreClient
  {
    internal ENNoteStoreClient() { }

    public Notebook CreateNotebook(Notebook notebook)
    {
      return ENLocalAccount.CreateNotebook(notebook);
    }
  }

  public class ENNoteAdvanced : ENNote
  {
    /// <summary>EDAM note attributes by name, e.g. "SourceApplication".</summary>
    public Dictionary<string, object> EdamAttributes { get { return Attributes; } }
  }
}
