// Stand-in for Spring.Core's resource abstraction (namespace Spring.IO): a file the Dropbox client uploads.
using System.IO;

namespace Spring.IO
{
  public interface IResource
  {
    Stream GetStream();
  }

  public class FileResource : IResource
  {
    readonly string path;

    public FileResource(string path)
    {
      this.path = path;
    }

    public Stream GetStream()
    {
      return File.OpenRead(path);
    }
  }
}
