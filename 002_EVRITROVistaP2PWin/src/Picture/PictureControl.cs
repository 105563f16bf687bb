using System;
using System.Drawing;
using System.Windows.Forms;
using EVRITRO.VistaP2P.Common;

namespace EVRITRO.VistaP2P.Win.Picture
{
    /// <summary>
    /// Sends a picture the user picks and shows the pictures that arrive. The control is enabled
    /// once its own user has joined the network.
    /// </summary>
    public class PictureControl : PeerControl
    {
        private readonly PictureBox picture = new PictureBox { Dock = DockStyle.Fill, SizeMode = PictureBoxSizeMode.Zoom };

        public PictureControl()
        {
            Button sendPicture = new Button { Dock = DockStyle.Bottom, Text = "Send Picture" };
            sendPicture.Click += delegate
            {
                string path = PickFile("Select a Picture", "Pictures|*.jpg;*.jpeg;*.png;*.gif;*.bmp|All Files (*.*)|*.*");
                if (path != null) SendPicture(path);
            };
            Controls.Add(picture);
            Controls.Add(sendPicture);
        }

        public event EventHandler<FileChangedEventArgs> SendingPicture;

        public void SendPicture(string fullPathAndFileName)
        {
            FileChangedEventArgs.RaiseForFile(SendingPicture, this, fullPathAndFileName);
        }

        /// <summary>
        /// May be called from any thread. The image keeps the packet's stream open, as it must.
        /// </summary>
        public void SetPictureReceived(FileChangedEventArgs e)
        {
            if (InvokeRequired)
            {
                Invoke(new Action<FileChangedEventArgs>(SetPictureReceived), e);
            }
            else
            {
                picture.Image = Image.FromStream(e.Packet.stream);
            }
        }

        public void SetStatusChanged(string userName, StatusChangedEventArgs e)
        {
            if (userName == e.Member)
            {
                Utility.SetControlEnabledState(this, e.NewNodeJoined);
            }
        }
    }
}
