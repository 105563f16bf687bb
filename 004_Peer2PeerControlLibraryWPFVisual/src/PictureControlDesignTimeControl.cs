using System.Windows;
using System.Windows.Controls;

namespace Peer2PeerControlLibraryWPF.VisualStudio.Design
{
    /// <summary>
    /// Interaction logic for PictureControlDesignTimeControl.xaml
    /// </summary>
    public partial class PictureControlDesignTimeControl : UserControl
    {
        /// <summary>
        /// Direct routing means only handlers attached to this control receive the event. Parent
        /// elements are not notified by bubbling or tunneling.
        /// </summary>
        public static readonly RoutedEvent ClosePopupEvent = EventManager.RegisterRoutedEvent("ClosePicturePopupEvent", RoutingStrategy.Direct, typeof(RoutedEventHandler), typeof(PictureControlDesignTimeControl));
        /// <summary>
        /// The constructor
        /// </summary>
        public PictureControlDesignTimeControl()
        {
            // Loads the XAML and assigns the combo box fields that the properties below return.
            InitializeComponent();
        }


        /// <summary>
        /// Eventhandling for closing the popup
        /// </summary>
        public event RoutedEventHandler ClosePopup
        {
            add { AddHandler(ClosePopupEvent, value); }
            remove { RemoveHandler(ClosePopupEvent, value); }
        }


        /// <summary>
        /// Raising the close popup event
        /// </summary>
        protected void RaiseClosePopupEvent()
        {
            RoutedEventArgs newEventArgs = new RoutedEventArgs(PictureControlDesignTimeControl.ClosePopupEvent);
            RaiseEvent(newEventArgs);
        }


        /// <summary>
        /// Eventhandler if a item is clicked to raise of the appropriate event
        /// </summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">The event arguments</param>
        private void ItemsControl_Click(object sender, RoutedEventArgs e)
        {
            // This is attached through the Button style's EventSetter, so a click on any plain
            // Button inside this control closes the popup.
            RaiseClosePopupEvent();
        }


        /// <summary>
        /// Returns the ref to the TitleNameCombobox
        /// </summary>
        public ComboBox TitleNameCombobox
        {
            get
            {
                return this.mTitleNameCombobox;
            }
        }


        /// <summary>
        /// Returns the ref to the FileNameCombobox
        /// </summary>
        public ComboBox FileNameCombobox
        {
            get
            {
                return this.mFileNameCombobox;
            }
        }


        /// <summary>
        /// Returns the ref to the ImageCombobox
        /// </summary>
        public ComboBox ImageCombobox
        {
            get
            {
                return this.mImageCombobox;
            }
        }


        /// <summary>
        /// Returns the ref to the SendPictureButtonCombobox
        /// </summary>
        public ComboBox SendPictureButtonCombobox
        {
            get
            {
                return this.mSendPictureButtonCombobox;
            }
        }


        /// <summary>
        /// Raises the close popup event if exactly one item was selected
        /// </summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">The event arguments</param>
        private void _SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Clearing a selection adds no item, so it does not close the popup.
            if (e.AddedItems.Count == 1)
            {
                RaiseClosePopupEvent();
            }
        }
    }
}
