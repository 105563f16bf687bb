/*
 * Lets the user pick a file to send to a peer and handles files that arrive from peers. The send
 * button can be replaced through a dependency property whose change callback moves the Click
 * handler, and clicking it opens a file dialog. SendFile then opens the file on a
 * BackgroundWorker, wraps the stream and bare file name in a Packet, and raises the internal
 * SendingFile event for subscribers to read. Incoming packets go to SetFileReceived, which either
 * hands them to FileReceived subscribers or asks the user to accept and save them. Status text and
 * peer status changes are marshalled onto the UI thread through the dispatcher before any control
 * is touched.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Shapes;
using System.Windows.Threading;
using EVRITRO.VistaP2P.Common;
using Microsoft.Win32;
using EVRITRO.VistaP2P.WPF.Chat;


namespace EVRITRO.VistaP2P.WPF.File
{
    /// <summary>
    /// Interaction logic for FileControl.xaml
    /// </summary>

    public partial class FileControl
    {

        /// <summary>
        /// Signatures used to re-invoke the matching methods on a control's dispatcher thread when
        /// called from elsewhere.
        /// </summary>
        private delegate void _FileReceivedHandler(FileChangedEventArgs e);
        private delegate void _StatusChangedHandler(string userName, StatusChangedEventArgs e);
        private delegate void _UpdateStatusLogHandler(string message);
        /// <summary>
        /// Null default plus change callback: whenever a Button is assigned, the send-file Click
        /// handler moves onto it.
        /// </summary>
        public static DependencyProperty SendFileButtonProperty = DependencyProperty.Register(
                "SendFileButton", typeof(Button), typeof(FileControl),
                new PropertyMetadata(null, new PropertyChangedCallback(_SendFilePropertyChanged)));

        public Button SendFileButton        {                
                   get  {
                        try  {
                            // Read through the dispatcher so other threads get the UI-thread
                            // value; any exception returns the registered default of null.
                            return (Button)this.Dispatcher.Invoke(DispatcherPriority.Background, new DispatcherOperationCallback(delegate
                            {
                                return GetValue(SendFileButtonProperty);
                            }), SendFileButtonProperty);
                        }
                        catch { return (Button)SendFileButtonProperty.DefaultMetadata.DefaultValue; }
        }
                   // Blocks until SetValue runs on the UI thread, where _SendFilePropertyChanged
                   // rewires the Click handler.
                   set  { this.Dispatcher.Invoke(DispatcherPriority.Normal, new System.Threading.SendOrPostCallback(delegate
                            { SetValue(SendFileButtonProperty, value); }), value); }
        }

        /// <summary>
        /// Removes the handler from the previous button first, so a replaced button stops opening
        /// the file dialog.
        /// </summary>
        private static void _SendFilePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            FileControl ctrl = (FileControl)d;
            if (e.OldValue != null)
            {
                Button oldButton = (Button)e.OldValue;
                oldButton.Click -= new RoutedEventHandler(ctrl._SendFileButton_Click);
            }
            Button newButton = (Button)e.NewValue;
            newButton.Click += new RoutedEventHandler(ctrl._SendFileButton_Click);
        }

        /// <summary>
        /// Target for status messages; UpdateStatusLog replaces its whole text rather than
        /// appending.
        /// </summary>
        public static DependencyProperty StatusLogProperty = DependencyProperty.Register(
                "StatusLog", typeof(TextBox), typeof(FileControl));

        public TextBox StatusLog
        {
            get
            {
                try
                {
                    return (TextBox)this.Dispatcher.Invoke(DispatcherPriority.Background, new DispatcherOperationCallback(delegate
                    {
                        return GetValue(StatusLogProperty);
                    }), StatusLogProperty);
                }
                catch { return (TextBox)StatusLogProperty.DefaultMetadata.DefaultValue; }
            }
            set
            {
                this.Dispatcher.Invoke(DispatcherPriority.Normal, new System.Threading.SendOrPostCallback(delegate
                { SetValue(StatusLogProperty, value); }), value);
            }
        }


        /// <summary>
        /// Only properties still null at load fall back to the built-in btnSendFile and
        /// tbStatusLog.
        /// </summary>
        private void _FileControl_Loaded(object sender, RoutedEventArgs e)
        {
            //if no SendFileButton has been set, use the default one
            if (SendFileButton == null)
            {
                SendFileButton = btnSendFile;
            }

            if (StatusLog == null)
            {
                StatusLog = tbStatusLog;
            }
             
        }
      
        public FileControl()
        {
            InitializeComponent();
            
        }


        /// <summary>
        /// Checks the path on the calling thread, so a null or nonexistent path throws
        /// ApplicationException at once instead of reaching the worker. Opening the file and
        /// raising SendingFile run on a BackgroundWorker, and SendFile returns as soon as the
        /// worker starts. An exception inside the worker arrives in done.Error and is shown in the
        /// status log rather than rethrown.
        /// </summary>
        public void SendFile(String fullPathAndFileName)
        {
            if (fullPathAndFileName != null && System.IO.File.Exists(fullPathAndFileName))
            {
                BackgroundWorker fileSendWorker = new BackgroundWorker();
                fileSendWorker.DoWork += new DoWorkEventHandler(_SendFileBGWorker);
                // Only failures are reported here; success is logged by the worker itself.
                fileSendWorker.RunWorkerCompleted += delegate(object s, RunWorkerCompletedEventArgs done)
                {
                    if (done.Error != null) UpdateStatusLog(String.Format("File not sent: {0}\r\n", done.Error.Message));
                };
                fileSendWorker.RunWorkerAsync(fullPathAndFileName);
            }
            else
            {
                throw new ApplicationException(String.Format("File not found: {0}", fullPathAndFileName));
            }
        }

        public event EventHandler<FileChangedEventArgs> FileReceived;

        public event EventHandler<StatusChangedEventArgs> StatusChanged;

        /// <summary>
        /// The dialog starts in the user's Personal folder; Cancel or closing the dialog gives
        /// null, which GetValueOrDefault turns into false, so nothing is sent.
        /// </summary>
        private void _SendFileButton_Click(object sender, System.EventArgs e)
        {

            Microsoft.Win32.OpenFileDialog openFileDialog1 = new Microsoft.Win32.OpenFileDialog();
            openFileDialog1.FileName = "openFileDialog1";

            // Set filter options and filter index.
            openFileDialog1.Filter = "All Files (*.*)|*.*";
            openFileDialog1.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);
            openFileDialog1.RestoreDirectory = true;
            openFileDialog1.Title = "Select a File";

            bool result = openFileDialog1.ShowDialog().GetValueOrDefault(false);
            if (result)
            {
                SendFile(openFileDialog1.FileName);
            }
            
        }

        /// <summary>
        /// Raised from the BackgroundWorker thread, not the UI thread, so handlers must not touch
        /// controls directly.
        /// </summary>
        internal event EventHandler<FileChangedEventArgs> SendingFile;
        
     
        /// <summary>
        /// A null message is ignored. Otherwise the message replaces the log text, through a
        /// synchronous Invoke when called from another thread such as the send worker.
        /// </summary>
        private void UpdateStatusLog(String message)
        {
            if (message != null)
            {
                if (StatusLog.CheckAccess())
                {
                    StatusLog.Text = message;
                }
                else
                {
                    StatusLog.Dispatcher.Invoke(DispatcherPriority.Normal,
                                                     new _UpdateStatusLogHandler(UpdateStatusLog), message);
                }
            }
          
        }
        /// <summary>
        /// Runs on the worker thread. The open stream is handed to SendingFile subscribers and is
        /// closed once they return.
        /// </summary>
        private void _SendFileBGWorker(object sender, DoWorkEventArgs e)
        {
            // Logged before the file is opened, so if OpenRead fails this text stays until
            // RunWorkerCompleted replaces it with the error.
            UpdateStatusLog(String.Format("Sending a File: {0}\r\n", (string)e.Argument));

            using (System.IO.Stream fileStream = System.IO.File.OpenRead((string)e.Argument))
            if (fileStream != null)
            {
                Packet newPacket = new Packet();
                newPacket.stream = fileStream;
                // Only the bare name travels with the packet, e.g. C:\Docs\a.txt becomes a.txt.
                newPacket.fileName = System.IO.Path.GetFileName((string)e.Argument);

                MetadataFileInfo metaData = new MetadataFileInfo();
                metaData.ReadMetaData((string)e.Argument);

                if (SendingFile != null)
                {
                    SendingFile(this, new FileChangedEventArgs(newPacket));
                }
            }

            // Reached only when nothing above threw, and it replaces the 'Sending a File' message.
            UpdateStatusLog("File Sent\r\n");
        }

        /// <summary>
        /// Can be called from any thread; off the status log's thread it re-invokes itself. A
        /// FileReceived subscriber takes over completely. Otherwise the user is asked to accept,
        /// then to pick a save path that defaults to the sender's file name, and the packet stream
        /// is copied into a file created with FileMode.Create, which overwrites any existing file.
        /// </summary>
        public void SetFileReceived(FileChangedEventArgs e)
        {
            //this needs to be wrapped in an invoke for the UI thread
            if (StatusLog.CheckAccess())
            {
                if (FileReceived != null)
                {
                    FileReceived(this, e);
                }
                else
                {
                    //default UI - just prompt to save the file
                    System.IO.Stream fileOutputStream = null;
                    // Any failure while prompting or saving is shown in the status log. The output
                    // file is still closed in finally, while the incoming packet stream is left open.
                    try
                    {

                        // This Windows Forms message box holds the UI thread until the user
                        // answers.
                        System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show(e.Packet.senderNodeName + " just sent you a file. Select OK to accept it, otherwise select Cancel", "A file was sent to you!", System.Windows.Forms.MessageBoxButtons.OKCancel);
                        if (result == System.Windows.Forms.DialogResult.OK)
                        {

                            Microsoft.Win32.SaveFileDialog saveFileDialog1 = new Microsoft.Win32.SaveFileDialog();
                            saveFileDialog1.FileName = e.Packet.fileName;
                            // Set filter options and filter index.
                            saveFileDialog1.Filter = "All Files (*.*)|*.*";
                            saveFileDialog1.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);
                            saveFileDialog1.RestoreDirectory = true;
                            saveFileDialog1.Title = e.Packet.senderNodeName + "Sent you a file.";

                            bool saveResult = saveFileDialog1.ShowDialog().GetValueOrDefault(false);
                            if (saveResult)
                            {
                                fileOutputStream = new System.IO.FileStream(saveFileDialog1.FileName,
                                                                            System.IO.FileMode.Create,
                                                                            System.IO.FileAccess.Write);
                                // The copy runs on the UI thread, so the window does not respond
                                // until the whole stream is written.
                                StreamingHelper.CopyStream(e.Packet.stream, fileOutputStream);
                            }

                        }
                    }

                    catch (Exception ex)
                    {
                        UpdateStatusLog(String.Format("File not saved: {0}\r\n", ex.Message));
                    }
                    finally
                    {
                        if (fileOutputStream != null)
                        {
                            fileOutputStream.Close();
                        }
                    }
                }
            }
            else
            {
                StatusLog.Dispatcher.Invoke(DispatcherPriority.Normal,
                                                 new _FileReceivedHandler(SetFileReceived), e);
            }
        }

        /// <summary>
        /// Runs on the send button's thread. A join by the member named userName enables the button
        /// and a leave disables it. StatusChanged is then raised for every event, with the userName
        /// string as the sender.
        /// </summary>
        internal void SetStatusChanged(String userName, StatusChangedEventArgs e)
        {
            if (SendFileButton.CheckAccess())
            {
                if (userName == e.Member && e.NewNodeJoined)
                {
                    SendFileButton.IsEnabled = true;
                }
                if (userName == e.Member && e.NodeLeft)
                {
                    SendFileButton.IsEnabled = false;
                }

                if (StatusChanged != null)
                {
                    StatusChanged(userName, e);
                }
            }
            else
            {
                SendFileButton.Dispatcher.Invoke(DispatcherPriority.Normal,
                                                 new _StatusChangedHandler(SetStatusChanged), userName, e);
            }

        }
    }
}
