// A stand-in for AmiBroker's OLE automation object "Broker.Application", not the real program.
// It has only the members DataFeederCls uses (and a stock's quotations can be counted and read).
// Under Mono, VB's CreateObject makes the class with this ProgId found in the program's folder.
// One database for the whole process; RefreshAll writes it to AmiBroker.db.txt in the current
// folder, and it is read back from there the first time it is used in a process.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Broker
{
    [ProgId("Broker.Application")]
    public class Application
    {
        internal static readonly object Lock = new object();
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        const string DbFile = "AmiBroker.db.txt", When = "yyyy-MM-dd HH:mm:ss";
        static readonly Stocks All = Load();

        public Stocks Stocks { get { return All; } }

        public void RefreshAll()
        {
            var sb = new StringBuilder();
            lock (Lock)
            {
                foreach (var s in All.List)
                {
                    sb.Append(s.Ticker).Append('\n');
                    foreach (var q in s.Quotations.List)
                        sb.Append(string.Format(Inv, "\t{0:" + When + "},{1:R},{2:R},{3:R},{4:R},{5:R}\n",
                            q.Date, q.Open, q.High, q.Low, q.Close, q.Volume));
                }
                File.WriteAllText(DbFile, sb.ToString());
            }
        }

        // Symbol lines, each followed by its quotations on lines that start with a tab:
        // date time,open,high,low,close,volume. Lines that don't parse are left out.
        static Stocks Load()
        {
            var all = new Stocks();
            if (!File.Exists(DbFile)) return all;
            Stock s = null;
            foreach (var line in File.ReadAllLines(DbFile))
            {
                if (line.Trim().Length == 0) continue;
                if (!char.IsWhiteSpace(line[0])) { s = all.Add(line.Trim()); continue; }
                var f = line.Trim().Split(',');
                try
                {
                    var n = new float[6];
                    for (int i = 1; i < 6; i++) n[i] = float.Parse(f[i], Inv);
                    var q = s.Quotations.Add(DateTime.ParseExact(f[0], When, Inv));
                    q.Open = n[1]; q.High = n[2]; q.Low = n[3]; q.Close = n[4]; q.Volume = n[5];
                }
                catch (Exception) { }
            }
            return all;
        }

        // Reads an ASCII file as the format file describes. Knows $FORMAT (fields Ticker, Date_YMD,
        // Date_MDY, Date_DMY, Time, Open, High, Low, Close, Volume, Skip), $SEPARATOR and $AUTOADD.
        // Without a Ticker field the ticker is the file name less its extension. Returns 0, or 1
        // when a file can't be read. Lines that don't parse are skipped.
        public int Import(int type, string file, string formatFile)
        {
            string[] fmt, rows;
            try { fmt = File.ReadAllLines(formatFile); rows = File.ReadAllLines(file); }
            catch (Exception) { return 1; }
            string[] fields = new string[0];
            char sep = ','; bool autoAdd = false;
            foreach (var l in fmt)
            {
                var p = l.Trim().Split(new[] { ' ', '\t' }, 2);
                var arg = p.Length > 1 ? p[1].Trim() : "";
                switch (p[0].ToUpperInvariant())
                {
                    case "$FORMAT": fields = arg.Replace(" ", "").Split(','); break;
                    case "$SEPARATOR": if (arg.Length > 0) sep = arg[0]; break;
                    case "$AUTOADD": autoAdd = arg == "1"; break;
                }
            }
            var name = Path.GetFileNameWithoutExtension(file.Substring(file.LastIndexOfAny(new[] { '\\', '/' }) + 1));
            lock (Lock)
                foreach (var row in rows)
                {
                    var v = row.Split(sep);
                    if (v.Length < fields.Length) continue;
                    string ticker = name; DateTime date = DateTime.MinValue; TimeSpan time = TimeSpan.Zero;
                    var price = new Dictionary<string, float>();
                    try
                    {
                        for (int i = 0; i < fields.Length; i++)
                        {
                            string f = fields[i].ToUpperInvariant(), x = v[i].Trim();
                            if (f == "TICKER") ticker = x;
                            else if (f == "TIME") time = TimeSpan.Parse(x, Inv);
                            else if (f.StartsWith("DATE_"))
                            {
                                var d = x.Split('/', '-', '.');
                                Func<char, int> part = c => int.Parse(d[f.IndexOf(c, 5) - 5], Inv);
                                date = new DateTime(part('Y'), part('M'), part('D'));
                            }
                            else if (f != "SKIP") price[f] = float.Parse(x, Inv);
                        }
                    }
                    catch (Exception) { continue; }
                    var s = All.Find(ticker) ?? (autoAdd ? All.Add(ticker) : null);
                    if (s == null || date == DateTime.MinValue) continue;
                    var q = s.Quotations.Add(date + time);
                    float n;
                    if (price.TryGetValue("OPEN", out n)) q.Open = n;
                    if (price.TryGetValue("HIGH", out n)) q.High = n;
                    if (price.TryGetValue("LOW", out n)) q.Low = n;
                    if (price.TryGetValue("CLOSE", out n)) q.Close = n;
                    if (price.TryGetValue("VOLUME", out n)) q.Volume = n;
                }
            return 0;
        }
    }

    public class Stocks
    {
        internal readonly List<Stock> List = new List<Stock>();

        public int Count { get { lock (Application.Lock) return List.Count; } }

        public Stock this[int index] { get { lock (Application.Lock) return List[index]; } }

        internal Stock Find(string ticker)
        {
            return List.Find(s => string.Equals(s.Ticker, ticker, StringComparison.OrdinalIgnoreCase));
        }

        // Returns the stock with that ticker, added (in ticker order) if it wasn't there.
        public Stock Add(string ticker)
        {
            lock (Application.Lock)
            {
                var s = Find(ticker);
                if (s != null) return s;
                int i = List.FindIndex(x => string.Compare(x.Ticker, ticker, StringComparison.OrdinalIgnoreCase) > 0);
                List.Insert(i < 0 ? List.Count : i, s = new Stock { Ticker = ticker });
                return s;
            }
        }

        public bool Remove(int index)
        {
            lock (Application.Lock)
            {
                if (index < 0 || index >= List.Count) return false;
                List.RemoveAt(index);
                return true;
            }
        }
    }

    public class Stock
    {
        public string Ticker { get; set; }
        public Quotations Quotations { get; } = new Quotations();
    }

    public class Quotations
    {
        internal readonly List<Quotation> List = new List<Quotation>();

        public int Count { get { lock (Application.Lock) return List.Count; } }

        public Quotation this[int index] { get { lock (Application.Lock) return List[index]; } }

        // The quotation at that date and time (a DateTime or date text), added in date order if new.
        public Quotation Add(object date)
        {
            var d = Convert.ToDateTime(date, CultureInfo.InvariantCulture);
            lock (Application.Lock)
            {
                int i = List.FindIndex(q => q.Date >= d);
                if (i >= 0 && List[i].Date == d) return List[i];
                var n = new Quotation { Date = d };
                List.Insert(i < 0 ? List.Count : i, n);
                return n;
            }
        }
    }

    public class Quotation
    {
        public DateTime Date { get; set; }
        public float Open { get; set; }
        public float High { get; set; }
        public float Low { get; set; }
        public float Close { get; set; }
        public float Volume { get; set; }
    }
}
