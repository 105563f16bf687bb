/*
 * Raises SendingMedia with an audio or video file the user picks, and plays files that arrive.
 * Each received file is saved to disk, its title, artist and album are read into three labels, and
 * the embedded Windows Media Player is pointed at it. SetMediaReceived marshals itself to the
 * control's thread before touching the labels or the player. Only the send button follows status
 * changes for the control's own user.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using AxWMPLib;
using EVRITRO.VistaP2P.Common;

namespace EVRITRO.VistaP2P.Win.Media
{
    /// <summary>
    /// Sends an audio or video file the user picks. A received file is shown by its three
    /// metadata lines and played. Sending is enabled once its own user has joined the network.
    /// </summary>
    [Designer(typeof(MediaDesigner))]
    public class MediaControl : PeerControl
    {
        private readonly AxWindowsMediaPlayer player = new AxWindowsMediaPlayer { Dock = DockStyle.Fill };
        private Button sendButton;

        public MediaControl()
        {
            BackColor = System.Drawing.Color.Black;
            SendButton = new Button { Dock = DockStyle.Bottom, Text = "Send Media", Enabled = false };
            LineThree = new Label { Dock = DockStyle.Top };
            LineTwo = new Label { Dock = DockStyle.Top };
            LineOne = new Label { Dock = DockStyle.Top };
            // Docking is laid out from the last control added backwards. LineOne takes the top
            // edge first, then LineTwo and LineThree go below it, the button takes the bottom, and
            // the player fills the rest.
            Controls.AddRange(new Control[] { player, SendButton, LineThree, LineTwo, LineOne });
        }

        public event EventHandler<FileChangedEventArgs> SendingMedia;

        [Category("P2P Controls"), Description("The button that picks and sends an audio or video file.")]
        public Button SendButton
        {
            get { return sendButton; }
            set
            {
                // Unhooks the previous button so a replaced one no longer opens the picker.
                if (sendButton != null) sendButton.Click -= SendButton_Click;
                sendButton = value;
                sendButton.Click += SendButton_Click;
            }
        }

        [Category("P2P Controls"), Description("The label showing the first metadata line, the title.")]
        public Label LineOne { get; set; }

        [Category("P2P Controls"), Description("The label showing the second metadata line, the artist.")]
        public Label LineTwo { get; set; }

        [Category("P2P Controls"), Description("The label showing the third metadata line, the album.")]
        public Label LineThree { get; set; }

        private void SendButton_Click(object sender, EventArgs e)
        {
            string path = PickFile("Select Audio or Video", "Media|*.mp3;*.wma;*.wav;*.wmv;*.avi;*.mpg;*.mp4|All Files (*.*)|*.*");
            // A cancelled picker returns null and nothing is sent.
            if (path != null) SendMedia(path);
        }

        public void SendMedia(string fullPathAndFileName)
        {
            FileChangedEventArgs.RaiseForFile(SendingMedia, this, fullPathAndFileName);
        }

        /// <summary>
        /// May be called from any thread. The file is saved under its own name in a new temporary
        /// folder, its lines are shown, and it is played.
        /// </summary>
        public void SetMediaReceived(FileChangedEventArgs e)
        {
            if (InvokeRequired)
            {
                Invoke(new Action<FileChangedEventArgs>(SetMediaReceived), e);
                // The return keeps the body below from running a second time on the calling
                // thread.
                return;
            }
            string path = StreamingHelper.SaveInNewTempFolder(e.Packet);
            MetadataFileInfo metaData = new MetadataFileInfo();
            // Metadata is read from the saved copy on disk, not from the packet stream.
            metaData.ReadMetaData(path);
            LineOne.Text = metaData.Title;
            LineTwo.Text = metaData.Artist;
            LineThree.Text = metaData.Album;
            player.URL = path;
            // Playback starts as soon as the file arrives, with no user action.
            player.Ctlcontrols.play();
        }

        public void SetStatusChanged(string userName, StatusChangedEventArgs e)
        {
            if (userName == e.Member)
            {
                Utility.SetControlEnabledState(SendButton, e.NewNodeJoined);
            }
        }
    }
}
