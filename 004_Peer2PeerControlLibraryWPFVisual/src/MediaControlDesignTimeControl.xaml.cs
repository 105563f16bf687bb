/*
 * Hosts six combo boxes declared in the markup and exposes each one through a read-only property,
 * so outside code can read or set its selection. A click handled by ItemsControl_Click, or a
 * selection change that adds exactly one item, raises the ClosePopup routed event. Listeners
 * subscribe through the CLR event, whose add and remove forward to the element's routed handler
 * store, so both paths reach the same handlers.
 */
using System.Windows;
using System.Windows.Controls;

//---------------------------------------------
// This user control will be used by our Smart Tag
// to show a property editor
//---------------------------------------------

namespace Peer2PeerControlLibraryWPF.VisualStudio.Design
{
    /// <summary>
    /// Interaction logic for MediaControlDesignTimeControl.xaml
    /// </summary>
    public partial class MediaControlDesignTimeControl : UserControl
    {
        public MediaControlDesignTimeControl()
        {
            this.InitializeComponent();
        }
        // Provide CLR accessors for the event
        public event System.Windows.RoutedEventHandler ClosePopup
        {
            add { AddHandler(ClosePopupEvent, value); }
            remove { RemoveHandler(ClosePopupEvent, value); }
        }

        // This method raises the ClosePopup event
        protected void RaiseClosePopupEvent()
        {
            RoutedEventArgs newEventArgs = new RoutedEventArgs(ClosePopupEvent);
            RaiseEvent(newEventArgs);
            
        }
        /// <summary>
        /// Direct routing means only handlers attached to this control itself are invoked; the
        /// event does not bubble to parent elements.
        /// </summary>
        public static readonly RoutedEvent ClosePopupEvent =
            EventManager.RegisterRoutedEvent("CloseMediaPopupEvent", RoutingStrategy.Direct,
            typeof(RoutedEventHandler), typeof(MediaControlDesignTimeControl));

        private void ItemsControl_Click(object sender, RoutedEventArgs e)
        {
            RaiseClosePopupEvent();
        }
        public ComboBox MediaElementCombobox
        {
            get { return mMediaElementCombobox; }
        }
        public ComboBox LineOneCombobox
        {
            get { return mLineOneCombobox; }
        }
        public ComboBox LineTwoCombobox
        {
            get { return mLineTwoCombobox; }
        }
        public ComboBox LineThreeCombobox
        {
            get { return mLineThreeCombobox; }
        }
        public ComboBox SendButtonCombobox
        {
            get { return mSendButtonCombobox; }
        }
        public ComboBox CancelButtonCombobox
        {
            get { return mCancelButtonCombobox; }
        }


        // used to cause RenderProvider rerendering
        private void _SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // A change that only removes the selection, such as clearing it, leaves AddedItems
            // empty and does not raise ClosePopup.
            if (e.AddedItems.Count == 1)
            {
                RaiseClosePopupEvent();
            }
        }


    }
}
