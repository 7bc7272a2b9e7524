/*
 * Copies one stream into another through a 2048-byte buffer until Read returns 0, writing only the
 * bytes each read returned.
 */
using System.IO;

namespace GDESPACHO.Common
{
    public static class StreamExtensions
    {
        public static void CopyTo(this Stream input, Stream output)
        {
            byte[] buffer = new byte[2048];
            int read = 0;

            while ((read = input.Read(buffer, 0, buffer.Length)) > 0)
            {
                output.Write(buffer, 0, read);
            }
        }
    }
}
