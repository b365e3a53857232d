using System;
using System.IO;
using System.Linq;

namespace SeldaRio.Tools
{
    public class StreamHandlingTools
    {

        /// <summary>
        /// Copies from one stream to another; wosing a Buffered Read.
        /// </summary>
        /// <param name="sourceStream"></param>
        /// <param name="destinationstream"></param>
        /// <remarks>Origin: http://www.blackbeltcoder.com/Articles/net-framework/zipping-streams-and-byte-arrays-with-dotnetzip</remarks>
        public static void CopyStream(Stream sourceStream, Stream destinationstream)
        {
            CopyStream(sourceStream, destinationstream, 0x1000);
        }

        /// <summary>
        /// Copies from one stream to another; wosing a Buffered Read.
        /// </summary>
        /// <param name="sourceStream"></param>
        /// <param name="destinationstream"></param>
        /// <param name="bufferSize"></param>
        /// <remarks>Origin: http://www.blackbeltcoder.com/Articles/net-framework/zipping-streams-and-byte-arrays-with-dotnetzip</remarks>
        public static void CopyStream(Stream sourceStream, Stream destinationstream, int bufferSize)
        {

            int readSize = default(int);
            
            // Zero or negative sizes fall back to the 4096-byte default instead of failing.
            if (bufferSize < 1)
                bufferSize = 0x1000;

            byte[] buffer = new Byte[(bufferSize - 1) + 1];
            
            readSize = sourceStream.Read(buffer, 0, buffer.Length);
            // A Read may return fewer bytes than asked, so only readSize bytes are written; only 0
            // means end of stream.
            while ((readSize != 0))
            {
                destinationstream.Write(buffer, 0, readSize);
                readSize = sourceStream.Read(buffer, 0, buffer.Length);
            }
        }

    }

}
