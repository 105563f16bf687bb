using System.IO;

namespace EVRITRO.VistaP2P.Common
{
    /// <summary>
    /// What one peer sends another: the content, its file name and who sent it.
    /// </summary>
    public class Packet
    {
        public Stream stream;
        public string fileName;
        public string senderNodeName;
    }
}
