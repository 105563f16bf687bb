/*
 * Code-behind for a design-time panel that holds ten combo boxes, each exposed through a read-only
 * property, and signals when its popup should close. It follows the same pattern as the file
 * panel. A click reaching ItemsControl_Click, or a selection change that adds exactly one item,
 * raises the ClosePopup routed event. A host must subscribe to ClosePopup on this instance to
 * react and dismiss the popup.
 */
using System.Windows;
using System.Windows.Controls;

namespace Peer2PeerControlLibraryWPF.VisualStudio.Design
{
    /// <summary>
    /// Interaction logic for NetworkManagerDesignTimeControl.xaml
    /// </summary>
    public partial class NetworkManagerDesignTimeControl
    {
        /// <summary>
        /// Because the strategy is Direct, only handlers attached to this control receive the
        /// event, and handlers on parent elements never see it.
        /// </summary>
        public static readonly RoutedEvent ClosePopupEvent =
            EventManager.RegisterRoutedEvent("CloseNetworkPopupEvent", RoutingStrategy.Direct,
                                             typeof (RoutedEventHandler),
                                             typeof (NetworkManagerDesignTimeControl));

        public NetworkManagerDesignTimeControl()
        {
            // InitializeComponent assigns the combo box fields from the XAML, so every property
            // below returns null if it is read before this call.
            InitializeComponent();
        }

        public event RoutedEventHandler ClosePopup
        {
            add { AddHandler(ClosePopupEvent, value); }
            remove { RemoveHandler(ClosePopupEvent, value); }
        }

        protected void RaiseClosePopupEvent()
        {
            var newEventArgs = new RoutedEventArgs(ClosePopupEvent);
            RaiseEvent(newEventArgs);
        }

        /// <summary>
        /// Every click routed here closes the popup, whichever item was clicked.
        /// </summary>
        private void ItemsControl_Click(object sender, RoutedEventArgs e)
        {
            RaiseClosePopupEvent();
        }

        public ComboBox Audio
        {
            get { return mAudioCombobox; }
        }

        public ComboBox Chat
        {
            get { return mChatCombobox; }
        }

        public ComboBox File
        {
            get { return mFileCombobox; }
        }

        public ComboBox Picture
        {
            get { return mPictureCombobox; }
        }

        public ComboBox Video
        {
            get { return mVideoCombobox; }
        }

        public ComboBox UserName
        {
            get { return mUserNameCombobox; }
        }

        public ComboBox NetworkName
        {
            get { return mNetworkNameCombobox; }
        }

        public ComboBox PasswordName
        {
            get { return mPasswordNameCombobox; }
        }

        /// <summary>
        /// Despite its name, this property returns a ComboBox from the XAML, just like the other
        /// nine properties.
        /// </summary>
        public ComboBox SignInButton
        {
            get { return mSignInButtonCombobox; }
        }

        public ComboBox Status
        {
            get { return mStatusValueCombobox; }
        }


        /// <summary>
        /// With a single new choice, AddedItems.Count is 1 and the popup closes; when the selection
        /// is cleared, the count is 0 and the popup stays open.
        /// </summary>
        private void _SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            //Only view control but no input data allowed.
            if (e.AddedItems.Count == 1)
            {
                RaiseClosePopupEvent();
            }
        }
    }
}
