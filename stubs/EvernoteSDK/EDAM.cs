// Stand-in for the Evernote EDAM types that the Evernote Cloud SDK carries: a note, its attributes, a notebook and the
// service errors, with only the members that 004_Miralix and this SDK stand-in use.
using Thrift;

namespace Evernote.EDAM.Type
{
  public class NoteAttributes
  {
    public string SourceApplication { get; set; }
    public string Source { get; set; }
  }

  public class Note
  {
    public string Guid { get; set; }
    public string Title { get; set; }
    public string Content { get; set; }
    public string NotebookGuid { get; set; }
    public NoteAttributes Attributes { get; set; }
  }

  public class Notebook
  {
    public string Guid { get; set; }
    public string Name { get; set; }
  }
}

namespace Evernote.EDAM.Error
{
  public enum EDAMErrorCode
  {
    BAD_DATA_FORMAT = 2,
    INVALID_AUTH = 8,
    DATA_CONFLICT = 10,
    RATE_LIMIT_REACHED = 19
  }

  public class EDAMUserException : TException
  {
    public EDAMUserException(EDAMErrorCode errorCode, string parameter) : base(errorCode + ": " + parameter)
    {
      ErrorCode = errorCode;
    }

    public EDAMErrorCode ErrorCode { get; private set; }
  }

  public class EDAMSystemException : TException
  {
    public EDAMSystemException(EDAMErrorCode errorCode, int rateLimitDuration) : base(errorCode.ToString())
    {
      ErrorCode = errorCode;
      RateLimitDuration = rateLimitDuration;
    }

    public EDAMErrorCode ErrorCode { get; private set; }

    /// <summary>Seconds to wait before the next call, when ErrorCode is RATE_LIMIT_REACHED.</summary>
    public int RateLimitDuration { get; private set; }
  }
}
