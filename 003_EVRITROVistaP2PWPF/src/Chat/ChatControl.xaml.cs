/*
 * Wraps a chat panel whose send box, send button and message log can be swapped for outside
 * controls through dependency properties, falling back to the built-in ones on load. When a
 * control is assigned, the change callbacks move the text-changed or click handler from the old
 * control to the new one. Input from whichever control is current therefore ends in
 * _SendText_Click, which raises SendingText and clears the box. Incoming text goes through
 * UpdateTextbox, and SetStatusChanged toggles the send controls on peer join or leave; both hop to
 * the UI thread through the dispatcher when called from another thread.
 */
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using System;
using EVRITRO.VistaP2P.Common;

namespace EVRITRO.VistaP2P.WPF.Chat
{
    /// <summary>
    /// Interaction logic for ChatControl.xaml
    /// </summary>
    /// 
    [ToolboxBitmapAttribute(typeof(resfinder), "SybeRia.evritro.bmp")]
    public partial class ChatControl
    {
        /// <summary>
        /// Signature used to re-invoke _EnableControls on the send box's dispatcher thread.
        /// </summary>
        private delegate void EnableControlsHandler(bool value);
        /// <summary>
        /// Signature used to re-invoke UpdateTextbox on the message log's dispatcher thread.
        /// </summary>
        private delegate void UpdateTextboxHandler(String message);

       
        /// <summary>
        /// Registered with a null default and a change callback, so assigning a new TextBox moves
        /// the newline-triggered send handler onto it.
        /// </summary>
        public static DependencyProperty SendTextProperty = DependencyProperty.Register(
                "SendText", typeof(TextBox), typeof(ChatControl), new PropertyMetadata(null, new PropertyChangedCallback(OnSendTextChanged)));
        
        public TextBox SendText
        {                
            get  { 
                        try  {
                            // Reads through Dispatcher.Invoke and waits for the result, so callers
                            // on other threads get the value read on the UI thread; any exception
                            // falls back to the registered default, which is null.
                            return (TextBox)this.Dispatcher.Invoke(DispatcherPriority.Background, new DispatcherOperationCallback(delegate
                            {
                                return GetValue (SendTextProperty);
                            }), SendTextProperty);
                        }
                        catch { return (TextBox)SendTextProperty.DefaultMetadata.DefaultValue; }
                    }
            // Blocks until SetValue has run on the UI thread, which is where OnSendTextChanged
            // rewires the TextChanged handler.
            set  { this.Dispatcher.Invoke(DispatcherPriority.Normal, new System.Threading.SendOrPostCallback(delegate
                        { SetValue(SendTextProperty, value); }), value); }
        }

        /// <summary>
        /// Unhooks the old box first so a replaced TextBox no longer triggers sends, then hooks the
        /// new value.
        /// </summary>
        private static void OnSendTextChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ChatControl ctrl = (ChatControl) d;
            if (e.OldValue != null)
            {
                TextBox tb = (TextBox) e.OldValue;
                tb.TextChanged -= new TextChangedEventHandler(ctrl._SendText_TextChanged);
            }
            TextBox newTextBox = (TextBox)e.NewValue;
            newTextBox.TextChanged += new TextChangedEventHandler(ctrl._SendText_TextChanged);
        }

        /// <summary>
        /// Target for received text; it has no change callback because nothing is hooked on it.
        /// </summary>
        public static DependencyProperty MessageLogProperty = DependencyProperty.Register(
                "MessageLog", typeof(TextBox), typeof(ChatControl));

        public TextBox MessageLog
        {
            get
            {
                try
                {
                    return (TextBox)this.Dispatcher.Invoke(DispatcherPriority.Background, new DispatcherOperationCallback(delegate
                    {
                        return GetValue(MessageLogProperty);
                    }), MessageLogProperty);
                }

                catch { return (TextBox)MessageLogProperty.DefaultMetadata.DefaultValue; }
            }
            set
            {
                this.Dispatcher.Invoke(DispatcherPriority.Normal, new System.Threading.SendOrPostCallback(delegate
                { SetValue(MessageLogProperty, value); }), value);
            }
        }

        public static DependencyProperty SendButtonProperty = DependencyProperty.Register(
                "SendButton", typeof(Button), typeof(ChatControl), new PropertyMetadata(null, new PropertyChangedCallback(OnSendButtonChanged)));

        public Button SendButton
        {
            get
            {
                try
                {
                    return (Button)this.Dispatcher.Invoke(DispatcherPriority.Background, new DispatcherOperationCallback(delegate
                    {
                        return GetValue(SendButtonProperty);
                    }), SendButtonProperty);
                }
                catch
                {
                    return (Button)SendButtonProperty.DefaultMetadata.DefaultValue;
                }
            }
            set
            {
                this.Dispatcher.Invoke(DispatcherPriority.Normal, new System.Threading.SendOrPostCallback(delegate
                { SetValue(SendButtonProperty, value); }), value);
            }
        }

        /// <summary>
        /// Moves the send Click handler from the previous button to the new one, so only the
        /// current button sends.
        /// </summary>
        private static void OnSendButtonChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ChatControl ctrl = (ChatControl)d;
            if (e.OldValue != null)
            {
                Button b = (Button)e.OldValue;
                b.Click -= new RoutedEventHandler(ctrl._SendText_Click);
            }
            Button newButton = (Button)e.NewValue;
            newButton.Click += new RoutedEventHandler(ctrl._SendText_Click);

        }
        public ChatControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Each property still null at load falls back to the built-in tbSendMessage, btnSendText
        /// or tbMessageLog.
        /// </summary>
        private void _Chat_Loaded(object sender, RoutedEventArgs e)
        {
            //if no SendText has been set, use the default one
            if (SendText == null )
            {
                SendText = tbSendMessage;                
            }

            if (SendButton == null)
            {
                SendButton = btnSendText;
            }

            if (MessageLog == null)
            {
                MessageLog = tbMessageLog;
            }

            // Sending stays off until SetStatusChanged sees the watched member join.
            SendButton.IsEnabled = false;
            SendText.IsEnabled = false;


        }

        /// <summary>
        /// Text that contains Environment.NewLine is sent at once, so a typed or pasted line break
        /// acts like the send button; the sent text still holds that line break.
        /// </summary>
        private void _SendText_TextChanged(object sender, RoutedEventArgs e)
        {
            TextBox t = (TextBox)sender;
            if (t.Text.Contains(Environment.NewLine))
            {
                _SendText_Click(sender, e);
            }

        }

        public event EventHandler<ChatChangedEventArgs> SendingText;

        /// <summary>
        /// Subscribers get SendText.Text with a '\n' appended, e.g. 'hi' goes out as 'hi\n'. The
        /// box is cleared even with no subscriber, and the TextChanged raised by Clear sees empty
        /// text and does not send again.
        /// </summary>
        private void _SendText_Click(object sender, RoutedEventArgs e)
        {
            if (SendingText != null)
            {
                SendingText(sender, new ChatChangedEventArgs(SendText.Text + "\n"));
            }

            SendText.Clear();
        }

        /// <summary>
        /// Appends the raw string to the log, the same as MessageReceived.
        /// </summary>
        public void mP2P_TextListener(String s)
        {
            UpdateTextbox(s);
        }

        
        /// <summary>
        /// Off the send box's thread it re-dispatches itself and waits; on the UI thread it gives
        /// both send controls the same IsEnabled value.
        /// </summary>
        private void _EnableControls(bool value)
        {
            if (SendText.CheckAccess())
            {
                SendButton.IsEnabled = value;
                SendText.IsEnabled = value;
            }
            else
            {
                SendText.Dispatcher.Invoke(DispatcherPriority.Normal,
                                                 new EnableControlsHandler(_EnableControls), value);
            }
        }

        /// <summary>
        /// Appends without adding a separator, so callers must supply their own line breaks; the
        /// log then scrolls so the newest text is visible.
        /// </summary>
        public void UpdateTextbox (String message)
        {
            //this needs to be wrapped in an invoke for the UI thread
            if (MessageLog.CheckAccess())
            {
                
                MessageLog.Text += message;
                MessageLog.ScrollToEnd();
            }
            else
            {
                MessageLog.Dispatcher.Invoke(DispatcherPriority.Normal,
                                                 new UpdateTextboxHandler(UpdateTextbox), message);
            }
        }

        /// <summary>
        /// Only events whose Member equals userName count: a join puts the name in the From label
        /// and enables sending, and a leave disables it. An event with both flags set enables and
        /// then disables.
        /// </summary>
        public void SetStatusChanged(String userName, StatusChangedEventArgs e)
        {
            if (userName == e.Member && e.NewNodeJoined)
            {
                Utility.SetLabelText(lblFromValue, userName);
                _EnableControls(true);
            }

            if (userName == e.Member && e.NodeLeft)
            {
                _EnableControls(false);
            }
        }

        public void MessageReceived(String s)
        {
            UpdateTextbox(s);
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {

        }
       
    }
}
