/*
 * Moves reads and writes of WPF control properties onto the thread that owns each control. Each
 * method checks CheckAccess: on the owning thread it touches the property directly, and otherwise
 * it calls Dispatcher.Invoke with a delegate that points back to itself. That runs the same method
 * again on the UI thread, where the check then passes. Invoke is synchronous, so the caller blocks
 * until the UI thread has finished.
 */
using System.Windows.Controls;
using System.Windows;

namespace EVRITRO.VistaP2P.WPF
{
    /// <summary>
    /// Various utility methods 
    /// </summary>
    public class Utility
    {
        /// <summary>
        /// Get the Text of a textbox in a thread safe manner
        /// </summary>
        public static string GetTextboxText(TextBox t)
        {
            // Did we get back a control
            if (t == null)
                return null;
            // Are we on the correct thread
            else if (t.CheckAccess())
                return t.Text;
            else
                return (string)t.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Normal, new GetTextboxTextHandler(GetTextboxText), t);
        }

        /// <summary>
        /// The signature must match GetTextboxText so the method can be wrapped and re-run through
        /// the dispatcher.
        /// </summary>
        delegate string GetTextboxTextHandler(TextBox t);

        /// <summary>
        /// Set the text of a button in a thread safe manner
        /// </summary>
        public static void SetButtonText(Button b, string text)
        {
            // A null button is silently ignored, while the getter returns null in the same case.
            if (b != null)
            {
                // Off the UI thread, the text travels in the params array after the button
                // argument, matching the handler's two parameters.
                if (b.CheckAccess())
                    b.Content = text;
                else
                    b.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Normal, new SetButtonTextHandler(SetButtonText), b, new object[] { text });
            }
        }
        delegate void SetButtonTextHandler(Button t, string content);

        /// <summary>
        /// Same pattern as SetButtonText, but it assigns Text rather than Content.
        /// </summary>
        internal static void SetTextBoxText(TextBox tb, string text)
        {
            if (tb != null)
            {
                if (tb.CheckAccess())
                    tb.Text = text;
                else
                    tb.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Normal, new SetTextboxTextHandler(SetTextBoxText), tb, new object[] { text });
            }
        }

        delegate void SetTextboxTextHandler(TextBox t, string content);


        internal static void SetLabelText(Label l, string text)
        {
            if(l != null)
            {
                if (l.CheckAccess())
                    l.Content = text;
                else
                    l.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Normal, new SetLabelTextHandler(SetLabelText), l, new object[] { text });
            }
        }
        delegate void SetLabelTextHandler(Label l, string content);
        

        /// <summary>
        /// Takes any Control, so it works for buttons, text boxes and labels alike.
        /// </summary>
        internal static void SetControlEnabledState(Control c, bool isEnabled)
        {
            if(c != null)
            {
                // When forwarded to the UI thread, the bool is boxed into the params array.
                if (c.CheckAccess())
                    c.IsEnabled = isEnabled;
                else
                    c.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Normal, new SetContentControlStateHandler( 
                        SetControlEnabledState), c, new object[] { isEnabled});
            }
        }
        delegate void SetContentControlStateHandler(Control c, bool isEnabled);
    }
}
