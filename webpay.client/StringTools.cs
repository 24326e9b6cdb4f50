namespace webpay.client
{
    /// <summary>
    /// String helpers.
    /// </summary>
    internal static class StringTools
    {
        /// <summary>
        /// Splits on the separator, trimming each part and leaving out empty ones.
        /// </summary>
        public static string[] split(string value, char separator)
        {
            System.Collections.Generic.List<string> parts = new System.Collections.Generic.List<string>();
            foreach (string part in value.Split(separator))
            {
                if (part.Trim().Length > 0)
                {
                    parts.Add(part.Trim());
                }
            }
            return parts.ToArray();
        }
    }
}
