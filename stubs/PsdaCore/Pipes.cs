// Stand-in for the host's named-pipe channel between a plug-in and its viewer program (LogMng.exe).
// Each side runs a PipeServer that raises OnRecv for every command a client sends, and answers it
// with Send on the same connection; the other side talks to it through a PipeClient (Send returns
// the answer). A message on the pipe is a 4-byte little-endian length and the command's UTF-8 XML.
using System;
using System.IO;
using System.IO.Pipes;
using System.Text;
using System.Threading;
using DRADEVIO.bt.psda.Core.XMLCommandParser;

namespace DRADEVIO.bt.psda
{
    internal static class PipeMessage
    {
        public static void Write(Stream stream, XMLCommandParser command)
        {
            byte[] data = Encoding.UTF8.GetBytes(command.WriteToXML());
            byte[] message = new byte[data.Length + 4];
            BitConverter.GetBytes(data.Length).CopyTo(message, 0);
            data.CopyTo(message, 4);
            stream.Write(message, 0, message.Length);
            stream.Flush();
        }

        /// <summary>The next message, or null when the other side has closed the pipe.</summary>
        public static byte[] Read(Stream stream)
        {
            byte[] length = ReadExactly(stream, 4);
            return length == null ? null : ReadExactly(stream, BitConverter.ToInt32(length, 0));
        }

        private static byte[] ReadExactly(Stream stream, int nCount)
        {
            byte[] buffer = new byte[nCount];
            int nRead = 0;
            while (nRead < nCount)
            {
                int n = stream.Read(buffer, nRead, nCount - nRead);
                if (n <= 0)
                {
                    return null;
                }
                nRead += n;
            }
            return buffer;
        }
    }

    /// <summary>Serves one client at a time on a named pipe; OnRecv runs on the receive thread.</summary>
    public class PipeServer : IDisposable
    {
        private readonly object m_sync = new object();
        private string m_sPipeName;
        private NamedPipeServerStream m_stream;
        private Thread m_thread;
        private volatile bool m_bStop;

        public event EventHandler<RecvEventArgs> OnRecv;

        /// <summary>Claims the pipe name; false when it cannot be created.</summary>
        public bool Create(string sPipeName)
        {
            m_sPipeName = sPipeName;
            try
            {
                lock (m_sync)
                {
                    m_stream = NewStream();
                }
            }
            catch (IOException)
            {
                return false;
            }
            return true;
        }

        public bool StartRecvThread()
        {
            if (m_sPipeName == null || m_thread != null)
            {
                return false;
            }
            m_bStop = false;
            m_thread = new Thread(RecvThread);
            m_thread.IsBackground = true;
            m_thread.Name = "PipeServer " + m_sPipeName;
            m_thread.Start();
            return true;
        }

        /// <summary>Ends the receive thread and drops the client; StartRecvThread serves the name again.</summary>
        public void StopRecvThread()
        {
            Thread thread = m_thread;
            if (thread == null)
            {
                return;
            }
            m_bStop = true;
            lock (m_sync)
            {
                if (m_stream != null)
                {
                    m_stream.Dispose();
                    m_stream = null;
                }
            }
            if (thread != Thread.CurrentThread)
            {
                thread.Join();
            }
            m_thread = null;
        }

        /// <summary>Answers the client whose command is being handled.</summary>
        public bool Send(XMLCommandParser command)
        {
            NamedPipeServerStream stream = m_stream;
            if (stream == null || !stream.IsConnected)
            {
                return false;
            }
            try
            {
                PipeMessage.Write(stream, command);
            }
            catch (IOException)
            {
                return false;
            }
            catch (ObjectDisposedException)
            {
                return false;
            }
            return true;
        }

        public void Dispose()
        {
            StopRecvThread();
            lock (m_sync)
            {
                if (m_stream != null)
                {
                    m_stream.Dispose();
                    m_stream = null;
                }
            }
        }

        private NamedPipeServerStream NewStream()
        {
            return new NamedPipeServerStream(m_sPipeName, PipeDirection.InOut, 1, PipeTransmissionMode.Byte, PipeOptions.Asynchronous);
        }

        private void RecvThread()
        {
            while (!m_bStop)
            {
                NamedPipeServerStream stream;
                try
                {
                    lock (m_sync)
                    {
                        if (m_bStop)
                        {
                            return;
                        }
                        if (m_stream == null)
                        {
                            m_stream = NewStream();
                        }
                        stream = m_stream;
                    }
                    stream.WaitForConnection();
                    byte[] message;
                    while ((message = PipeMessage.Read(stream)) != null)
                    {
                        EventHandler<RecvEventArgs> handler = OnRecv;
                        if (handler != null)
                        {
                            handler(this, new RecvEventArgs(new MemoryStream(message)));
                        }
                    }
                    stream.Disconnect();
                }
                catch (ObjectDisposedException)
                {
                }
                catch (IOException)
                {
                    // A broken connection: serve the name anew (after a pause, should it stay unusable).
                    lock (m_sync)
                    {
                        if (m_stream != null)
                        {
                            m_stream.Dispose();
                            m_stream = null;
                        }
                    }
                    Thread.Sleep(100);
                }
            }
        }
    }

    /// <summary>Connects to a PipeServer and sends it commands, one answer per command.</summary>
    public class PipeClient : IDisposable
    {
        /// <summary>How long Open waits for the server.</summary>
        private const int ConnectTimeout = 3000;

        private readonly object m_sync = new object();
        private NamedPipeClientStream m_stream;

        public bool Open(string sPipeName)
        {
            NamedPipeClientStream stream = new NamedPipeClientStream(".", sPipeName, PipeDirection.InOut);
            try
            {
                stream.Connect(ConnectTimeout);
            }
            catch (Exception e)
            {
                if (!(e is TimeoutException || e is IOException))
                {
                    throw;
                }
                stream.Dispose();
                return false;
            }
            m_stream = stream;
            return true;
        }

        /// <summary>Sends the command and waits for the answer; null when the pipe is closed or broken.</summary>
        public XMLCommandParser Send(XMLCommandParser command)
        {
            lock (m_sync)
            {
                if (m_stream == null)
                {
                    return null;
                }
                try
                {
                    PipeMessage.Write(m_stream, command);
                    byte[] message = PipeMessage.Read(m_stream);
                    if (message == null)
                    {
                        return null;
                    }
                    XMLCommandParser response = new XMLCommandParser();
                    response.ReadFromXML(new MemoryStream(message));
                    return response;
                }
                catch (IOException)
                {
                    return null;
                }
            }
        }

        public void Close()
        {
            lock (m_sync)
            {
                if (m_stream != null)
                {
                    m_stream.Dispose();
                    m_stream = null;
                }
            }
        }

        public void Dispose()
        {
            Close();
        }
    }
}
