// Stand-in for the synchronous Apache Thrift C# library: the transport base, a transport over two streams, and its exception.
using System.IO;

namespace Thrift.Transport
{
  public class TTransportException : TException
  {
    public TTransportException(string message) : base(message) { }
  }

  public abstract class TTransport
  {
    public abstract int Read(byte[] buf, int off, int len);
    public abstract void Write(byte[] buf, int off, int len);
    public abstract void Flush();

    /// <summary>Reads exactly len bytes, or throws when the input ends first.</summary>
    public int ReadAll(byte[] buf, int off, int len)
    {
      int got = 0;
      while (got < len) {
        int ret = Read(buf, off + got, len - got);
        if (ret <= 0) throw new TTransportException("The input ended before " + len + " bytes were read");
        got += ret;
      }
      return got;
    }
  }

  public class TStreamTransport : TTransport
  {
    private readonly Stream inputStream;
    private readonly Stream outputStream;

    public TStreamTransport(Stream inputStream, Stream outputStream)
    {
      this.inputStream = inputStream;
      this.outputStream = outputStream;
    }

    public override int Read(byte[] buf, int off, int len) { return inputStream.Read(buf, off, len); }

    public override void Write(byte[] buf, int off, int len) { outputStream.Write(buf, off, len); }

    public override void Flush() { outputStream.Flush(); }
  }
}
