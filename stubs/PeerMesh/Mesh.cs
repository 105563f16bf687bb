// STAND-IN: plays the peer cloud that Windows' PNRP name resolution and PeerChannel flooding
// provide, which Mono lacks in working form. It listens on a loopback port, groups the connected
// peer nodes by network name and password, passes every frame a node sends to the other members
// of its group, and tells the group who joined and who left (a dropped connection is a leave).
// Usage: PeerMesh.exe PORT
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using EVRITRO.VistaP2P.Common;

namespace PeerMesh
{
    public class Mesh
    {
        private class Member
        {
            public string Group;
            public string Name;
            public BinaryWriter Writer;
        }

        private readonly TcpListener listener;
        private readonly List<Member> members = new List<Member>();

        public static void Main(string[] args)
        {
            Console.WriteLine("Peer mesh listening on port " + args[0]);
            new Mesh(int.Parse(args[0])).Run();
        }

        public Mesh(int port)
        {
            listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
        }

        public void Run()
        {
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                Thread serving = new Thread(delegate() { Serve(client); });
                serving.IsBackground = true;
                serving.Start();
            }
        }

        private void Serve(TcpClient client)
        {
            BinaryReader reader = new BinaryReader(client.GetStream());
            PeerFrame join = PeerFrame.Read(reader);
            Member member = new Member();
            member.Group = join.Name + "\n" + Encoding.UTF8.GetString(join.Data);
            member.Name = join.From;
            member.Writer = new BinaryWriter(client.GetStream());
            lock (members) members.Add(member);
            Pass(member, Status(PeerFrame.Joined, member), true);
            try
            {
                while (true)
                {
                    Pass(member, PeerFrame.Read(reader), false);
                }
            }
            catch (IOException)
            {
            }
            finally
            {
                lock (members) members.Remove(member);
                client.Close();
                Pass(member, Status(PeerFrame.Left, member), false);
            }
        }

        private static PeerFrame Status(byte kind, Member member)
        {
            PeerFrame frame = new PeerFrame();
            frame.Kind = kind;
            frame.From = member.Name;
            return frame;
        }

        private void Pass(Member sender, PeerFrame frame, bool toSenderToo)
        {
            List<Member> group;
            lock (members) group = members.FindAll(m => m.Group == sender.Group && (toSenderToo || m != sender));
            foreach (Member member in group)
            {
                try
                {
                    frame.Write(member.Writer);
                }
                catch (IOException)
                {
                }
                catch (ObjectDisposedException)
                {
                }
            }
        }
    }
}
