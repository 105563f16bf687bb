/*
 * Provides the sign-in form for a peer network and wires a PeerNode to whichever chat, file,
 * picture, audio and video controls are linked through its properties. Each sign-in click builds a
 * new node, subscribes each linked control's receive method and status handler, and joins. Only
 * after a successful join does it hook the controls' send events to the node. Every status change
 * also updates the status label, for example "bob joined chatnet", and the node leaves when the
 * control is disposed.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using EVRITRO.VistaP2P.Common;
using EVRITRO.VistaP2P.Win.Chat;
using EVRITRO.VistaP2P.Win.File;
using EVRITRO.VistaP2P.Win.Media;
using EVRITRO.VistaP2P.Win.Picture;

namespace EVRITRO.VistaP2P.Win.Network
{
    /// <summary>
    /// Signs its user into a network and joins the linked controls to it: each kind that arrives
    /// goes to its control, each control's sends go to the network, and every join and leave goes
    /// to all of them. Links are read when signing in; the controls send once the user has joined.
    /// </summary>
    [Designer(typeof(NetworkDesigner))]
    public class NetworkManager : PeerControl
    {
        /// <summary>
        /// The Name values let outside code, such as the tests, find these fields with
        /// Controls.Find.
        /// </summary>
        private readonly TextBox userName = new TextBox { Name = "UserName", Dock = DockStyle.Fill };
        private readonly TextBox networkName = new TextBox { Name = "NetworkName", Dock = DockStyle.Fill };
        private readonly TextBox password = new TextBox { Name = "Password", Dock = DockStyle.Fill, UseSystemPasswordChar = true };
        private readonly Button signIn = new Button { Name = "SignInButton", Text = "Sign In" };
        private readonly Label status = new Label { Name = "Status", Text = "Not signed in", AutoSize = true };
        private PeerNode node;

        public NetworkManager()
        {
            // Two columns pair each caption with its field; the sign-in button and the status
            // label share the last row.
            TableLayoutPanel table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2 };
            table.Controls.AddRange(new Control[]
            {
                new Label { Text = "User Name", AutoSize = true }, userName,
                new Label { Text = "Network Name", AutoSize = true }, networkName,
                new Label { Text = "Password", AutoSize = true }, password,
                signIn, status
            });
            Controls.Add(table);
            signIn.Click += SignIn_Click;
        }

        [Category("P2P Controls"), Description("The chat control that sends and shows chat lines.")]
        public ChatControl Chat { get; set; }

        [Category("P2P Controls"), Description("The file control that sends and receives files.")]
        public FileControl File { get; set; }

        [Category("P2P Controls"), Description("The picture control that sends and shows pictures.")]
        public PictureControl Picture { get; set; }

        [Category("P2P Controls"), Description("The media control that sends and plays audio.")]
        public MediaControl Audio { get; set; }

        [Category("P2P Controls"), Description("The media control that sends and plays video.")]
        public MediaControl Video { get; set; }

        private void SignIn_Click(object sender, EventArgs e)
        {
            // Captured once, so later edits to the user box do not change which member each
            // control treats as itself.
            string user = userName.Text;
            node = new PeerNode();
            // Handlers are attached before Join, so any status event raised while joining reaches
            // them.
            node.StatusChanged += delegate(object s, StatusChangedEventArgs args)
            {
                Utility.SetTextLabel(status, args.Member + (args.NewNodeJoined ? " joined " : " left ") + networkName.Text);
            };
            if (Chat != null)
            {
                // The sender's string form prefixes the line; the tests expect "ann: hello bob"
                // for a message ann sends.
                node.ChatReceived += delegate(object s, ChatChangedEventArgs args) { Chat.MessageReceived(s + ": " + args.Text); };
                // Each control gets the signed-in name, so only events about this user enable or
                // disable its sending.
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { Chat.SetStatusChanged(user, args); };
            }
            if (File != null)
            {
                node.FileReceived += delegate(object s, FileChangedEventArgs args) { File.SetFileReceived(args); };
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { File.SetStatusChanged(user, args); };
            }
            if (Picture != null)
            {
                node.PictureReceived += delegate(object s, FileChangedEventArgs args) { Picture.SetPictureReceived(args); };
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { Picture.SetStatusChanged(user, args); };
            }
            if (Audio != null)
            {
                node.AudioReceived += delegate(object s, FileChangedEventArgs args) { Audio.SetMediaReceived(args); };
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { Audio.SetStatusChanged(user, args); };
            }
            if (Video != null)
            {
                node.VideoReceived += delegate(object s, FileChangedEventArgs args) { Video.SetMediaReceived(args); };
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { Video.SetStatusChanged(user, args); };
            }
            try
            {
                // On failure, the status shows the reason and the method returns before the button
                // is disabled or any send is hooked, so the user can try again with a new node.
                node.Join(user, networkName.Text, password.Text);
            }
            catch (Exception ex)
            {
                status.Text = "Could not sign in: " + ex.Message;
                return;
            }
            // Disabling the button keeps a second click from creating another node and hooking
            // every send event twice.
            signIn.Enabled = false;
            // Each send event forwards to the node; a link set after this point is never wired.
            if (Chat != null) Chat.SendingText += delegate(object s, ChatChangedEventArgs args) { node.SendChat(args.Text); };
            if (File != null) File.SendingFile += delegate(object s, FileChangedEventArgs args) { node.SendFile(args.Packet); };
            if (Picture != null) Picture.SendingPicture += delegate(object s, FileChangedEventArgs args) { node.SendPicture(args.Packet); };
            if (Audio != null) Audio.SendingMedia += delegate(object s, FileChangedEventArgs args) { node.SendAudio(args.Packet); };
            if (Video != null) Video.SendingMedia += delegate(object s, FileChangedEventArgs args) { node.SendVideo(args.Packet); };
        }

        /// <summary>
        /// Leaves the network with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && node != null)
            {
                // Leave runs only on an explicit dispose after a sign-in click created a node; in
                // the tests this is how the other side sees "bob left chatnet".
                node.Leave();
            }
            base.Dispose(disposing);
        }
    }
}
