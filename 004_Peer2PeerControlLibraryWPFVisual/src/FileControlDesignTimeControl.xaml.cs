/*
 * Code-behind for a design-time panel that shows two combo boxes and tells its host when to close
 * the popup. A click reaching ItemsControl_Click, or a selection that adds exactly one item,
 * raises the ClosePopup routed event on this control. A host subscribed to that event on this
 * instance can then dismiss the popup.
 */
using System.Windows;
using System.Windows.Controls;

namespace Peer2PeerControlLibraryWPF.VisualStudio.Design
{
    /// <summary>
    /// Interaction logic for FileControlDesignTimeControl.xaml
    /// </summary>
    public partial class FileControlDesignTimeControl
    {
        /// <summary>
        /// With a Direct strategy the event is raised only on this control and never travels
        /// through its parents, so handlers must be attached to this instance.
        /// </summary>
        public static readonly RoutedEvent ClosePopupEvent =
            EventManager.RegisterRoutedEvent("CloseFilePopupEvent", RoutingStrategy.Direct,
                                             typeof (RoutedEventHandler),
                                             typeof (FileControlDesignTimeControl));

        public FileControlDesignTimeControl()
        {
            // The combo box properties return fields that InitializeComponent fills from the XAML,
            // so they are null until this call has run.
            InitializeComponent();
        }

        public event RoutedEventHandler ClosePopup
        {
            add { AddHandler(ClosePopupEvent, value); }
            remove { RemoveHandler(ClosePopupEvent, value); }
        }

        /// <summary>
        /// Derived classes can also call this to request that the popup close.
        /// </summary>
        protected void RaiseClosePopupEvent()
        {
            var newEventArgs = new RoutedEventArgs(ClosePopupEvent);
            RaiseEvent(newEventArgs);
        }

        private void ItemsControl_Click(object sender, RoutedEventArgs e)
        {
            RaiseClosePopupEvent();
        }

        public ComboBox StatusLogCombobox
        {
            get { return mStatusLogCombobox; }
        }

        public ComboBox SendFileCombobox
        {
            get { return mSendFileCombobox; }
        }

        /// <summary>
        /// Choosing an entry adds one item and closes the popup, while clearing the selection adds
        /// none and leaves it open.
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
