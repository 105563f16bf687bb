using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace EVRITRO.VistaP2P.Win
{
    /// <summary>
    /// What the peer-to-peer controls share: white text on the dark colours the forms give them,
    /// ShadowVisible, the visibility that the smart tags show and set, and picking a file to send.
    /// </summary>
    public class PeerControl : UserControl
    {
        private bool shadowVisible = true;

        public PeerControl()
        {
            ForeColor = Color.White;
        }

        [Category("Appearance"), Description("Shows or hides the control.")]
        public bool ShadowVisible
        {
            get { return shadowVisible; }
            set
            {
                shadowVisible = value;
                Visible = value;
            }
        }

        /// <summary>
        /// The file a user picks in an open-file dialog with the given filter, or null.
        /// </summary>
        protected static string PickFile(string title, string filter)
        {
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Title = title;
            dialog.Filter = filter;
            return dialog.ShowDialog() == DialogResult.OK ? dialog.FileName : null;
        }
    }
}
