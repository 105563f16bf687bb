/*
 * Connects a peer to a mesh over TCP and exchanges PeerFrames with it. Join opens the connection,
 * sends a join frame carrying the network name and password, and starts a background thread. That
 * thread reads frames until the connection closes, turning each one into one of the node's events.
 * Every send reuses the single writer that Join creates, so sending needs a prior Join.
 */
using System;
using System.Configuration;
using System.IO;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace EVRITRO.VistaP2P.Common
{
    /// <summary>
    /// A peer in a named, password-protected network. Every peer joined to the same network name
    /// with the same password receives what the others send. The network is reached through the
    /// peer mesh whose address ("host:port") the PeerMesh app setting gives.
    /// Events are raised on the node's own thread, with the sending user's name as sender.
    /// </summary>
    public class PeerNode
    {
        private readonly string meshAddress;
        private TcpClient client;
        private BinaryWriter writer;
        private string userName;

        /// <summary>
        /// Reads the mesh address from the PeerMesh app setting; the tests pass an address directly
        /// instead.
        /// </summary>
        public PeerNode() : this(ConfigurationManager.AppSettings["PeerMesh"])
        {
        }

        public PeerNode(string meshAddress)
        {
            this.meshAddress = meshAddress;
        }

        public event EventHandler<StatusChangedEventArgs> StatusChanged;
        public event EventHandler<ChatChangedEventArgs> ChatReceived;
        public event EventHandler<FileChangedEventArgs> FileReceived;
        public event EventHandler<FileChangedEventArgs> PictureReceived;
        public event EventHandler<FileChangedEventArgs> AudioReceived;
        public event EventHandler<FileChangedEventArgs> VideoReceived;

        public void Join(string userName, string networkName, string password)
        {
            // For "localhost:18051", the host is "localhost" and the port is 18051.
            string[] hostAndPort = meshAddress.Split(':');
            client = new TcpClient(hostAndPort[0], int.Parse(hostAndPort[1]));
            writer = new BinaryWriter(client.GetStream());
            // userName must be set before Send, which stamps it on every frame as From.
            this.userName = userName;
            // The join frame carries the network name in Name and the password's UTF-8 bytes in
            // Data.
            Send(PeerFrame.Join, networkName, Encoding.UTF8.GetBytes(password));
            BinaryReader reader = new BinaryReader(client.GetStream());
            // Every event is raised on this thread, so handlers that touch UI must marshal their
            // own calls.
            Thread receiver = new Thread(delegate() { Receive(reader); });
            receiver.IsBackground = true;
            receiver.Start();
        }

        /// <summary>
        /// Closing the connection is the leave: the mesh tells the other members.
        /// </summary>
        public void Leave()
        {
            if (client != null)
            {
                // Before Join, client is null and Leave does nothing.
                client.Close();
            }
        }

        public void SendChat(string text)
        {
            // Chat frames have an empty Name; the text travels as UTF-8 in Data.
            Send(PeerFrame.Chat, "", Encoding.UTF8.GetBytes(text));
        }

        public void SendFile(Packet packet)
        {
            SendPacket(PeerFrame.File, packet);
        }

        public void SendPicture(Packet packet)
        {
            SendPacket(PeerFrame.Picture, packet);
        }

        public void SendAudio(Packet packet)
        {
            SendPacket(PeerFrame.Audio, packet);
        }

        public void SendVideo(Packet packet)
        {
            SendPacket(PeerFrame.Video, packet);
        }

        private void SendPacket(byte kind, Packet packet)
        {
            MemoryStream content = new MemoryStream();
            // The whole stream is copied into memory because a frame writes its length before its
            // bytes.
            StreamingHelper.CopyStream(packet.stream, content);
            Send(kind, packet.fileName, content.ToArray());
        }

        private void Send(byte kind, string name, byte[] data)
        {
            PeerFrame frame = new PeerFrame();
            frame.Kind = kind;
            frame.From = userName;
            frame.Name = name;
            frame.Data = data;
            frame.Write(writer);
        }

        /// <summary>
        /// Runs until the connection closes, on leaving or when the mesh goes away.
        /// </summary>
        private void Receive(BinaryReader reader)
        {
            // Frames are raised one at a time, so a slow handler delays every later event. When
            // the connection closes or ends, the read throws an IOException (EndOfStreamException
            // is one) or an ObjectDisposedException. Either one ends the thread without raising an
            // event.
            try
            {
                while (true)
                {
                    Raise(PeerFrame.Read(reader));
                }
            }
            catch (IOException)
            {
            }
            catch (ObjectDisposedException)
            {
            }
        }

        private void Raise(PeerFrame frame)
        {
            if (frame.Kind == PeerFrame.Joined || frame.Kind == PeerFrame.Left)
            {
                StatusChangedEventArgs status = new StatusChangedEventArgs();
                status.Member = frame.From;
                status.NewNodeJoined = frame.Kind == PeerFrame.Joined;
                status.NodeLeft = frame.Kind == PeerFrame.Left;
                // Both the sender and Member are the member's name, taken from frame.From.
                if (StatusChanged != null) StatusChanged(frame.From, status);
            }
            else if (frame.Kind == PeerFrame.Chat)
            {
                if (ChatReceived != null) ChatReceived(frame.From, new ChatChangedEventArgs(Encoding.UTF8.GetString(frame.Data)));
            }
            else
            {
                Packet packet = new Packet();
                // The stream wraps the received bytes from position zero, so handlers read the
                // whole content.
                packet.stream = new MemoryStream(frame.Data);
                packet.fileName = frame.Name;
                packet.senderNodeName = frame.From;
                // File, Picture and Audio frames select their own events; every other kind reaches
                // VideoReceived.
                EventHandler<FileChangedEventArgs> handler = frame.Kind == PeerFrame.File ? FileReceived
                    : frame.Kind == PeerFrame.Picture ? PictureReceived
                    : frame.Kind == PeerFrame.Audio ? AudioReceived : VideoReceived;
                if (handler != null) handler(frame.From, new FileChangedEventArgs(packet));
            }
        }
    }
}
