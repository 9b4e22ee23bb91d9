// Stand-in for the TFTP ActiveX control that RalteNor imports (CLSID 18182C7B-7DDC-4A9B-AC65-2162BA3BDE82),
// which is a Windows COM control and can't be had here. It does real TFTP (RFC 1350) over UDP to port 69 of
// the given host, octet mode, 512-byte blocks, and raises the control's events on the caller's thread.
// Status of a transfer: 0 on success, else the TFTP error code that the server sent, or one of these:
//   100  the server sent an error with code 0 (not defined)
//   101  no answer from the server after the resends
//   102  the local file can't be read or written
namespace TftpControl
{
    using System;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Net.Sockets;
    using System.Runtime.InteropServices;
    using System.Text;
    using RalteNor;

    [ComVisible(true), ProgId("RalteNor.PridaDex"), ClassInterface(ClassInterfaceType.None)]
    public class TftpControl : PridaDex
    {
        private const int ServerErrorUndefined = 100, NoAnswer = 101, LocalFileError = 102;
        private const int Timeout = 1000, Resends = 3, BlockSize = 512;
        private const short Octet = 1;

        private object[] last;

        public event _DSKTftpEvents_TftpCompletedEventHandler TftpCompleted;
        public event _DSKTftpEvents_TftpQueryCompletedEventHandler TftpQueryCompleted;
        public event _DSKTftpEvents_TftpProgressEventHandler TftpProgress;
        public event _DSKTftpEvents_TftpRetransmitEventHandler TftpRetransmit;

        public int Get(string strHost, string strRemoteFile, string strLocalFile)
        {
            return Transfer(1, strHost, strRemoteFile, strLocalFile);
        }

        public int Put(string strHost, string strRemoteFile, string strLocalFile)
        {
            return Transfer(2, strHost, strRemoteFile, strLocalFile);
        }

        public void ResetTftpSettings()
        {
            // The stand-in's settings, the time-out and the resends, are fixed: they are always the defaults.
        }

        public int TftpGetStatus(ref object pvarAction, ref object pvarHost, ref object pvarRemoteFile, ref object pvarLocalFile, ref object pvarStatus, ref object pvarMode, ref object pvarSize, ref object pvarTime)
        {
            if (last == null)
            {
                return 1;
            }
            pvarAction = last[0]; pvarHost = last[1]; pvarRemoteFile = last[2]; pvarLocalFile = last[3];
            pvarStatus = last[4]; pvarMode = last[5]; pvarSize = last[6]; pvarTime = last[7];
            return 0;
        }

        public void TftpReset()
        {
            last = null;
        }

        private int Transfer(short action, string host, string remote, string local)
        {
            Stopwatch clock = Stopwatch.StartNew();
            int size = 0, status;
            try
            {
                using (Stream file = action == 1 ? new MemoryStream() : (Stream)File.OpenRead(local))
                using (UdpClient udp = new UdpClient())
                {
                    status = Exchange(udp, action, host, remote, file, ref size);
                    if (status == 0 && action == 1)
                    {
                        // Only a whole file replaces the local one.
                        File.WriteAllBytes(local, ((MemoryStream)file).ToArray());
                    }
                }
            }
            catch (Exception e) when (e is SocketException || e is InvalidOperationException)
            {
                status = NoAnswer;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException || e is NotSupportedException)
            {
                status = LocalFileError;
            }
            int time = (int)clock.ElapsedMilliseconds;
            last = new object[] { action, host, remote, local, status, Octet, size, time };
            TftpQueryCompleted?.Invoke(action, host, remote, local, status, Octet, size, time);
            TftpCompleted?.Invoke();
            return status;
        }

        /// <summary>
        /// Sends the request, then answers each expected packet with the next one: an ack for each
        /// data block on Get, the next data block for each ack on Put. After a time-out it sends
        /// the last packet again, at most Resends times.
        /// </summary>
        private int Exchange(UdpClient udp, short action, string host, string remote, Stream file, ref int size)
        {
            IPEndPoint peer = null, server = new IPEndPoint(Dns.GetHostAddresses(host).First(a => a.AddressFamily == AddressFamily.InterNetwork), 69);
            udp.Client.ReceiveTimeout = Timeout;
            byte[] packet = Packet(action, 0, Encoding.ASCII.GetBytes(remote + "\0octet\0"), 0);
            udp.Send(packet, packet.Length, server);
            ushort block = 0;
            int sent = -1, tries = 0;
            while (true)
            {
                byte[] reply;
                IPEndPoint from = null;
                try
                {
                    reply = udp.Receive(ref from);
                }
                catch (SocketException)
                {
                    if (++tries > Resends)
                    {
                        return NoAnswer;
                    }
                    udp.Send(packet, packet.Length, peer ?? server);
                    TftpRetransmit?.Invoke(packet[1], block, packet[1] == 3 ? packet.Length - 4 : 0);
                    continue;
                }
                // The server answers from a port of its own for this transfer; what comes from elsewhere is not its.
                peer = peer ?? from;
                if (!from.Equals(peer))
                {
                    continue;
                }
                int opcode = reply.Length < 4 ? 0 : reply[1], number = reply.Length < 4 ? -1 : reply[2] << 8 | reply[3];
                if (opcode == 5)
                {
                    return number == 0 ? ServerErrorUndefined : number;
                }
                if (action == 1 && opcode == 3 && number == (ushort)(block + 1))
                {
                    block++;
                    file.Write(reply, 4, reply.Length - 4);
                    size += reply.Length - 4;
                    packet = Packet(4, block, reply, 0);
                    udp.Send(packet, packet.Length, peer);
                    tries = 0;
                    bool end = reply.Length < BlockSize + 4;
                    TftpProgress?.Invoke((short)(end ? 100 : 0), size);
                    if (end)
                    {
                        return 0;
                    }
                }
                else if (action == 1 && opcode == 3 && number == block)
                {
                    // The ack was lost, and the server sent its block again.
                    udp.Send(packet, packet.Length, peer);
                }
                else if (action == 2 && opcode == 4 && number == block)
                {
                    if (sent >= 0)
                    {
                        size += sent;
                        TftpProgress?.Invoke((short)(file.Length == 0 ? 100 : size * 100L / file.Length), size);
                        if (sent < BlockSize)
                        {
                            return 0;
                        }
                    }
                    byte[] data = new byte[BlockSize];
                    sent = file.Read(data, 0, BlockSize);
                    block++;
                    packet = Packet(3, block, data, sent);
                    udp.Send(packet, packet.Length, peer);
                    tries = 0;
                }
            }
        }

        /// <summary>
        /// A packet of the opcode: for a request the data is the rest of it, else the block number
        /// follows the opcode, and then count bytes of the data.
        /// </summary>
        private static byte[] Packet(short opcode, ushort block, byte[] data, int count)
        {
            bool request = opcode < 3;
            byte[] packet = new byte[request ? 2 + data.Length : 4 + count];
            packet[1] = (byte)opcode;
            if (request)
            {
                data.CopyTo(packet, 2);
            }
            else
            {
                packet[2] = (byte)(block >> 8);
                packet[3] = (byte)block;
                Array.Copy(data, 0, packet, 4, count);
            }
            return packet;
        }
    }
}
