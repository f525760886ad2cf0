// Stands in for the quote service that no longer exists (chartapi, ichart and download.finance.yahoo.com).
// The program reaches it through http_proxy=http://127.0.0.1:<port>, so requests carry the full URL.
// Prices come from a smooth function of time per symbol, so two requests agree; sessions are
// weekdays 9:15-15:30 India time (UTC+5:30). Anything else gets 404.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace QuoteServer
{
    public class Server
    {
        static readonly DateTime Epoch = new DateTime(1970, 1, 1);

        static void Main(string[] args)
        {
            Start(int.Parse(args[0]));
            Console.WriteLine("Quote service stand-in on 127.0.0.1:" + args[0]);
            Thread.Sleep(Timeout.Infinite);
        }

        /// <summary>Serves on background threads until the returned listener is stopped (port 0 picks a free port).</summary>
        public static TcpListener Start(int port)
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Thread accept = new Thread(delegate ()
            {
                try
                {
                    while (true)
                    {
                        TcpClient client = listener.AcceptTcpClient();
                        Thread serve = new Thread(delegate () { Serve(client); });
                        serve.IsBackground = true;
                        serve.Start();
                    }
                }
                catch (Exception) { }   // the listener was stopped
            });
            accept.IsBackground = true;
            accept.Start();
            return listener;
        }

        static void Serve(TcpClient client)
        {
            using (client)
            {
                try
                {
                    NetworkStream stream = client.GetStream();
                    StreamReader reader = new StreamReader(stream, Encoding.ASCII);
                    string[] request = (reader.ReadLine() ?? "").Split(' ');
                    string host = "", line;
                    while (!string.IsNullOrEmpty(line = reader.ReadLine()))
                        if (line.StartsWith("Host:", StringComparison.OrdinalIgnoreCase))
                            host = line.Substring(5).Trim();

                    // Proxy form "http://host/path?query", or origin form "/path?query" with the Host header
                    string target = request.Length > 1 ? request[1] : "/";
                    if (target.StartsWith("http://", StringComparison.OrdinalIgnoreCase))
                    {
                        target = target.Substring(7);
                        int slash = target.IndexOf('/');
                        host = slash < 0 ? target : target.Substring(0, slash);
                        target = slash < 0 ? "/" : target.Substring(slash);
                    }
                    string body;
                    try { body = Answer(host.Split(':')[0].ToLowerInvariant(), target); }
                    catch (Exception) { body = null; }   // malformed query

                    byte[] content = Encoding.UTF8.GetBytes(body ?? "Not Found\n");
                    byte[] head = Encoding.ASCII.GetBytes("HTTP/1.1 " + (body == null ? "404 Not Found" : "200 OK") +
                        "\r\nContent-Type: text/plain\r\nContent-Length: " + content.Length + "\r\nConnection: close\r\n\r\n");
                    stream.Write(head, 0, head.Length);
                    stream.Write(content, 0, content.Length);
                }
                catch (IOException) { }   // the client went away
            }
        }

        static string Answer(string host, string target)
        {
            int mark = target.IndexOf('?');
            string path = mark < 0 ? target : target.Substring(0, mark);
            Dictionary<string, string> query = new Dictionary<string, string>();
            if (mark >= 0)
                foreach (string pair in target.Substring(mark + 1).Split('&'))
                {
                    int eq = pair.IndexOf('=');
                    if (eq > 0)
                        query[pair.Substring(0, eq)] = Uri.UnescapeDataString(pair.Substring(eq + 1));
                }

            if (host == "chartapi.finance.yahoo.com")
            {
                Match m = Regex.Match(path, "^/instrument/1\\.0/([^/]+)/chartdata;type=quote;range=(1d|5d)/csv/?$");
                if (m.Success)
                    return Chart(Uri.UnescapeDataString(m.Groups[1].Value), m.Groups[2].Value == "5d");
            }
            if (host == "ichart.finance.yahoo.com" && path == "/table.csv")
                return Daily(query);
            if (host == "download.finance.yahoo.com" && path == "/d/quotes.csv")
                return Quotes(query);
            return null;
        }

        /// <summary>1-minute bars of the last session or 5-minute bars of the last five, after 15 or 20 header lines.</summary>
        static string Chart(string sym, bool five)
        {
            List<DateTime> days = Sessions(five ? 5 : 1);
            days.Reverse();
            int len = five ? 300 : 60;
            long now = Now();
            string[] names = { "close", "high", "low", "open", "volume" };
            double[] min = { double.MaxValue, double.MaxValue, double.MaxValue, double.MaxValue, double.MaxValue };
            double[] max = new double[5];
            StringBuilder rows = new StringBuilder(), times = new StringBuilder(), labels = new StringBuilder();

            foreach (DateTime day in days)
            {
                long open = Unix(day.AddMinutes(555)), close = Math.Min(Unix(day.AddMinutes(930)), now);
                times.Append((five ? "Timestamp-Range:" : "Timestamp:") + open + "," + close + "\n");
                labels.Append((labels.Length == 0 ? "labels:" : ",") + open);
                for (long t = open; t < close; t += len)
                {
                    double[] bar = Bar(sym, t, Math.Min(t + len, close));
                    rows.Append(t);
                    for (int k = 0; k < 5; k++)
                    {
                        rows.Append("," + Field(k, bar[k]));
                        min[k] = Math.Min(min[k], bar[k]);
                        max[k] = Math.Max(max[k], bar[k]);
                    }
                    rows.Append("\n");
                }
            }

            StringBuilder text = new StringBuilder();
            text.Append("uri:/instrument/1.0/" + sym + "/chartdata;type=quote;range=" + (five ? "5d" : "1d") + "/csv/\n");
            text.Append("ticker:" + sym.ToLowerInvariant() + "\nCompany-Name:" + sym + "\nExchange-Name:NSI\n");
            text.Append("unit:MIN\ntimezone:IST\ngmtoffset:19800\n");
            text.Append("previous_close:" + Num(Price(sym, Unix(days[0].AddMinutes(555)) - 63900)) + "\n");
            text.Append(times);
            if (five)
                text.Append(labels + "\n");
            text.Append("values:Timestamp,close,high,low,open,volume\n");
            for (int k = 0; k < 5; k++)
                text.Append(names[k] + ":" + Field(k, min[k]) + "," + Field(k, max[k]) + "\n");
            return text.Append(rows).ToString();
        }

        /// <summary>Daily rows, newest first, of each weekday from a/b/c to d/e/f (month/day/year), after a header line.</summary>
        static string Daily(Dictionary<string, string> query)
        {
            string sym = query["s"];
            // Reads a and d as months 1 to 12. Yahoo's ichart service took them counted from 0,
            // with 0 for January.
            DateTime from = new DateTime(int.Parse(query["c"]), int.Parse(query["a"]), int.Parse(query["b"]));
            DateTime to = new DateTime(int.Parse(query["f"]), int.Parse(query["d"]), int.Parse(query["e"]));
            DateTime last = Sessions(1)[0];
            if (to > last)
                to = last;

            StringBuilder text = new StringBuilder("Date,Open,High,Low,Close,Volume,Adj Close\n");
            for (DateTime day = to; day >= from; day = day.AddDays(-1))
            {
                if (!Weekday(day))
                    continue;
                double[] bar = Bar(sym, Unix(day.AddMinutes(555)), Math.Min(Unix(day.AddMinutes(930)), Now()));
                // Adj Close repeats Close here. Yahoo's table.csv gave a close adjusted for splits
                // and dividends.
                text.Append(day.ToString("yyyy-MM-dd") + "," + Num(bar[3]) + "," + Num(bar[1]) + "," + Num(bar[2]) + "," +
                            Num(bar[0]) + "," + (long)bar[4] + "," + Num(bar[0]) + "\n");
            }
            return text.ToString();
        }

        /// <summary>f=sl1v: "SYMBOL",last,volume a symbol (volume since today's 9:15); f=d1: today's date.</summary>
        static string Quotes(Dictionary<string, string> query)
        {
            DateTime india = DateTime.UtcNow.AddMinutes(330);
            // Gives one line with today's India date whatever s lists. Yahoo's d1 field gave each
            // listed symbol's last trade date, one line per symbol.
            if (query["f"] == "d1")
                return "\"" + india.ToString("M/d/yyyy", CultureInfo.InvariantCulture) + "\"\n";
            if (query["f"] != "sl1v")
                return null;

            long now = Now(), open = Unix(india.Date.AddMinutes(555));
            if (now < open)
                open -= 86400;
            StringBuilder text = new StringBuilder();
            foreach (string sym in query["s"].Split(','))
                if (sym != "")
                    text.Append("\"" + sym + "\"," + Num(Price(sym, now)) + "," + Rate(sym) * (now - open) + "\n");
            return text.ToString();
        }

        /// <summary>The last n session dates (India), newest first; today counts once 9:15 has passed.</summary>
        static List<DateTime> Sessions(int n)
        {
            DateTime india = DateTime.UtcNow.AddMinutes(330), day = india.Date;
            if (india.TimeOfDay < new TimeSpan(9, 15, 0))
                day = day.AddDays(-1);
            List<DateTime> days = new List<DateTime>();
            for (; days.Count < n; day = day.AddDays(-1))
                if (Weekday(day))
                    days.Add(day);
            return days;
        }

        /// <summary>close, high, low, open, volume between two unix times.</summary>
        static double[] Bar(string sym, long start, long end)
        {
            double open = Price(sym, start), close = Price(sym, end);
            double high = Math.Max(open, close), low = Math.Min(open, close);
            for (int i = 1; i < 4; i++)
            {
                double p = Price(sym, start + (end - start) * i / 4);
                high = Math.Max(high, p);
                low = Math.Min(low, p);
            }
            return new double[] { close, high, low, open, Rate(sym) * (end - start) * (50 + Hash(sym + start) % 100) / 100 };
        }

        static double Price(string sym, long t)
        {
            uint h = Hash(sym);
            double basePrice = 100 + h % 4900;
            return Math.Round(basePrice * (1 + 0.02 * Math.Sin(t / 3000.0 + h % 7) + 0.1 * Math.Sin(t / 1500000.0 + h % 11)), 2);
        }

        static long Rate(string sym)
        {
            return 100 + Hash(sym) % 900;
        }

        // FNV-1a: stable across runs, unlike string.GetHashCode
        static uint Hash(string s)
        {
            uint h = 2166136261;
            foreach (char c in s)
                h = (h ^ c) * 16777619;
            return h;
        }

        static bool Weekday(DateTime day)
        {
            return day.DayOfWeek != DayOfWeek.Saturday && day.DayOfWeek != DayOfWeek.Sunday;
        }

        static long Now()
        {
            return (long)(DateTime.UtcNow - Epoch).TotalSeconds;
        }

        // A date and time of India as unix seconds
        static long Unix(DateTime india)
        {
            return (long)(india - Epoch).TotalSeconds - 19800;
        }

        // Prices with two decimals, the volume (field 4) whole
        static string Field(int k, double d)
        {
            return k < 4 ? Num(d) : ((long)d).ToString();
        }

        static string Num(double d)
        {
            return d.ToString("0.00", CultureInfo.InvariantCulture);
        }
    }
}
