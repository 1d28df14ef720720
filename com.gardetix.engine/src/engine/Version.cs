/*
 * Immutable version number packed into one uint: major in bits 24-31, minor in bits 16-23 and
 * revision in bits 0-15. It can be built from parts, from a packed value, or by parsing
 * "major.minor[.revision]". The getters unpack those bit fields. ToString, Equals and GetHashCode
 * all work from the packed value.
 */
using System;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace com.gardetix.engine {

  public sealed class Version {

    private readonly uint version;

    /// <summary>
    /// Accepts two or three dot-separated decimal parts. Group 3 is the optional ".revision" and
    /// group 4 holds its digits; the digit limits keep each part within uint.
    /// </summary>
    private static readonly Regex REGEX = new Regex( @"^(\d{1,3})\.(\d{1,3})(\.(\d{1,5}))?$" );

    public static Version ValueOf( string version ) {
      if ( version == null ) {
        throw new System.NullReferenceException( "version" );
      }
      Match match = REGEX.Match( version );
      if ( match.Success ) {
        uint major, minor, revision;
        // The regex does not check ranges. A string such as "200.1" matches, the constructor then
        // rejects 200, and the error is rethrown here as ArgumentException with the cause
        // attached.
        try {
          major = Convert.ToUInt32( match.Groups[              1 ].Value, CultureInfo.InvariantCulture );
          minor = Convert.ToUInt32( match.Groups[              2 ].Value, CultureInfo.InvariantCulture );
          // Group 3 is empty when no revision was written, so "1.2" gets revision 0.
          if ( match.Groups[3].Length != 0 ) {
            revision    = Convert.ToUInt32( match.Groups[4].Value, CultureInfo.InvariantCulture );
          }
          else {
            revision    = 0;
          }
          return new Version( major, minor, revision );
        }
        catch ( System.Exception e ) {
          throw new System.ArgumentException( "invalid version format: " + version, e );
        }
      }
      throw new System.ArgumentException( "invalid version format: " + version );
    }

    public uint Major {
      get {
        return ( version >> 24 ) & 0xff;
      }
    }
    
    public uint Minor {
      get {
        return ( version >> 16 ) & 0xff;
      }
    }
    
    public uint Revision {
      get {
        return version & 0xffff;
      }
    }
    
    public Version( uint major, uint minor ) {
      if ( major > 0x7f ) {
        throw new System.ArgumentException( "invalid major version number: must lie in the 0 ... 127 range" );
      }
      if ( minor > 0x7f ) {
        throw new System.ArgumentException( "invalid minor version number: must lie in the 0 ... 127 range" );
      }
      // For example, 1.2 packs to 0x01020000 and the revision bits stay 0.
      version = ( major << 24 ) | ( minor << 16 );
    }
    
    public Version( uint major, uint minor, uint revision ) {
      if ( major > 0x7f ) {
        throw new System.ArgumentException( "invalid major version number: must lie in the 0 ... 127 range" );
      }
      if ( minor > 0x7f ) {
        throw new System.ArgumentException( "invalid minor version number: must lie in the 0 ... 127 range" );
      }
      // The revision field has 16 bits, but values above 32767 are rejected.
      if ( revision > 0x7fff ) {
        throw new System.ArgumentException( "invalid revision version number: must lie in the 0 ... 32767 range" );
      }
      version = ( major << 24 ) | ( minor << 16 ) | revision;
    }

    public Version( uint version ) {
      // A value below 2^24 is read as major in bits 16-23 and minor in the low byte, then moved
      // into the current layout. Bits 8-15 are dropped and revision becomes 0; for example,
      // 0x010002 becomes 0x01020000, which is 1.2.0. A larger value is stored as is, without the
      // range checks of the other constructors.
      if ( version < 16777216 ) {
        this.version = ( ( version & 0xff0000 ) << 8 ) | ( ( version & 0xff ) << 16 );
      }
      else {
        this.version = version;
      }
    }

    public override string ToString() {
      // Always prints three parts, so parsing "1.2" prints back as "1.2.0". The 5 is only the
      // initial capacity.
      StringBuilder sb = new StringBuilder( 5 );
      sb.Append( Major    );  sb.Append( '.' );
      sb.Append( Minor    );  sb.Append( '.' );
      sb.Append( Revision );
      return sb.ToString();
    }
    
    public sealed override bool Equals( object obj ) {
      if ( obj == this ) {
        return true;
      }
      Version o = obj as Version;
      if ( o != null ) {
        return version == o.version;
      }
      return false;
    }

    public override int GetHashCode() {
      return (int)version;
    }

    public uint Value {
      get {
        return version;
      }
    }
  }

}
