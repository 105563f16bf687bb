/*
 * Lets the user send an audio or video file and plays files that arrive. A Send click opens a file
 * picker, shows the chosen file's title, artist and album on the three labels, and raises
 * SendingMedia with a packet holding the open file. A received packet is saved to disk, shown the
 * same way and played. A window can supply any part through its dependency property; on Loaded,
 * the control fills each part still null with its own named element.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using EVRITRO.VistaP2P.Common;

namespace EVRITRO.VistaP2P.WPF.Media
{
    /// <summary>
    /// Sends an audio or video file the user picks, showing its three metadata lines. A file that
    /// arrives is shown by its lines and played in MediaElement; CancelButton stops it. A window
    /// may hand in its own parts.
    /// </summary>
    public partial class MediaControl
    {
        /// <summary>
        /// The send and cancel properties share one callback, which tells them apart by e.Property.
        /// </summary>
        public static DependencyProperty SendButtonProperty = DependencyProperty.Register(
                "SendButton", typeof(Button), typeof(MediaControl),
                new PropertyMetadata(null, new PropertyChangedCallback(_ButtonPropertyChanged)));
        public static DependencyProperty CancelButtonProperty = DependencyProperty.Register(
                "CancelButton", typeof(Button), typeof(MediaControl),
                new PropertyMetadata(null, new PropertyChangedCallback(_ButtonPropertyChanged)));
        /// <summary>
        /// These properties have no callback, because ShowLines and the playback code read them at
        /// each call, so a replaced part is used from the next call on.
        /// </summary>
        public static DependencyProperty LineOneProperty = DependencyProperty.Register("LineOne", typeof(Label), typeof(MediaControl));
        public static DependencyProperty LineTwoProperty = DependencyProperty.Register("LineTwo", typeof(Label), typeof(MediaControl));
        public static DependencyProperty LineThreeProperty = DependencyProperty.Register("LineThree", typeof(Label), typeof(MediaControl));
        public static DependencyProperty MediaElementProperty = DependencyProperty.Register("MediaElement", typeof(MediaElement), typeof(MediaControl));

        public MediaControl()
        {
            InitializeComponent();
        }

        public Button SendButton
        {
            get { return (Button)GetValue(SendButtonProperty); }
            set { SetValue(SendButtonProperty, value); }
        }

        public Button CancelButton
        {
            get { return (Button)GetValue(CancelButtonProperty); }
            set { SetValue(CancelButtonProperty, value); }
        }

        public Label LineOne
        {
            get { return (Label)GetValue(LineOneProperty); }
            set { SetValue(LineOneProperty, value); }
        }

        public Label LineTwo
        {
            get { return (Label)GetValue(LineTwoProperty); }
            set { SetValue(LineTwoProperty, value); }
        }

        public Label LineThree
        {
            get { return (Label)GetValue(LineThreeProperty); }
            set { SetValue(LineThreeProperty, value); }
        }

        public MediaElement MediaElement
        {
            get { return (MediaElement)GetValue(MediaElementProperty); }
            set { SetValue(MediaElementProperty, value); }
        }

        /// <summary>
        /// Raised when a received file starts to play in MediaElement.
        /// </summary>
        public event EventHandler StartPlayChanged;

        internal event EventHandler<FileChangedEventArgs> SendingMedia;

        /// <summary>
        /// Moves the Click handler of the send or cancel button from the old button to the new one.
        /// </summary>
        private static void _ButtonPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            MediaControl ctrl = (MediaControl)d;
            // A new delegate is built on each change. Removing it from the old button still works
            // because delegates are equal when their target and method match.
            RoutedEventHandler handler = e.Property == SendButtonProperty
                ? new RoutedEventHandler(ctrl._SendButton_Click) : new RoutedEventHandler(ctrl._CancelButton_Click);
            if (e.OldValue != null)
            {
                ((Button)e.OldValue).Click -= handler;
            }
            ((Button)e.NewValue).Click += handler;
        }

        private void _MediaControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Assigning here runs _ButtonPropertyChanged, which attaches Click, so a button
            // supplied by the window is kept and the built-in one stays unwired.
            if (SendButton == null) SendButton = btnSend;
            if (CancelButton == null) CancelButton = btnCancel;
            if (LineOne == null) LineOne = lblLineOne;
            if (LineTwo == null) LineTwo = lblLineTwo;
            if (LineThree == null) LineThree = lblLineThree;
            if (MediaElement == null) MediaElement = mediaElement;
        }

        private void _SendButton_Click(object sender, RoutedEventArgs e)
        {
            Microsoft.Win32.OpenFileDialog openFileDialog1 = new Microsoft.Win32.OpenFileDialog();
            openFileDialog1.Filter = "Media|*.mp3;*.wma;*.wav;*.wmv;*.avi;*.mpg;*.mp4|All Files (*.*)|*.*";
            openFileDialog1.Title = "Select Audio or Video";
            // ShowDialog returns a nullable bool; a cancelled dialog gives false or null, and
            // nothing is sent.
            if (openFileDialog1.ShowDialog().GetValueOrDefault(false))
            {
                SendMedia(openFileDialog1.FileName);
            }
        }

        private void _CancelButton_Click(object sender, RoutedEventArgs e)
        {
            MediaElement.Stop();
        }

        public void SendMedia(string fullPathAndFileName)
        {
            // The file is opened twice: once here for its lines, and once by RaiseForFile, which
            // closes it when the handlers return.
            ShowLines(fullPathAndFileName);
            FileChangedEventArgs.RaiseForFile(SendingMedia, this, fullPathAndFileName);
        }

        private void ShowLines(string path)
        {
            // For an untagged "clip.wmv", LineOne shows "clip.wmv" and the other two labels are
            // empty.
            MetadataFileInfo metaData = new MetadataFileInfo();
            metaData.ReadMetaData(path);
            LineOne.Content = metaData.Title;
            LineTwo.Content = metaData.Artist;
            LineThree.Content = metaData.Album;
        }

        /// <summary>
        /// May be called from any thread. The file is saved under its own name in a new temporary
        /// folder, shown by its lines and played.
        /// </summary>
        public void SetMediaReceived(FileChangedEventArgs e)
        {
            if (!CheckAccess())
            {
                // Invoke blocks the caller, here the node's receiver thread, until the UI thread
                // has started the file. The return keeps the rest from running on the wrong
                // thread.
                Dispatcher.Invoke(new Action<FileChangedEventArgs>(SetMediaReceived), e);
                return;
            }
            // MediaElement plays from a URI, so the received stream is written to a file first;
            // the same path feeds the lines.
            string path = StreamingHelper.SaveInNewTempFolder(e.Packet);
            ShowLines(path);
            // Play and Stop only drive a MediaElement whose LoadedBehavior is Manual.
            MediaElement.LoadedBehavior = MediaState.Manual;
            MediaElement.Source = new Uri(path);
            MediaElement.Play();
            if (StartPlayChanged != null)
            {
                StartPlayChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Sending is enabled while this userName is in the network.
        /// </summary>
        public void SetStatusChanged(string userName, StatusChangedEventArgs e)
        {
            if (!CheckAccess())
            {
                Dispatcher.Invoke(new Action<string, StatusChangedEventArgs>(SetStatusChanged), userName, e);
            }
            else if (userName == e.Member)
            {
                // Only this user's own change counts: for "ann", "ann joined" enables the button,
                // "ann left" disables it, and other members are ignored.
                SendButton.IsEnabled = e.NewNodeJoined;
            }
        }
    }
}
