/*
 * Runs two forms, each with a NetworkManager and its linked controls, against an in-process mesh,
 * and checks that what one side sends arrives at the other. Work arrives on other threads and is
 * marshalled onto the test thread. For that reason every wait goes through WaitFor, which pumps
 * the message loop while it polls. Each test uses its own network name for its sides.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using AxWMPLib;
using EVRITRO.VistaP2P.Common;
using EVRITRO.VistaP2P.Win.Chat;
using EVRITRO.VistaP2P.Win.File;
using EVRITRO.VistaP2P.Win.Media;
using EVRITRO.VistaP2P.Win.Network;
using EVRITRO.VistaP2P.Win.Picture;
using Xunit;

namespace EVRITRO.VistaP2P.Win.Tests
{
    /// <summary>
    /// Two network managers with their linked controls, signed into one network through the
    /// stand-in mesh that the test's App.config names.
    /// </summary>
    public class PeerControlsTests
    {
        static PeerControlsTests()
        {
            // Started once for the class; being a background thread, it does not keep the test
            // process running after the tests end.
            Thread mesh = new Thread(new PeerMesh.Mesh(18052).Run);
            mesh.IsBackground = true;
            mesh.Start();
        }

        private class Side : Form
        {
            public readonly NetworkManager Manager = new NetworkManager();
            public readonly ChatControl Chat = new ChatControl();
            public readonly FileControl File = new FileControl();
            public readonly PictureControl Picture = new PictureControl();
            public readonly MediaControl Video = new MediaControl();

            public Side(string user, string network)
            {
                // The links are set before the sign-in click below, because the manager reads them
                // only when signing in.
                Controls.AddRange(new Control[] { Manager, Chat, File, Picture, Video });
                Manager.Chat = Chat;
                Manager.File = File;
                Manager.Picture = Picture;
                Manager.Video = Video;
                // Showing the form creates the window handles that the controls' Invoke calls
                // need.
                Show();
                // Fields are found by the Name values the manager gives them, searching nested
                // controls.
                Manager.Controls.Find("UserName", true)[0].Text = user;
                Manager.Controls.Find("NetworkName", true)[0].Text = network;
                Manager.Controls.Find("Password", true)[0].Text = "secret";
                ((Button)Manager.Controls.Find("SignInButton", true)[0]).PerformClick();
            }

            public string Status
            {
                get { return Manager.Controls.Find("Status", true)[0].Text; }
            }
        }

        private static void WaitFor(Func<bool> condition)
        {
            // Up to 500 rounds of 10 ms, about five seconds; DoEvents lets Invoke calls from other
            // threads run here.
            for (int i = 0; i < 500 && !condition(); i++)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
            // Checked once more so that a timeout fails the test.
            Assert.True(condition());
        }

        private static string TempFile(string name, byte[] content)
        {
            string path = Path.Combine(Path.GetTempPath(), name);
            System.IO.File.WriteAllBytes(path, content);
            return path;
        }

        [Fact]
        public void ChatIsEnabledOnJoinReachesTheOtherAndALeaveIsSeen()
        {
            Side ann = new Side("ann", "chatnet");
            // Still disabled right after the click, because sending opens only once ann's own join
            // event has been handled.
            Assert.False(ann.Chat.SendMessage.Enabled);
            WaitFor(() => ann.Chat.SendMessage.Enabled);
            Side bob = new Side("bob", "chatnet");
            WaitFor(() => ann.Status == "bob joined chatnet");

            ann.Chat.NewMessage.Text = "hello bob";
            ann.Chat.SendMessage.PerformClick();
            WaitFor(() => bob.Chat.MessageLog.Text == "ann: hello bob" + Environment.NewLine);
            Assert.Equal("", ann.Chat.NewMessage.Text);

            // Disposing bob's form makes its manager leave, which ann sees as a status change.
            bob.Dispose();
            WaitFor(() => ann.Status == "bob left chatnet");
            ann.Dispose();
        }

        [Fact]
        public void FilesPicturesAndVideosReachTheOtherSide()
        {
            Side ann = new Side("ann", "filenet");
            Side bob = new Side("bob", "filenet");
            // bob's picture control being enabled shows that bob's own join has been handled.
            WaitFor(() => ann.Status == "bob joined filenet" && bob.Picture.Enabled);
            Packet received = null;
            // With a handler attached, the file control passes the packet on instead of asking the
            // user.
            bob.File.FileReceived += (s, e) => received = e.Packet;

            ann.File.SendFile(TempFile("note.txt", Encoding.UTF8.GetBytes("a note")));
            WaitFor(() => received != null);
            Assert.Equal("ann note.txt a note", received.senderNodeName + " " + received.fileName + " " + new StreamReader(received.stream).ReadToEnd());

            string picture = Path.Combine(Path.GetTempPath(), "dot.png");
            new Bitmap(3, 2).Save(picture);
            ann.Picture.SendPicture(picture);
            PictureBox shown = bob.Picture.Controls.OfType<PictureBox>().Single();
            WaitFor(() => shown.Image != null);
            Assert.Equal(new Size(3, 2), shown.Image.Size);

            // 300 zero bytes under a video name; the test waits for the player to report that it
            // is playing.
            ann.Video.SendMedia(TempFile("clip.wmv", new byte[300]));
            AxWindowsMediaPlayer player = bob.Video.Controls.OfType<AxWindowsMediaPlayer>().Single();
            WaitFor(() => player.Text == "Playing clip.wmv");
            Assert.Equal("clip.wmv", bob.Video.LineOne.Text);
            Assert.Equal("", bob.Video.LineTwo.Text);
            ann.Dispose();
            bob.Dispose();
        }

        /// <summary>
        /// The user accepts a file and picks a place it cannot be written to: that is shown, not thrown.
        /// </summary>
        [Fact]
        public void AFileThatCannotBeSavedIsReported()
        {
            Side bob = new Side("bob", "savenet");
            Packet packet = new Packet { stream = new MemoryStream(new byte[10]), fileName = "note.txt", senderNodeName = "ann" };
            string shown = null;
            System.Windows.Forms.Timer answer = new System.Windows.Forms.Timer { Interval = 200 };
            // Runs on the UI thread while each modal dialog runs its own message loop, and answers
            // whatever dialog is open. It clicks OK on the accept box, changes the name and clicks
            // Save on the save dialog, then notes the error box's title and clicks OK.
            answer.Tick += delegate
            {
                foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                {
                    Control[] controls = dialog.Controls.Cast<Control>().ToArray();
                    foreach (ComboBox name in controls.OfType<ComboBox>().Where(c => c.Text == "note.txt")) name.Text = "/proc/note.txt";
                    if (dialog.Text == "The file was not saved") shown = dialog.Text;
                    controls.OfType<Button>().First(b => b.Text == "OK" || b.Text == "Save").PerformClick();
                }
            };
            answer.Start();
            // Called on the UI thread, so it runs the dialogs directly and returns only after all
            // of them have closed.
            bob.File.SetFileReceived(new FileChangedEventArgs(packet));
            answer.Dispose();
            Assert.Equal("The file was not saved", shown);
            bob.Dispose();
        }
    }
}
