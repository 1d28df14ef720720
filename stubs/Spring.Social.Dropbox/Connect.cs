// Stand-in for Spring.Social.Dropbox's service provider (namespace Spring.Social.Dropbox.Connect): it hands out the
// sign-in stand-in and a Dropbox client over the local folder of LocalDropbox.
using Spring.Social.Dropbox.Api;
using Spring.Social.OAuth1;

namespace Spring.Social.Dropbox.Connect
{
  public class DropboxServiceProvider
  {
    public DropboxServiceProvider(string consumerKey, string consumerSecret, AccessLevel accessLevel)
    {
      OAuthOperations = new LocalOAuth1Operations();
    }

    public IOAuth1Operations OAuthOperations { get; private set; }

    public IDropbox GetApi(string accessToken, string secret)
    {
      return new LocalDropbox();
    }
  }
}
