using System.IO;
using System.Text;

namespace EVRITRO.VistaP2P.Common
{
    /// <summary>
    /// The three lines a media control shows: title, artist and album from an ID3v1 tag, or the
    /// file's name where the file has no tag.
    /// </summary>
    public class MetadataFileInfo
    {
        public string Title { get; private set; }
        public string Artist { get; private set; }
        public string Album { get; private set; }

        public void ReadMetaData(string path)
        {
            Title = Path.GetFileName(path);
            Artist = "";
            Album = "";
            using (FileStream file = System.IO.File.OpenRead(path))
            {
                if (file.Length < 128)
                    return;
                // An ID3v1 tag is the file's last 128 bytes: "TAG", then 30 bytes each of title,
                // artist and album.
                byte[] tag = new byte[128];
                file.Seek(-128, SeekOrigin.End);
                file.Read(tag, 0, 128);
                if (Encoding.ASCII.GetString(tag, 0, 3) != "TAG")
                    return;
                Title = Field(tag, 3);
                Artist = Field(tag, 33);
                Album = Field(tag, 63);
            }
        }

        private static string Field(byte[] tag, int offset)
        {
            return Encoding.GetEncoding("iso-8859-1").GetString(tag, offset, 30).TrimEnd('\0', ' ');
        }
    }
}
