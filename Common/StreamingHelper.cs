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

        /// <summary>
        /// Saves the packet's content under its own file name in a new temporary folder and
        /// returns the file's path.
        /// </summary>
        public static string SaveInNewTempFolder(Packet packet)
        {
            string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
            string path = Path.Combine(folder, packet.fileName);
            using (Stream output = File.Create(path))
            {
                CopyStream(packet.stream, output);
            }
            return path;
        }
    }
}
