/*
 * Event data passed between the node and the controls: chat text, a member's join or leave, and a
 * file packet. A helper raises a sending event for a file on disk.
 */
using System;
using System.IO;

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
        /// <summary>
        /// PeerNode always sets this to the opposite of NewNodeJoined.
        /// </summary>
        public bool NodeLeft { get; set; }
    }

    public class FileChangedEventArgs : EventArgs
    {
        public FileChangedEventArgs(Packet packet)
        {
            Packet = packet;
        }

        public Packet Packet { get; private set; }

        /// <summary>
        /// Hands the file's content and name to the sending event's handlers, then closes it.
        /// </summary>
        public static void RaiseForFile(EventHandler<FileChangedEventArgs> sending, object sender, string path)
        {
            // The file stays open only while the handlers run, so a handler must read
            // packet.stream before it returns. PeerNode's send methods do this by copying the
            // stream into memory. A missing file throws before any handler is called.
            using (Stream content = System.IO.File.OpenRead(path))
            {
                Packet packet = new Packet();
                packet.stream = content;
                packet.fileName = Path.GetFileName(path);
                if (sending != null)
                {
                    sending(sender, new FileChangedEventArgs(packet));
                }
            }
        }
    }

    public class PictureChangedEventArgs : FileChangedEventArgs
    {
        public PictureChangedEventArgs(Packet packet) : base(packet)
        {
        }
    }
}
