// Stand-in for the reader maker's SDK: reader search. It searches this machine's loopback only,
// never a broadcast nor a datagram to another address: it asks the reader's command port on
// 127.0.0.1 for "SEARCH" and ends as soon as that reader has answered, or after TimeoutMs.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading;

namespace Keyence.AutoID.SDK
{
    public class NicSearchResult
    {
        public string IpAddress { get; set; }
    }

    public class ReaderSearchResult
    {
        public string IpAddress { get; set; } = string.Empty;
        public string ReaderName { get; set; } = string.Empty;
        public string ReaderModel { get; set; } = string.Empty;
    }

    public class ReaderSearcher
    {
        public int TimeoutMs { get; set; } = 5000;
        public NicSearchResult SelectedNicSearchResult { get; set; }
        public bool IsSearching { get; private set; }

        public List<NicSearchResult> ListUpNic()
            => new List<NicSearchResult> { new NicSearchResult { IpAddress = "127.0.0.1" } };

        public bool Start(Action<ReaderSearchResult> callback)
        {
            if (IsSearching || SelectedNicSearchResult == null) return false;
            IsSearching = true;
            var nic = SelectedNicSearchResult;
            new Thread(() =>
            {
                try
                {
                    using (var client = ReaderAccessor.Open(nic.IpAddress, ReaderAccessor.CommandPort, TimeoutMs))
                    {
                        var stream = client.GetStream();
                        stream.ReadTimeout = TimeoutMs;
                        var request = Encoding.ASCII.GetBytes("SEARCH\r");
                        stream.Write(request, 0, request.Length);
                        var reply = new StringBuilder();
                        int b;
                        while ((b = stream.ReadByte()) > 0 && b != '\r') reply.Append((char)b);
                        // OK,SEARCH,<ip address>,<name>,<model>
                        var fields = reply.ToString().Split(',');
                        if (fields.Length >= 5 && fields[0] == "OK")
                            callback(new ReaderSearchResult { IpAddress = fields[2], ReaderName = fields[3], ReaderModel = fields[4] });
                    }
                }
                catch (Exception) { }
                IsSearching = false;
            }) { IsBackground = true }.Start();
            return true;
        }
    }
}
