/*
 * Tests PeerNode against a mesh run in-process, and tests the stream-copy and tag-reading helpers.
 * Each node's events are turned into text lines and put in a blocking queue. Each assertion then
 * waits for the next line in arrival order.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Text;
using System.Threading;
using EVRITRO.VistaP2P.Common;
using PeerMesh;
using Xunit;

namespace Common.Tests
{
    public class PeerNodeTests
    {
        private const string Address = "localhost:18051";

        /// <summary>
        /// One mesh serves every test in the class, on the port in Address. It runs on a background
        /// thread, so it does not keep the test process alive.
        /// </summary>
        static PeerNodeTests()
        {
            Thread mesh = new Thread(new Mesh(18051).Run);
            mesh.IsBackground = true;
            mesh.Start();
        }

        /// <summary>
        /// Every event a node raises, as "kind sender detail".
        /// </summary>
        private static BlockingCollection<string> Listen(PeerNode node)
        {
            BlockingCollection<string> heard = new BlockingCollection<string>();
            // For status events, s and e.Member are both the member's name, so ann's join reads
            // "joined ann ann".
            node.StatusChanged += (s, e) => heard.Add((e.NewNodeJoined ? "joined " : "left ") + s + " " + e.Member);
            node.ChatReceived += (s, e) => heard.Add("chat " + s + " " + e.Text);
            // The received stream is read to its end, so the line holds the file's whole content.
            node.FileReceived += (s, e) => heard.Add("file " + s + " " + e.Packet.senderNodeName + " " + e.Packet.fileName + " "
                                                 + new StreamReader(e.Packet.stream).ReadToEnd());
            return heard;
        }

        private static string Next(BlockingCollection<string> heard)
        {
            string item;
            // Waits up to five seconds for an event; a timeout fails the test with "nothing
            // arrived".
            Assert.True(heard.TryTake(out item, 5000), "nothing arrived");
            return item;
        }

        [Fact]
        public void PeersInOneNetworkSeeJoinsChatFilesAndLeaves()
        {
            PeerNode ann = new PeerNode(Address);
            BlockingCollection<string> annHeard = Listen(ann);
            ann.Join("ann", "net1", "secret");
            // The test expects a joining node to hear its own join.
            Assert.Equal("joined ann ann", Next(annHeard));

            PeerNode bob = new PeerNode(Address);
            BlockingCollection<string> bobHeard = Listen(bob);
            bob.Join("bob", "net1", "secret");
            Assert.Equal("joined bob bob", Next(bobHeard));
            Assert.Equal("joined bob bob", Next(annHeard));

            ann.SendChat("hello\n");
            // The trailing newline survives the trip. Ann's next line is bob's file, so the test
            // expects ann not to hear her own chat.
            Assert.Equal("chat ann hello\n", Next(bobHeard));

            Packet packet = new Packet();
            packet.stream = new MemoryStream(Encoding.UTF8.GetBytes("content"));
            packet.fileName = "a.txt";
            bob.SendFile(packet);
            // Bob's name appears twice: as the event sender and as the packet's senderNodeName.
            Assert.Equal("file bob bob a.txt content", Next(annHeard));

            bob.Leave();
            Assert.Equal("left bob bob", Next(annHeard));
            // Bob is expected to hear neither his own file nor his own leave.
            Assert.Empty(bobHeard);
        }

        [Fact]
        public void APeerWithAnotherPasswordHearsNothing()
        {
            // Using a separate network name keeps this test's members apart from the first test's.
            PeerNode ann = new PeerNode(Address);
            ann.Join("ann", "net2", "secret");
            PeerNode eve = new PeerNode(Address);
            BlockingCollection<string> eveHeard = Listen(eve);
            eve.Join("eve", "net2", "guess");
            // Eve uses the same network name with another password, yet still hears her own join.
            Assert.Equal("joined eve eve", Next(eveHeard));

            PeerNode bob = new PeerNode(Address);
            bob.Join("bob", "net2", "secret");
            ann.SendChat("private");
            bob.Leave();
            // The pause gives any stray chat, join or leave time to arrive before asserting that
            // eve heard none.
            Thread.Sleep(500);
            Assert.Empty(eveHeard);
        }
    }

    public class FileHelperTests
    {
        [Fact]
        public void CopyStreamCopiesMoreThanOneBuffer()
        {
            byte[] data = new byte[100000];
            // A fixed seed makes the data the same on every run.
            new Random(1).NextBytes(data);
            MemoryStream output = new MemoryStream();
            StreamingHelper.CopyStream(new MemoryStream(data), output);
            Assert.Equal(data, output.ToArray());
        }

        [Fact]
        public void ReadMetaDataReadsTheTagOrFallsBackToTheFileName()
        {
            string tagged = Path.Combine(Path.GetTempPath(), "tagged.mp3");
            byte[] tag = new byte[128];
            // These offsets follow the ID3v1 layout: "TAG" at 0, title at 3, artist at 33 and
            // album at 63. Unused bytes stay zero and are trimmed off.
            Encoding.ASCII.GetBytes("TAGSong").CopyTo(tag, 0);
            Encoding.ASCII.GetBytes("Singer").CopyTo(tag, 33);
            Encoding.ASCII.GetBytes("Record").CopyTo(tag, 63);
            System.IO.File.WriteAllBytes(tagged, new byte[500]);
            // 500 zero bytes followed by the 128-byte tag make a 628-byte file whose last 128
            // bytes are the tag.
            using (FileStream file = new FileStream(tagged, FileMode.Append)) file.Write(tag, 0, 128);
            MetadataFileInfo info = new MetadataFileInfo();
            info.ReadMetaData(tagged);
            Assert.Equal(new[] { "Song", "Singer", "Record" }, new[] { info.Title, info.Artist, info.Album });

            string untagged = Path.Combine(Path.GetTempPath(), "untagged.wmv");
            System.IO.File.WriteAllBytes(untagged, new byte[500]);
            info.ReadMetaData(untagged);
            // The same instance is reused; ReadMetaData resets all three values, so nothing from
            // the tagged file remains.
            Assert.Equal(new[] { "untagged.wmv", "", "" }, new[] { info.Title, info.Artist, info.Album });

            string tiny = Path.Combine(Path.GetTempPath(), "tiny.mp3");
            System.IO.File.WriteAllBytes(tiny, Encoding.ASCII.GetBytes("TAG"));
            // Three bytes are fewer than 128, so a file starting with "TAG" still falls back to
            // its name.
            info.ReadMetaData(tiny);
            Assert.Equal("tiny.mp3", info.Title);
        }
    }
}
