#pragma warning disable 1591
using System;

namespace Licenses
{
  /// <summary>
  /// Keyed SHA-1 over license data: same schedule and padding as SHA-1, but the four round
  /// constants come from the caller and H starts from its own values, so digests match plain SHA-1
  /// only by chance.
  /// </summary>
  [CLSCompliant(false)]
  public class LicenseEncrypt
  {
    #region Private members

    // Local Vars
    private uint[] K = new uint[4];                   // Round constants
    private uint[] H;                                 // Message digest buffers
    private uint Length_Low;                          // Message length in bits
    private uint Length_High;                         // Message length in bits
    private byte[] Message_Block;                     // 512-bit message blocks
    private int Message_Block_Index;                  // Index into message block array   
    private bool Computed;                            // Is the digest computed?
    private bool Corrupted;                           // Is the message digest corrupted?

    #endregion

    #region Public methods
    //
    //  Description:
    //      This class implements the SHA-1 algorithm of the Secure Hashing
    //      Standard as defined in FIPS PUB 180-1 published April 17, 1995,
    //      with caller-supplied round constants and its own initial digest values.
    //
    //      Many of the variable names in this class, especially the single
    //      character names, were used because those were the names used
    //      in the publication.
    //
    public LicenseEncrypt(uint krypt1, uint krypt2, uint krypt3, uint krypt4)
    {
      H = new uint[5];
      Message_Block = new byte[64];

      // Reset must run after H and Message_Block exist, since it writes into H; K is filled
      // afterwards and Reset never touches it.
      Reset(); // Initialize SHA-1

      K[0] = krypt1;
      K[1] = krypt2;
      K[2] = krypt3;
      K[3] = krypt4;
      
    }

    /// <summary>
    /// Re-initialize the class
    /// </summary>
    public void Reset()
    {

      // Set the length of message in bits.
      Length_Low = 0;
      Length_High = 0;

      // Index into the message block array.
      Message_Block_Index = 0;

      // Initialize the static part of the digest buffers.

      H[0] = 0x67F52301;
      H[1] = 0x665DAB89;
      H[2] = 0x9EDADCF0;
      H[3] = 0xBBB25476;
      H[4] = 0x13D0E1F0;

      // Initialize some flags.
      Computed = false;
      Corrupted = false;
    }

    /// <summary>
    /// Returns true, and sets messageDigestArray to the
    /// actual value of the message digest, if successful.
    /// If false is returned, it is not possible to
    /// compute the digest because corrupted data has
    /// been entered.
    /// </summary>
    /// <param name="messageDigestArray"></param>
    /// <returns></returns>
    public bool Result(uint[] messageDigestArray)
    {
      // Once corrupted, only Reset clears the flag; every later Result call keeps returning false
      // and leaves the array untouched.
      if (Corrupted) return false;

      // Padding runs only once, so calling Result again returns the same digest instead of padding
      // twice.
      if (!Computed)
      {
        PadMessage();
        Computed = true;
      }
      for (int i = 0; i < 5; i++)
      {
        // The caller's array must hold at least five words.
        messageDigestArray[i] = H[i];
      }
      return true;
    }

    /// <summary>
    /// Reads length bytes from the start of messageArray; the array must hold that many. Input
    /// after Result marks the hash corrupted instead of extending it.
    /// </summary>
    public void Input(byte[] messageArray, uint length)
    {
      if (length == 0) return;
      if (Computed || Corrupted)
      {
        Corrupted = true;
        return;
      }
      // The loop stops early if the bit count overflows mid-message.
      for (int i = 0; !(length-- == 0 || Corrupted); i++)
      {
        Message_Block[Message_Block_Index++] = messageArray[i];

        Length_Low += 8;
        Length_Low &= 0xFFFFFFFF;				// Force it to 32 bits
        // Length_Low wraps after 2^32 bits (512 MiB); the carry goes into Length_High, and a wrap
        // there means the 64-bit length overflowed.
        if (Length_Low == 0)
        {
          Length_High++;
          Length_High &= 0xFFFFFFFF;	//	Force it to 32 bits
          if (Length_High == 0)
          {
            Corrupted = true;
          }
        }

        // A full 64-byte block is compressed at once, and ProcessMessageBlock resets the index to
        // 0.
        if (Message_Block_Index == 64)
        {
          ProcessMessageBlock();
        }
      }
    }

    public void Input(byte[] messageElement)
    {
      // Feeds only the first byte of messageElement.
      Input(messageElement, 1);
    }

    public void ProcessMessageBlock()
    {
      int t;
      uint temp;
      uint[] W = new uint[80];

      for (t = 0; t < 16; t++)
      {
        // Each word is read big-endian: bytes 0x01,0x02,0x03,0x04 give 0x01020304.
        W[t] = ((uint)Message_Block[t * 4]) << 24;
        W[t] |= ((uint)Message_Block[t * 4 + 1]) << 16;
        W[t] |= ((uint)Message_Block[t * 4 + 2]) << 8;
        W[t] |= ((uint)Message_Block[t * 4 + 3]);
      }
      for (t = 16; t < 80; t++)
      {
        W[t] = CircularShift(1, W[t - 3] ^ W[t - 8] ^ W[t - 14] ^ W[t - 16]);
      }

      uint A = H[0];
      uint B = H[1];
      uint C = H[2];
      uint D = H[3];
      uint E = H[4];

      for (t = 0; t < 20; t++)
      {
        // Rounds 0-19 use the choose function, 20-39 and 60-79 parity, 40-59 majority, each with
        // its own K entry.
        temp = CircularShift(5, A) + ((B & C) | ((~B) & D)) + E + W[t] + K[0];
        temp &= 0xFFFFFFFF;
        E = D;
        D = C;
        C = CircularShift(30, B);
        B = A;
        A = temp;
      }
      for (t = 20; t < 40; t++)
      {
        temp = CircularShift(5, A) + (B ^ C ^ D) + E + W[t] + K[1];
        temp &= 0xFFFFFFFF;
        E = D;
        D = C;
        C = CircularShift(30, B);
        B = A;
        A = temp;
      }
      for (t = 40; t < 60; t++)
      {
        temp = CircularShift(5, A) + ((B & C) | (B & D) | (C & D)) + E + W[t] + K[2];
        temp &= 0xFFFFFFFF;
        E = D;
        D = C;
        C = CircularShift(30, B);
        B = A;
        A = temp;
      }
      for (t = 60; t < 80; t++)
      {
        temp = CircularShift(5, A) + (B ^ C ^ D) + E + W[t] + K[3];
        temp &= 0xFFFFFFFF;
        E = D;
        D = C;
        C = CircularShift(30, B);
        B = A;
        A = temp;
      }
      // Adding into H chains this block to all blocks before it.
      H[0] = (H[0] + A) & 0xFFFFFFFF;
      H[1] = (H[1] + B) & 0xFFFFFFFF;
      H[2] = (H[2] + C) & 0xFFFFFFFF;
      H[3] = (H[3] + D) & 0xFFFFFFFF;
      H[4] = (H[4] + E) & 0xFFFFFFFF;

      Message_Block_Index = 0;
    }

    public void PadMessage()
    {

      //
      //	Check to see if the current message block is too small to hold
      //	the initial padding bits and length.  If so, we will pad the
      //	block, process it, and then continue padding into a second
      //	block.
      //
      if (Message_Block_Index > 55)
      {
        Message_Block[Message_Block_Index++] = 0x80;
        while (Message_Block_Index < 64)
        {
          Message_Block[Message_Block_Index++] = 0;
        }

        ProcessMessageBlock();

        while (Message_Block_Index < 56)
        {
          Message_Block[Message_Block_Index++] = 0;
        }
      }
      else
      {
        Message_Block[Message_Block_Index++] = 0x80;
        while (Message_Block_Index < 56)
        {
          Message_Block[Message_Block_Index++] = 0;
        }
      }

      // Store the message length as the last 8 octets
      Message_Block[56] = (byte)((Length_High >> 24) & 0xFF);
      Message_Block[57] = (byte)((Length_High >> 16) & 0xFF);
      Message_Block[58] = (byte)((Length_High >> 8) & 0xFF);
      Message_Block[59] = (byte)((Length_High) & 0xFF);
      Message_Block[60] = (byte)((Length_Low >> 24) & 0xFF);
      Message_Block[61] = (byte)((Length_Low >> 16) & 0xFF);
      Message_Block[62] = (byte)((Length_Low >> 8) & 0xFF);
      Message_Block[63] = (byte)((Length_Low) & 0xFF);

      ProcessMessageBlock();
    }
    #endregion

    #region Private methods
    //
    //	Define the circular shift macro
    //
    public static uint CircularShift(int bits, uint word)
    {
      // Valid for bits 1-31 only; this class uses 1, 5 and 30.
      return ((word << bits) & 0xFFFFFFFF) | ((word & 0xFFFFFFFF) >> (32 - bits));
    }
    #endregion Private methods

    #region Convert Methods

    /// <summary>
    /// Convert any ASCII message to a C# String
    /// </summary>
    /// <param name="inData">Data to be decoded</param>
    /// <returns>A new C# String</returns>
    public static string ConvertToStringFromByte(byte[] inData)
    {
      // Decoding stops at the first NUL and drops newlines; non-ASCII bytes decode as '?'.
      string tempString = System.Text.Encoding.ASCII.GetString(inData, 0, System.Text.Encoding.ASCII.GetCharCount(inData));
      int stringEnd = tempString.IndexOf("\0", StringComparison.Ordinal);
      if (stringEnd < 0)
        stringEnd = tempString.Length;
      // Remove needs stringEnd + count to stay within the string, which holds when the decoded
      // string has one char per byte.
      return (tempString.Remove(stringEnd, inData.Length - stringEnd)).Replace("\n", "");
    }

    public static byte[] ConvertToByteFromString(string inData)
    {
      return (System.Text.Encoding.ASCII.GetBytes(inData));
    }
    #endregion
  }
}
