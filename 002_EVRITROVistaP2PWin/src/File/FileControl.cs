/*
 * Raises SendingFile with a path the user picks. A file that arrives is passed to a FileReceived
 * handler if there is one; otherwise the user is asked whether to accept it and where to save it.
 * Incoming calls are marshalled to the control's thread first, so the event and every dialog run
 * there. Status changes enable and disable only the send button.
 */
using System;
using System.IO;
using System.Windows.Forms;
using EVRITRO.VistaP2P.Common;

namespace EVRITRO.VistaP2P.Win.File
{
    /// <summary>
    /// Sends a file the user picks; a received file is offered to the user to accept and save,
    /// unless a FileReceived handler takes it. Sending is enabled once its own user has joined.
    /// </summary>
    public class FileControl : PeerControl
    {
        private readonly Button sendFile = new Button { Dock = DockStyle.Top, Text = "Send File", Enabled = false };

        public FileControl()
        {
            // PickFile returns null when the dialog is cancelled, and then nothing is raised.
            sendFile.Click += delegate
            {
                string path = PickFile("Select a File", "All Files (*.*)|*.*");
                if (path != null) SendFile(path);
            };
            Controls.Add(sendFile);
        }

        public event EventHandler<FileChangedEventArgs> SendingFile;

        public event EventHandler<FileChangedEventArgs> FileReceived;

        public void SendFile(string fullPathAndFileName)
        {
            FileChangedEventArgs.RaiseForFile(SendingFile, this, fullPathAndFileName);
        }

        /// <summary>
        /// May be called from any thread; it runs on the control's own.
        /// </summary>
        public void SetFileReceived(FileChangedEventArgs e)
        {
            if (InvokeRequired)
            {
                // Re-enters on the control's thread and blocks the caller until the handler or
                // dialogs finish.
                Invoke(new Action<FileChangedEventArgs>(SetFileReceived), e);
            }
            else if (FileReceived != null)
            {
                FileReceived(this, e);
            }
            else if (MessageBox.Show(e.Packet.senderNodeName + " just sent you a file. Select OK to accept it, otherwise select Cancel",
                                     "A file was sent to you!", MessageBoxButtons.OKCancel) == DialogResult.OK)
            {
                // Reached only when no handler is attached and the user chose OK; Cancel in either
                // dialog leaves the packet's stream unread.
                SaveFileDialog dialog = new SaveFileDialog();
                dialog.FileName = e.Packet.fileName;
                dialog.Filter = "All Files (*.*)|*.*";
                dialog.Title = e.Packet.senderNodeName + " sent you a file.";
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    try
                    {
                        // FileMode.Create replaces an existing file of that name, and the using
                        // closes the file even if the copy fails.
                        using (Stream output = new FileStream(dialog.FileName, FileMode.Create, FileAccess.Write))
                        {
                            StreamingHelper.CopyStream(e.Packet.stream, output);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Failures to open or copy are shown to the user and do not escape to the
                        // caller.
                        MessageBox.Show(ex.Message, "The file was not saved");
                    }
                }
            }
        }

        public void SetStatusChanged(string userName, StatusChangedEventArgs e)
        {
            if (userName == e.Member)
            {
                Utility.SetControlEnabledState(sendFile, e.NewNodeJoined);
            }
        }
    }
}
