/*
 * Sets a label's text or a control's enabled state from any thread, running each setter again on
 * the control's UI thread when needed.
 */
using System.Windows.Forms;

namespace EVRITRO.VistaP2P.Win
{
    public class Utility
    {
      
        private delegate void SetTextLabelHandler(Label l, string valueToSet);

        public static void SetTextLabel(Label l, string valueToSet)
        {
            if (l.InvokeRequired)
            {
                // Invoke blocks until the UI thread reruns this same method, where InvokeRequired
                // is now false, so the text is assigned there.
                l.Invoke(new SetTextLabelHandler(SetTextLabel), new object[] { l, valueToSet});
            }
            else
            {
                l.Text = valueToSet;
            }
        }

        private delegate void SetControlEnabledStateHandler(Control c, bool isEnabled);

        public static void SetControlEnabledState(Control c, bool isEnabled)
        {
            if (c.InvokeRequired)
            {
                c.Invoke(new SetControlEnabledStateHandler(SetControlEnabledState), new object[] { c, isEnabled });
            }
            else
            {
                c.Enabled = isEnabled;
            }
        }
    }
}
