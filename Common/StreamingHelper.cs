using System.IO;

namespace EVRITRO.VistaP2P.Common
{
    public static class StreamingHelper
    {
        /// <summary>
        /// Copies from the input's current position to its end.
        /// </summary>
        public static void CopyStream(Stream input, Stream output)
        {
            byte[] buffer = new byte[32768];
            int read;
            while ((read = input.Read(buffer, 0, buffer.Length)) > 0)
            {
                output.Write(buffer, 0, read);
            }
        }
    }
}
