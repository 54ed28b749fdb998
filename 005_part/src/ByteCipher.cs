/// <summary>
/// Вспомогательный класс шифрования.
/// </summary>
static class ByteCipher
{
    /// <summary>
    /// Метод шифрования.
    /// </summary>
    /// <param name="encrkey">Ключ.</param>
    /// <param name="data">Буфер с открытыми данными.</param>
    /// <returns>Возвращает зашифрованный буфер.</returns>
    public static byte[] Transform(byte[] encrkey, byte[] data)
    {
        // Only key bytes 0, 1 and 2 are read, so the key needs at least three bytes. An empty data
        // array skips the loop and is returned unchanged.
        byte gamma1 = encrkey[1];

        int Size = data.Length;

        byte gamma2 = (byte)((Size + 11) ^ (gamma1 + 7));

        uint ch1 = (uint)((encrkey[0] + (encrkey[2] << 8)) + (gamma2 << 3));

        ushort ch2 = 0;

        for (int i = 0; i < Size; ++i)
        {
            // Each generator step gives 16 bits for two data bytes: the even index uses the low
            // byte and the next index uses the high byte.
            if ((i & 1) == 0)
            {
                ch1 = (uint)((ch1 * 214013) + 2531011);
                ch2 = (ushort)(ch1 >> 16);
            }
            byte ngam = (byte)(ch2 & 0xff);
            ch2 = (ushort)(ch2 >> 8);

            byte chData = data[i];
            data[i] = (byte)(chData ^ gamma1 ^ ((gamma2 + 3) ^ ngam));
            // The next byte is mixed with this byte's input value, and the caller's array is
            // overwritten in place.
            gamma2 = chData;
        }

        return (data);
    }

}
