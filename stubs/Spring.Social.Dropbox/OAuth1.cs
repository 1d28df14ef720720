// Stand-in for Spring.Social's OAuth 1.0a types (namespace Spring.Social.OAuth1). Sign-in is a plain stand-in: the
// local Dropbox folder needs no account, so every request token is authorized and exchanged at once.
using System;
using System.Collections.Specialized;
using System.Threading.Tasks;

namespace Spring.Social.OAuth1
{
  public class OAuthToken
  {
    public OAuthToken(string value, string secret)
    {
      Value = value;
      Secret = secret;
    }

    public string Value { get; private set; }

    public string Secret { get; private set; }
  }

  public class AuthorizedRequestToken
  {
    public AuthorizedRequestToken(OAuthToken requestToken, string verifier)
    {
      RequestToken = requestToken;
    }

    public OAuthToken RequestToken { get; private set; }
  }

  public interface IOAuth1Operations
  {
    Task<OAuthToken> FetchRequestTokenAsync(string callbackUrl, NameValueCollection additionalParameters);

    Task<OAuthToken> ExchangeForAccessTokenAsync(AuthorizedRequestToken requestToken, NameValueCollection additionalParameters);
  }

  internal class LocalOAuth1Operations : IOAuth1Operations
  {
    public Task<OAuthToken> FetchRequestTokenAsync(string callbackUrl, NameValueCollection additionalParameters)
    {
      return Task.FromResult(new OAuthToken(Guid.NewGuid().ToString("N"), Guid.NewGuid().ToString("N")));
    }

    public Task<OAuthToken> ExchangeForAccessTokenAsync(AuthorizedRequestToken requestToken, NameValueCollection additionalParameters)
    {
      return Task.FromResult(new OAuthToken(Guid.NewGuid().ToString("N"), Guid.NewGuid().ToString("N")));
    }
  }
}
