// Stand-in for the EDAM error codes that the Evernote Cloud SDK carries, with only the codes that Miralix and this
// SDK stand-in use. The EDAM note, notebook and errors themselves are EvernoteEDAMNoteStore's (EDAMTypes.cs).
namespace Evernote.EDAM.Error
{
  public enum EDAMErrorCode
  {
    BAD_DATA_FORMAT = 2,
    INVALID_AUTH = 8,
    DATA_CONFLICT = 10,
    RATE_LIMIT_REACHED = 19
  }
}
