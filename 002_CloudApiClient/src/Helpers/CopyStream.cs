/*
 * Copies the rest of one stream into another from their current positions.
 */
using System.IO;

namespace CloudApiClient.Helpers
{
    public static class CopyStream
    {
        public static void Copy(Stream input, Stream output)
        {
            input.CopyTo(output);
        }
    }
}
