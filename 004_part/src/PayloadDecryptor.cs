/// <summary>
/// Decodes data in place and returns that same array. Each byte is XORed with key[1], with the
/// previous input byte plus 3, and with a byte from a linear congruential generator seeded from
/// key[0], key[2] and the length, so key needs at least three bytes.
/// </summary>
internal static class PayloadDecryptor
{
	public static byte[] DecryptPayload(byte[] key, byte[] data)
	{
		byte keyByte = key[1];
		int length = data.Length;
		byte previous = (byte)((int)(length + 11) ^ (int)(keyByte + 7));
		uint seed = (uint)key[0] + ((uint)key[2] << 8) + (uint)((uint)previous << 3);
		ushort random = 0;
		for (int i = 0; i < length; i++)
		{
			if ((i & 1) == 0)
			{
				seed = seed * 214013U + 2531011U;
				random = (ushort)(seed >> 16);
			}
			byte mask = (byte)random;
			random >>= 8;
			byte current = data[i];
			data[i] = (byte)((int)current ^ (int)keyByte ^ (int)((byte)(previous + 3)) ^ (int)mask);
			previous = current;
		}
		return data;
	}
}
