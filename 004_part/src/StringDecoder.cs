/*
 * Maps an integer id to a string read from an embedded resource and caches each result. The first
 * call opens the resource and reads a header that chooses between one shared key and per-entry
 * keys. Each id is XORed into a stream offset, where an optional key, a flagged length and the
 * payload are stored. The payload goes through PayloadDecryptor and, when the assembly has a
 * public key token, through a second XOR before it becomes text.
 */
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;

internal static class StringDecoder
{
	[MethodImpl(MethodImplOptions.NoInlining)]
	public static string GetString(int id)
	{
		// The whole lookup holds the cache lock, because each lookup moves the shared reader's
		// stream position.
		lock (StringDecoder.cache)
		{
			string text;
			if (StringDecoder.cache.TryGetValue(id, out text))
			{
				return text;
			}
			if (StringDecoder.reader == null)
			{
				Assembly executingAssembly = Assembly.GetExecutingAssembly();
				Assembly callingAssembly = Assembly.GetCallingAssembly();
				StringDecoder.hexOutput = false;
				StringDecoder.reader = new BinaryReader(executingAssembly.GetManifestResourceStream("\u2009\u200A\u2004\u2002\u2008\u2004\u2009\u2004\u2002\u2000"));
				// A nonzero value is the length of one shared key, and zero means a key-length
				// setting follows instead.
				short headerLength = (short)((int)StringDecoder.reader.ReadInt16() ^ -17132);
				if (headerLength == 0)
				{
					StringDecoder.fixedKeyLength = (short)((int)StringDecoder.reader.ReadInt16() ^ -3610);
				}
				else
				{
					StringDecoder.sharedKey = StringDecoder.reader.ReadBytes((int)headerLength);
				}
				callingAssembly = executingAssembly;
				AssemblyName assemblyName = callingAssembly.GetName();
				StringDecoder.publicKeyToken = assemblyName.GetPublicKeyToken();
				// An empty token counts as no token, so the token XOR step below is skipped for
				// assemblies without a strong name.
				if (StringDecoder.publicKeyToken != null && StringDecoder.publicKeyToken.Length == 0)
				{
					StringDecoder.publicKeyToken = null;
				}
			}
			int offset = id ^ -714467254;
			StringDecoder.reader.BaseStream.Position = (long)offset;
			short keyLength;
			byte[] key;
			if (StringDecoder.sharedKey != null)
			{
				key = StringDecoder.sharedKey;
			}
			else
			{
				// A setting of -1 means each entry stores its own key length, XORed with its
				// offset, and a length of zero leaves the key null.
				if (StringDecoder.fixedKeyLength == -1)
				{
					keyLength = (short)((int)StringDecoder.reader.ReadInt16() ^ -24369 ^ offset);
				}
				else
				{
					keyLength = StringDecoder.fixedKeyLength;
				}
				if (keyLength == 0)
				{
					key = null;
				}
				else
				{
					key = StringDecoder.reader.ReadBytes((int)keyLength);
				}
			}
			int length = StringDecoder.reader.ReadInt32() ^ offset ^ -966865700;
			// The top bit marks one byte per character and is cleared so that length counts only
			// payload bytes.
			bool isAscii = (length & int.MinValue) != 0;
			if (isAscii)
			{
				length &= int.MaxValue;
			}
			byte[] bytes = PayloadDecryptor.DecryptPayload(key, StringDecoder.reader.ReadBytes(length));
			if (StringDecoder.publicKeyToken != null != StringDecoder.hexOutput)
			{
				for (int i = 0; i < length; i++)
				{
					// Token bytes repeat every eight positions and are rotated left by three bits,
					// so 0x81 becomes 0x0C.
					byte tokenByte = StringDecoder.publicKeyToken[i & 7];
					tokenByte = (byte)((int)(tokenByte << 3) | (tokenByte >> 5));
					bytes[i] = (byte)(bytes[i] ^ tokenByte);
				}
			}
			if (isAscii && !StringDecoder.hexOutput)
			{
				char[] chars = new char[length];
				for (int j = 0; j < length; j++)
				{
					chars[j] = (char)bytes[j];
				}
				text = new string(chars);
			}
			else
			{
				text = Encoding.Unicode.GetString(bytes, 0, bytes.Length);
			}
			if (StringDecoder.hexOutput)
			{
				text = (length + id ^ 936568).ToString("X");
			}
			text = string.Intern(text);
			StringDecoder.cache.Add(id, text);
			// After nine strings are cached, the reader and key material are released, and a later
			// uncached id reopens the resource through the null-reader branch.
			if (StringDecoder.cache.Count == 9)
			{
				StringDecoder.reader.Close();
				StringDecoder.reader = null;
				StringDecoder.publicKeyToken = null;
				StringDecoder.sharedKey = null;
			}
			return text;
		}
	}

	private static readonly Dictionary<int, string> cache = new Dictionary<int, string>(9);

	private static BinaryReader reader;

	private static byte[] sharedKey;

	private static short fixedKeyLength;

	private static bool hexOutput;

	private static byte[] publicKeyToken;
}
