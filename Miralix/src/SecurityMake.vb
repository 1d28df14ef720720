Imports System
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' Encrypts short strings with TripleDES under a key tied to the machine name, and keeps an
''' encrypted day count in a cache file under the user's roaming application data folder.
''' </summary>
Public Class SecurityMake
    ''' <summary>
    ''' One provider serves every encrypt and decrypt call; Dispose clears and releases it, after
    ''' which the instance cannot be used.
    ''' </summary>
    Private TripleDes As New TripleDESCryptoServiceProvider
#Region "SetFunction"
    Private m_sPlainText As String
    Private APPPATH As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Miralix"
#End Region
#Region "GetFunction"
    ''' <summary>
    ''' Outcomes of DecodingCrypt: no cache file, undecryptable contents, saved day within 30 days,
    ''' or further away.
    ''' </summary>
    Public Enum CryptResult
        NOFILE = 0
        NOMATCH = 1
        USED = 2
        OVER = 3
    End Enum
#End Region
#Region "PublicFunction"
    ''' <summary>
    ''' Only this constructor sets m_sPlainText; the key input is "key@MachineName", so text
    ''' encrypted on one machine will not decrypt on another.
    ''' </summary>
    Public Sub New(key As String, plainText As String)
        ' Initialize the crypto provider.
        TripleDes.Key = TruncateHash(String.Format("{0}@{1}", key, Environment.MachineName), (TripleDes.KeySize \ 8))
        ' The IV comes from a constant input, so every instance gets the same IV and only the key
        ' differs between them.
        TripleDes.IV = TruncateHash("", (TripleDes.BlockSize \ 8))
        m_sPlainText = plainText
    End Sub
    Public Sub New(key As String)
        ' Initialize the crypto provider.
        TripleDes.Key = TruncateHash(String.Format("{0}@{1}", key, Environment.MachineName), (TripleDes.KeySize \ 8))
        TripleDes.IV = TruncateHash("", (TripleDes.BlockSize \ 8))

    End Sub
    ''' <summary>
    ''' Hashes the machine name alone, without the "key@" prefix, so its output does not match
    ''' instances built with a key.
    ''' </summary>
    Public Sub New()
        ' Initialize the crypto provider.
        TripleDes.Key = TruncateHash(Environment.MachineName, (TripleDes.KeySize \ 8))
        TripleDes.IV = TruncateHash("", (TripleDes.BlockSize \ 8))
    End Sub

    Public Sub Dispose()
        TripleDes.Clear()
        TripleDes.Dispose()
    End Sub
    ''' <summary>
    ''' Hashes the UTF-16 bytes of key with SHA1 (20 bytes) and resizes the array: for the 24-byte
    ''' key (KeySize 192 \ 8) it is padded with four zero bytes; for the 8-byte IV (BlockSize 64 \
    ''' 8) it keeps the first eight.
    ''' </summary>
    Private Function TruncateHash(key As String, length As Integer) As Byte()
        Dim sha1 As New System.Security.Cryptography.SHA1CryptoServiceProvider()

        ' Hash the key.
        Dim keyBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ' Truncate or pad the hash.
        ReDim Preserve hash(length - 1)
        Return hash
    End Function
    ''' <summary>
    ''' UTF-16 bytes are encrypted into a memory stream and returned as Base64, the form that
    ''' DecryptData and the cache file expect.
    ''' </summary>
    Private Function EncryptData(plaintext As String) As String
        ' Convert the plaintext string to a byte array.
        Dim plaintextBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(plaintext)

        ' Create the stream.
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
        ' Create the encoder to write to the stream.
        Dim encStream As New System.Security.Cryptography.CryptoStream(ms, TripleDes.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)

        ' Use the crypto stream to write the byte array to the stream.
        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
        ' Writes the final padded block; without it the last partial block would be missing from
        ' ms.
        encStream.FlushFinalBlock()

        ' Convert the encrypted stream to a printable string.
        Dim EncodingCrypt As String = Convert.ToBase64String(ms.ToArray)
        ms.Dispose()
        ms.Close()
        encStream.Dispose()
        encStream.Close()
        Return EncodingCrypt
    End Function
    ''' <summary>
    ''' Reverses EncryptData; bad Base64 or a wrong key throws here, and each caller catches that
    ''' and maps it to its own failure value.
    ''' </summary>
    Private Function DecryptData(encryptedtext As String) As String
        ' Convert the encrypted text string to a byte array.
        Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)

        ' Create the stream.
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
        ' Create the decoder to write to the stream.
        Dim decStream As New System.Security.Cryptography.CryptoStream(ms, TripleDes.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Write)

        ' Use the crypto stream to write the byte array to the stream.
        decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
        decStream.FlushFinalBlock()

        ' Convert the plaintext stream to a string.
        Dim DecodingCrypt As String = System.Text.Encoding.Unicode.GetString(ms.ToArray)
        ms.Dispose()
        ms.Close()
        decStream.Dispose()
        decStream.Close()
        Return DecodingCrypt

    End Function
#End Region
#Region "Acceable"
    Public Function GetEncodingCrypt() As String
        ' Throws when the instance was built without plainText, since m_sPlainText is then
        ' Nothing.
        Return EncryptData(m_sPlainText)
    End Function
    ''' <summary>
    ''' Saves the rounded number of days since the epoch literal, encrypted, so DecodingCrypt can
    ''' later measure how far apart the two days are.
    ''' </summary>
    Public Function EncodingCrypt() As Boolean
        Dim Real As DateTime = DateTime.Now
        Dim Universal As DateTime = #1/1/1970#
        Dim CurDate As String = EncryptData(Math.Round((Real - Universal).TotalDays).ToString)
        Try
            If Not System.IO.Directory.Exists(APPPATH) Then
                System.IO.Directory.CreateDirectory(APPPATH)
            End If

            ' False means the cache file is overwritten, not appended to.
            My.Computer.FileSystem.WriteAllText(APPPATH & "\cache", CurDate, False)
        Catch ex As Exception
            ' Any directory or write error gives False instead of an exception.
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Returns "" when decryption fails, which callers cannot tell apart from an encrypted empty
    ''' string.
    ''' </summary>
    Public Function GetDecodingCrypt(cipherText As String) As String
        Dim m_TestDe = String.Empty
        Try
            m_TestDe = DecryptData(cipherText)
        Catch ex As Exception
            ConsoleWriteLine("The data could not be decrypted with the password.")
            Return ""

        End Try
        Return m_TestDe

    End Function
    Public Function DecodingCrypt() As CryptResult
        If Not File.Exists(APPPATH & "\cache") Then
            Return CryptResult.NOFILE
        End If
        Dim CacheText As String = My.Computer.FileSystem.ReadAllText(APPPATH & "\cache")
        Dim m_TestDe = String.Empty

        Try
            m_TestDe = DecryptData(CacheText)

        Catch ex As Exception
            ConsoleWriteLine("The data could not be decrypted with the password.")
            Return CryptResult.NOMATCH

        End Try

        Dim Real As DateTime = DateTime.Now
        Dim Universal As DateTime = #1/1/1970#
        ' Example: saved 20000 and today 20010 gives gap 10, so USED; today 20030 gives 30, so
        ' OVER. Double.Parse sits outside the Try, so non-numeric plaintext throws.
        Dim gap As Double = Math.Abs(Math.Round((Real - Universal).TotalDays) - Double.Parse(m_TestDe))
        If gap >= 0 And gap < 30 Then
            Return CryptResult.USED
        End If
        Return CryptResult.OVER

    End Function


    ''' <summary>
    ''' Returns 0 when cache2 is missing or will not decrypt; Integer.Parse is outside the Try, so
    ''' plaintext that is not an integer throws.
    ''' </summary>
    Public Function DecodingCryptWithPort() As Integer
        If Not File.Exists(APPPATH & "\cache2") Then
            Return 0
        End If
        Dim CacheText As String = My.Computer.FileSystem.ReadAllText(APPPATH & "\cache2")
        Dim m_TestDe = String.Empty

        Try
            m_TestDe = DecryptData(CacheText)

        Catch ex As Exception
            ConsoleWriteLine("The data could not be decrypted with the password.")
            Return 0

        End Try
        Return Integer.Parse(m_TestDe)

    End Function

#End Region

End Class
