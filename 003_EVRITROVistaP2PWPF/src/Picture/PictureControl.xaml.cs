/*
 * Sends a picture the user picks and shows pictures that arrive. A send click opens a picker and
 * raises SendingPicture with the open file. A received packet is decoded into a bitmap, displayed
 * with its file name and sender, and then announced through PictureReceived. Parts supplied by a
 * window are kept; Loaded fills any left null with the control's own named elements.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using EVRITRO.VistaP2P.Common;

namespace EVRITRO.VistaP2P.WPF.Picture
{
    /// <summary>
    /// Sends a picture the user picks; a picture that arrives is shown in Image, with its file
    /// name in FileName and its sender in TitleName. A window may hand in its own parts.
    /// </summary>
    public partial class PictureControl
    {
        /// <summary>
        /// The callback removes _SendPictureButton_Click from the old button and attaches it to the
        /// new one.
        /// </summary>
        public static DependencyProperty SendPictureButtonProperty = DependencyProperty.Register(
                "SendPictureButton", typeof(Button), typeof(PictureControl),
                new PropertyMetadata(null, new PropertyChangedCallback(_SendPicturePropertyChanged)));
        public static DependencyProperty ImageProperty = DependencyProperty.Register("Image", typeof(Image), typeof(PictureControl));
        public static DependencyProperty FileNameProperty = DependencyProperty.Register("FileName", typeof(Label), typeof(PictureControl));
        public static DependencyProperty TitleNameProperty = DependencyProperty.Register("TitleName", typeof(Label), typeof(PictureControl));

        public PictureControl()
        {
            InitializeComponent();
        }

        public Button SendPictureButton
        {
            get { return (Button)GetValue(SendPictureButtonProperty); }
            set { SetValue(SendPictureButtonProperty, value); }
        }

        public Image Image
        {
            get { return (Image)GetValue(ImageProperty); }
            set { SetValue(ImageProperty, value); }
        }

        public Label FileName
        {
            get { return (Label)GetValue(FileNameProperty); }
            set { SetValue(FileNameProperty, value); }
        }

        public Label TitleName
        {
            get { return (Label)GetValue(TitleNameProperty); }
            set { SetValue(TitleNameProperty, value); }
        }

        /// <summary>
        /// Raised on the UI thread once the received picture is shown, carrying the same packet.
        /// </summary>
        public event EventHandler<PictureChangedEventArgs> PictureReceived;

        internal event EventHandler<FileChangedEventArgs> SendingPicture;

        /// <summary>
        /// Moves the Click handler from the old button to the new one.
        /// </summary>
        private static void _SendPicturePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            PictureControl ctrl = (PictureControl)d;
            if (e.OldValue != null)
            {
                ((Button)e.OldValue).Click -= ctrl._SendPictureButton_Click;
            }
            ((Button)e.NewValue).Click += ctrl._SendPictureButton_Click;
        }

        private void _PictureControl_Loaded(object sender, RoutedEventArgs e)
        {
            // This assignment goes through the property callback, which attaches the Click
            // handler.
            if (SendPictureButton == null) SendPictureButton = btnSendPicture;
            if (Image == null) Image = imgPicture;
            if (FileName == null) FileName = lblFileName;
            if (TitleName == null) TitleName = lblTitleName;
        }

        private void _SendPictureButton_Click(object sender, RoutedEventArgs e)
        {
            Microsoft.Win32.OpenFileDialog openFileDialog1 = new Microsoft.Win32.OpenFileDialog();
            openFileDialog1.Filter = "Pictures|*.jpg;*.jpeg;*.png;*.gif;*.bmp|All Files (*.*)|*.*";
            openFileDialog1.Title = "Select a Picture";
            // A cancelled or closed dialog gives false or null, and nothing is sent.
            if (openFileDialog1.ShowDialog().GetValueOrDefault(false))
            {
                SendPicture(openFileDialog1.FileName);
            }
        }

        public void SendPicture(string fullPathAndFileName)
        {
            // Unlike MediaControl, nothing is shown when sending. The content goes only to
            // SendingPicture's handlers, and the file is closed once they return.
            FileChangedEventArgs.RaiseForFile(SendingPicture, this, fullPathAndFileName);
        }

        /// <summary>
        /// May be called from any thread; it runs on the control's own.
        /// </summary>
        public void SetPictureReceived(FileChangedEventArgs e)
        {
            if (!CheckAccess())
            {
                // Invoke blocks the node's receiver thread until the picture is on screen.
                Dispatcher.Invoke(new Action<FileChangedEventArgs>(SetPictureReceived), e);
                return;
            }
            BitmapImage picture = new BitmapImage();
            picture.BeginInit();
            // OnLoad reads the whole stream during EndInit, so the shown image no longer needs the
            // packet's stream.
            picture.CacheOption = BitmapCacheOption.OnLoad;
            // StreamSource must be set between BeginInit and EndInit, where the decoding happens.
            picture.StreamSource = e.Packet.stream;
            picture.EndInit();
            Image.Source = picture;
            FileName.Content = e.Packet.fileName;
            // PeerNode fills senderNodeName from the frame's sender, the user who sent the
            // picture.
            TitleName.Content = e.Packet.senderNodeName;
            if (PictureReceived != null)
            {
                PictureReceived(this, new PictureChangedEventArgs(e.Packet));
            }
        }

        /// <summary>
        /// Sending is enabled while this userName is in the network.
        /// </summary>
        public void SetStatusChanged(string userName, StatusChangedEventArgs e)
        {
            if (!CheckAccess())
            {
                // The else-if keeps a marshalled call from also running on the calling thread.
                Dispatcher.Invoke(new Action<string, StatusChangedEventArgs>(SetStatusChanged), userName, e);
            }
            else if (userName == e.Member)
            {
                // Only the signed-in user's own join enables the button, and only their own leave
                // disables it.
                SendPictureButton.IsEnabled = e.NewNodeJoined;
            }
        }
    }
}
