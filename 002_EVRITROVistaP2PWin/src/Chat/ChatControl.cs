/*
 * Turns typed text into SendingText events and appends incoming lines to a read-only log. The
 * Enter key and the send button share one path, which raises the event and then clears the input
 * box. Incoming lines may come from another thread and are marshalled to the log's thread before
 * being appended. The input box and button start disabled and follow status changes about the
 * given user only.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using EVRITRO.VistaP2P.Common;

namespace EVRITRO.VistaP2P.Win.Chat
{
    /// <summary>
    /// Sends what the user writes, on the button or on Enter, and logs what arrives. Sending is
    /// enabled once its own user has joined the network.
    /// </summary>
    [Designer(typeof(ChatDesigner))]
    public class ChatControl : PeerControl
    {
        private TextBox newMessage;
        private Button sendMessage;

        public ChatControl()
        {
            MessageLog = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical };
            Panel bottom = new Panel { Dock = DockStyle.Bottom, Height = 24 };
            NewMessage = new TextBox { Dock = DockStyle.Fill, Enabled = false };
            SendMessage = new Button { Dock = DockStyle.Right, Text = "Send", Enabled = false };
            bottom.Controls.Add(NewMessage);
            bottom.Controls.Add(SendMessage);
            // Added before the bottom panel, so the panel docks to the bottom first and the log
            // fills what is left; inside the panel the button docks right first and the input box
            // fills the rest.
            Controls.Add(MessageLog);
            Controls.Add(bottom);
        }

        public event EventHandler<ChatChangedEventArgs> SendingText;

        [Category("P2P Controls"), Description("The text box the messages are shown in.")]
        public TextBox MessageLog { get; set; }

        [Category("P2P Controls"), Description("The text box a new message is written in; Enter sends it.")]
        public TextBox NewMessage
        {
            get { return newMessage; }
            set
            {
                // Unhooks the previous box first, so a replaced box no longer sends on Enter.
                if (newMessage != null) newMessage.KeyDown -= NewMessage_KeyDown;
                newMessage = value;
                newMessage.KeyDown += NewMessage_KeyDown;
            }
        }

        [Category("P2P Controls"), Description("The button that sends the new message.")]
        public Button SendMessage
        {
            get { return sendMessage; }
            set
            {
                // Unhooks the previous button first, so only the current one sends.
                if (sendMessage != null) sendMessage.Click -= SendMessage_Click;
                sendMessage = value;
                sendMessage.Click += SendMessage_Click;
            }
        }

        private void NewMessage_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                // Keeps the Enter key press from also reaching the text box.
                e.SuppressKeyPress = true;
                SendMessage_Click(sender, e);
            }
        }

        private void SendMessage_Click(object sender, EventArgs e)
        {
            // The event is raised even for empty text, and the input box is cleared whether or not
            // anyone listens.
            if (SendingText != null)
            {
                SendingText(this, new ChatChangedEventArgs(NewMessage.Text));
            }
            NewMessage.Clear();
        }

        /// <summary>
        /// May be called from any thread.
        /// </summary>
        public void MessageReceived(string s)
        {
            if (MessageLog.InvokeRequired)
            {
                // Invoke runs this same method on the log's thread, where InvokeRequired is false,
                // and waits for it to finish.
                MessageLog.Invoke(new Action<string>(MessageReceived), s);
            }
            else
            {
                MessageLog.AppendText(s + Environment.NewLine);
            }
        }

        /// <summary>
        /// Only a status change about this userName enables or disables sending.
        /// </summary>
        public void SetStatusChanged(string userName, StatusChangedEventArgs e)
        {
            if (userName == e.Member)
            {
                // NewNodeJoined true enables both controls and false disables both; for example, a
                // leave event whose Member equals userName turns sending off.
                Utility.SetControlEnabledState(NewMessage, e.NewNodeJoined);
                Utility.SetControlEnabledState(SendMessage, e.NewNodeJoined);
            }
        }
    }
}
