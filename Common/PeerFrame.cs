using System.IO;

namespace EVRITRO.VistaP2P.Common
{
    /// <summary>
    /// One message between a peer node and the mesh: its kind, who sent it, a name (the network
    /// on a join, the file name on a file) and its content.
    /// </summary>
    public class PeerFrame
    {
        public const byte Join = 0, Joined = 1, Left = 2, Chat = 3, File = 4, Picture = 5, Audio = 6, Video = 7;

        public byte Kind;
        public string From = "";
        public string Name = "";
        public byte[] Data = new byte[0];

        public static PeerFrame Read(BinaryReader reader)
        {
            PeerFrame frame = new PeerFrame();
            frame.Kind = reader.ReadByte();
            frame.From = reader.ReadString();
            frame.Name = reader.ReadString();
            frame.Data = reader.ReadBytes(reader.ReadInt32());
            return frame;
        }

        /// <summary>
        /// Several threads write to one connection, so a frame is written whole under a lock.
        /// </summary>
        public void Write(BinaryWriter writer)
        {
            lock (writer)
            {
                writer.Write(Kind);
                writer.Write(From);
                writer.Write(Name);
                writer.Write(Data.Length);
                writer.Write(Data);
                writer.Flush();
            }
        }
    }
}
