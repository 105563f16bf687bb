using System.Windows;
using System.Windows.Controls;

//---------------------------------------------
// This user control will be used by our ChatDesignTime
// to show a property editor
//---------------------------------------------

namespace Peer2PeerControlLibraryWPF.VisualStudio.Design
{
    /// <summary>
    /// Interaction logic for ChatControlDesignTimeControl.xaml
    /// </summary>
    public partial class ChatControlDesignTimeControl : UserControl
    {
        public ChatControlDesignTimeControl()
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
        /// With Direct routing only handlers on this control run, so the host must subscribe
        /// through ClosePopup rather than on a parent.
        /// </summary>
        public static readonly RoutedEvent ClosePopupEvent =
            EventManager.RegisterRoutedEvent("CloseChatPopupEvents", RoutingStrategy.Direct,
            typeof(RoutedEventHandler), typeof(ChatControlDesignTimeControl));

        /// <summary>
        /// The Button style's EventSetter in the XAML routes every Button click here.
        /// </summary>
        private void ItemsControl_Click(object sender, RoutedEventArgs e)
        {
            RaiseClosePopupEvent();
        }
        /// <summary>
        /// Exposed so the host can fill the list and read the chosen item.
        /// </summary>
        public ComboBox SendText
        {
            get { return mSendTextCombobox; }
        }
        public ComboBox MessageLogCombobox
        {
            get { return mMessageLogCombobox; }
        }
        public ComboBox SendButtonCombobox
        {
            get { return mSendButtonCombobox; }
        }

        // used to cause RenderProvider rerendering
        private void _SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Only a new selection closes the popup. A cleared selection has no added items and is
            // ignored.
            if (e.AddedItems.Count == 1)
            {
                RaiseClosePopupEvent();
            }
        }
    }
}
