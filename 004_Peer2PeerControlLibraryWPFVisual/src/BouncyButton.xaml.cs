using System.Windows;
using System.Windows.Controls;

namespace Peer2PeerControlLibraryWPF.VisualStudio.Design
{
    /// <summary>
    /// A bouncy button
    /// </summary>
    internal partial class BouncyButton : Button
    {
        /// <summary>
        /// The constructor
        /// </summary>
        public BouncyButton()
        {
            // Loads BouncyButton.xaml, which only sets this button's name to UserControlSelf.
            this.InitializeComponent();
        }
    }
}
