/*
 * Signs the user into a peer network and wires the linked chat, file, picture, audio and video
 * controls to it. A sign-in click reads the boxes and links, creates a PeerNode, subscribes each
 * linked control's receive and status methods to the node's events, and then joins. Only after a
 * successful join are the controls' send events routed to the node's matching send methods and the
 * button disabled. Node events arrive on the node's thread and go to the controls'
 * dispatcher-aware methods.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using EVRITRO.VistaP2P.Common;
using EVRITRO.VistaP2P.WPF.Chat;
using EVRITRO.VistaP2P.WPF.File;
using EVRITRO.VistaP2P.WPF.Media;
using EVRITRO.VistaP2P.WPF.Picture;

namespace EVRITRO.VistaP2P.WPF.Network
{
    /// <summary>
    /// Signs its user into a network and joins the linked controls to it: each kind that arrives
    /// goes to its control, each control's sends go to the network, and every join and leave goes
    /// to all of them. Links are read when signing in; the controls send once the user has joined.
    /// A window may hand in its own boxes, button and status label.
    /// </summary>
    public partial class NetworkManager
    {
        public static DependencyProperty UserNameProperty = DependencyProperty.Register("UserName", typeof(TextBox), typeof(NetworkManager));
        public static DependencyProperty NetworkNameProperty = DependencyProperty.Register("NetworkName", typeof(TextBox), typeof(NetworkManager));
        public static DependencyProperty PasswordProperty = DependencyProperty.Register("Password", typeof(TextBox), typeof(NetworkManager));
        public static DependencyProperty StatusProperty = DependencyProperty.Register("Status", typeof(Label), typeof(NetworkManager));
        /// <summary>
        /// Only the button has a callback, which moves the Click handler to the new button.
        /// Replacing a box, the label or a link needs no rewiring.
        /// </summary>
        public static DependencyProperty SignInButtonProperty = DependencyProperty.Register(
                "SignInButton", typeof(Button), typeof(NetworkManager),
                new PropertyMetadata(null, new PropertyChangedCallback(_SignInButtonPropertyChanged)));
        /// <summary>
        /// Every control link is optional; any left null is skipped at sign-in, and links changed
        /// after sign-in do not affect the running node.
        /// </summary>
        public static DependencyProperty ChatProperty = DependencyProperty.Register("Chat", typeof(ChatControl), typeof(NetworkManager));
        public static DependencyProperty FileProperty = DependencyProperty.Register("File", typeof(FileControl), typeof(NetworkManager));
        public static DependencyProperty PictureProperty = DependencyProperty.Register("Picture", typeof(PictureControl), typeof(NetworkManager));
        public static DependencyProperty AudioProperty = DependencyProperty.Register("Audio", typeof(MediaControl), typeof(NetworkManager));
        public static DependencyProperty VideoProperty = DependencyProperty.Register("Video", typeof(MediaControl), typeof(NetworkManager));

        /// <summary>
        /// Replaced on each sign-in click. A failed join leaves an unjoined node here until the
        /// next click.
        /// </summary>
        private PeerNode node;

        public NetworkManager()
        {
            InitializeComponent();
        }

        public TextBox UserName
        {
            get { return (TextBox)GetValue(UserNameProperty); }
            set { SetValue(UserNameProperty, value); }
        }

        public TextBox NetworkName
        {
            get { return (TextBox)GetValue(NetworkNameProperty); }
            set { SetValue(NetworkNameProperty, value); }
        }

        public TextBox Password
        {
            get { return (TextBox)GetValue(PasswordProperty); }
            set { SetValue(PasswordProperty, value); }
        }

        public Label Status
        {
            get { return (Label)GetValue(StatusProperty); }
            set { SetValue(StatusProperty, value); }
        }

        public Button SignInButton
        {
            get { return (Button)GetValue(SignInButtonProperty); }
            set { SetValue(SignInButtonProperty, value); }
        }

        public ChatControl Chat
        {
            get { return (ChatControl)GetValue(ChatProperty); }
            set { SetValue(ChatProperty, value); }
        }

        public FileControl File
        {
            get { return (FileControl)GetValue(FileProperty); }
            set { SetValue(FileProperty, value); }
        }

        public PictureControl Picture
        {
            get { return (PictureControl)GetValue(PictureProperty); }
            set { SetValue(PictureProperty, value); }
        }

        public MediaControl Audio
        {
            get { return (MediaControl)GetValue(AudioProperty); }
            set { SetValue(AudioProperty, value); }
        }

        public MediaControl Video
        {
            get { return (MediaControl)GetValue(VideoProperty); }
            set { SetValue(VideoProperty, value); }
        }

        private static void _SignInButtonPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            NetworkManager ctrl = (NetworkManager)d;
            if (e.OldValue != null)
            {
                ((Button)e.OldValue).Click -= ctrl._SignIn_Click;
            }
            ((Button)e.NewValue).Click += ctrl._SignIn_Click;
        }

        private void _NetworkManager_Loaded(object sender, RoutedEventArgs e)
        {
            // Only null properties are filled, so parts the window supplied stay. Setting
            // SignInButton goes through its callback, which attaches _SignIn_Click.
            if (UserName == null) UserName = tbUserName;
            if (NetworkName == null) NetworkName = tbNetworkName;
            if (Password == null) Password = tbPassword;
            if (Status == null) Status = lblStatus;
            if (SignInButton == null) SignInButton = btnSignIn;
        }

        /// <summary>
        /// The node raises its events on its own thread, so the handlers use what is read here
        /// and the controls' own thread-safe methods.
        /// </summary>
        private void _SignIn_Click(object sender, RoutedEventArgs e)
        {
            string user = UserName.Text;
            string network = NetworkName.Text;
            Label status = Status;
            ChatControl chat = Chat;
            FileControl file = File;
            PictureControl picture = Picture;
            MediaControl audio = Audio;
            MediaControl video = Video;
            node = new PeerNode();
            node.StatusChanged += delegate(object s, StatusChangedEventArgs args)
            {
                // For member "bob" joining "net1", the label reads "bob joined net1". The network
                // text is the one captured at click time.
                Utility.SetLabelText(status, args.Member + (args.NewNodeJoined ? " joined " : " left ") + network);
            };
            // Receive and status handlers are attached before Join starts the receiver thread.
            // This way the user's own join, which enables the send buttons, is not missed.
            if (chat != null)
            {
                // s is the sending user's name, so "hello" from ann reaches the chat as "ann:
                // hello".
                node.ChatReceived += delegate(object s, ChatChangedEventArgs args) { chat.MessageReceived(s + ": " + args.Text); };
                // Each control is given the signed-in user's name so it reacts only to that
                // member's join or leave.
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { chat.SetStatusChanged(user, args); };
            }
            if (file != null)
            {
                node.FileReceived += delegate(object s, FileChangedEventArgs args) { file.SetFileReceived(args); };
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { file.SetStatusChanged(user, args); };
            }
            if (picture != null)
            {
                node.PictureReceived += delegate(object s, FileChangedEventArgs args) { picture.SetPictureReceived(args); };
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { picture.SetStatusChanged(user, args); };
            }
            if (audio != null)
            {
                node.AudioReceived += delegate(object s, FileChangedEventArgs args) { audio.SetMediaReceived(args); };
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { audio.SetStatusChanged(user, args); };
            }
            if (video != null)
            {
                node.VideoReceived += delegate(object s, FileChangedEventArgs args) { video.SetMediaReceived(args); };
                node.StatusChanged += delegate(object s, StatusChangedEventArgs args) { video.SetStatusChanged(user, args); };
            }
            try
            {
                // Join opens the connection and sends the join frame, so a malformed address or an
                // unreachable mesh throws here.
                node.Join(user, network, Password.Text);
            }
            catch (Exception ex)
            {
                // This runs on the UI thread, so the label is set directly. Returning leaves the
                // button enabled and no send handlers attached, so the user can try again.
                status.Content = "Could not sign in: " + ex.Message;
                return;
            }
            // Disabling the button keeps a second click from creating another node.
            SignInButton.IsEnabled = false;
            // Send handlers are attached only now, because the node's send methods write on the
            // connection that Join opened.
            if (chat != null) chat.SendingText += delegate(object s, ChatChangedEventArgs args) { node.SendChat(args.Text); };
            if (file != null) file.SendingFile += delegate(object s, FileChangedEventArgs args) { node.SendFile(args.Packet); };
            if (picture != null) picture.SendingPicture += delegate(object s, FileChangedEventArgs args) { node.SendPicture(args.Packet); };
            // Both media controls raise SendingMedia; the audio one is routed to SendAudio and the
            // video one to SendVideo. This keeps the receivers' AudioReceived and VideoReceived
            // apart.
            if (audio != null) audio.SendingMedia += delegate(object s, FileChangedEventArgs args) { node.SendAudio(args.Packet); };
            if (video != null) video.SendingMedia += delegate(object s, FileChangedEventArgs args) { node.SendVideo(args.Packet); };
        }
    }
}
