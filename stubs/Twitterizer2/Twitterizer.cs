// Stand-in for the Twitterizer2 library (namespace Twitterizer). Sign-in is a plain stand-in: every request token is
// authorized, and any PIN gives an access token for the current Windows user. A status update is kept in a local
// folder that the environment variable MIRALIX_TWITTER_DIR names (default: <LocalApplicationData>/Miralix/Twitter):
// one subfolder per status, holding status.txt (screen name, time, text) and a copy of the image.
using System;
using System.IO;

namespace Twitterizer
{
  public class OAuthTokens
  {
    public string ConsumerKey { get; set; }
    public string ConsumerSecret { get; set; }
    public string AccessToken { get; set; }
    public string AccessTokenSecret { get; set; }
  }

  public class OAuthTokenResponse
  {
    public string Token { get; internal set; }
    public string TokenSecret { get; internal set; }
    public string ScreenName { get; internal set; }
  }

  public static class OAuthUtility
  {
    public static OAuthTokenResponse GetRequestToken(string consumerKey, string consumerSecret, string callbackAddress)
    {
      return new OAuthTokenResponse { Token = Guid.NewGuid().ToString("N") };
    }

    /// <summary>The access token for the request token that the user authorized with the PIN (verifier).</summary>
    public static OAuthTokenResponse GetAccessToken(string consumerKey, string consumerSecret, string requestToken, string verifier)
    {
      return new OAuthTokenResponse { Token = Guid.NewGuid().ToString("N"), TokenSecret = Guid.NewGuid().ToString("N"), ScreenName = Environment.UserName };
    }
  }

  public enum RequestResult { Success, FileNotFound, Unauthorized }

  public class TwitterResponse<T>
  {
    public RequestResult Result { get; internal set; }
    public T ResponseObject { get; internal set; }
    public string ErrorMessage { get; internal set; }
  }

  public class TwitterStatus
  {
    public string Id { get; private set; }
    public string Text { get; private set; }

    /// <summary>Posts the text with the image file. Fails without an access token or when the file is missing.</summary>
    public static TwitterResponse<TwitterStatus> UpdateWithMedia(OAuthTokens tokens, string text, string fileLocation)
    {
      if (tokens == null || string.IsNullOrEmpty(tokens.AccessToken))
        return new TwitterResponse<TwitterStatus> { Result = RequestResult.Unauthorized, ErrorMessage = "Could not authenticate you." };
      if (!File.Exists(fileLocation))
        return new TwitterResponse<TwitterStatus> { Result = RequestResult.FileNotFound, ErrorMessage = fileLocation };
      string folder = Environment.GetEnvironmentVariable("MIRALIX_TWITTER_DIR");
      if (string.IsNullOrEmpty(folder))
        folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Miralix", "Twitter");
      var status = new TwitterStatus { Id = DateTime.UtcNow.Ticks.ToString(), Text = text };
      string dir = Path.Combine(folder, status.Id);
      Directory.CreateDirectory(dir);
      File.WriteAllText(Path.Combine(dir, "status.txt"), string.Format("{0}\n{1:u}\n{2}", Environment.UserName, DateTime.UtcNow, text));
      File.Copy(fileLocation, Path.Combine(dir, Path.GetFileName(fileLocation)));
      return new TwitterResponse<TwitterStatus> { Result = RequestResult.Success, ResponseObject = status };
    }
  }
}
