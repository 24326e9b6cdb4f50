namespace webpay.client
{
    using System.Text;

    /// <summary>
    /// Conversions between strings, bytes and signed bytes.
    /// </summary>
    internal static class SupportClass
    {
        /// <summary>
        /// The UTF-8 bytes of a string.
        /// </summary>
        public static byte[] ToByteArray(string data)
        {
            return Encoding.UTF8.GetBytes(data);
        }

        /// <summary>
        /// The same bits as unsigned bytes.
        /// </summary>
        public static byte[] ToByteArray(sbyte[] data)
        {
            byte[] result = new byte[data.Length];
            System.Buffer.BlockCopy(data, 0, result, 0, data.Length);
            return result;
        }

        /// <summary>
        /// The same bits as signed bytes.
        /// </summary>
        public static sbyte[] ToSByteArray(byte[] data)
        {
            sbyte[] result = new sbyte[data.Length];
            System.Buffer.BlockCopy(data, 0, result, 0, data.Length);
            return result;
        }
    }
}
