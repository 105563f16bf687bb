using System;

namespace EVRITRO.VistaP2P.Common
{
    public class ChatChangedEventArgs : EventArgs
    {
        public ChatChangedEventArgs(string text)
        {
            Text = text;
        }

        public string Text { get; private set; }
    }

    public class StatusChangedEventArgs : EventArgs
    {
        public string Member { get; set; }
        public bool NewNodeJoined { get; set; }
        public bool NodeLeft { get; set; }
    }

    public class FileChangedEventArgs : EventArgs
    {
        public FileChangedEventArgs(Packet packet)
        {
            Packet = packet;
        }

        public Packet Packet { get; private set; }
    }

    public class PictureChangedEventArgs : FileChangedEventArgs
    {
        public PictureChangedEventArgs(Packet packet) : base(packet)
        {
        }
    }
}
