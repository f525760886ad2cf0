using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Mono.Data.Sqlite;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace RenveTec.Tests
{
    /// <summary>
    /// Opens the main window as the program does, on a stock list made anew from Stocklist.sql,
    /// calls its handlers and answers the message boxes and dialogs they open.
    /// </summary>
    public class Window : IDisposable
    {
        public frmDataFeeder Form;
        public List<string> Captions = new List<string>();
        private Queue<Action<Form>> _answers = new Queue<Action<Form>>();

        // Whether local time is in market hours (weekdays 9:15-15:30), where the live feed runs
        public static bool MarketHours;

        // The quote service stand-in, reached through http_proxy as the program reaches the real one.
        // Local time is put in market hours by the time zone, where a zone of -12 to +14 hours can.
        static Window()
        {
            int nPort = ((System.Net.IPEndPoint)QuoteServer.Server.Start(0).LocalEndpoint).Port;
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" + nPort);

            for (int nHours = -12; nHours <= 14 && !MarketHours; nHours++)
            {
                DateTime dtLocal = DateTime.UtcNow.AddHours(nHours);
                MarketHours = dtLocal.DayOfWeek != DayOfWeek.Saturday && dtLocal.DayOfWeek != DayOfWeek.Sunday &&
                              dtLocal.TimeOfDay >= TimeSpan.FromHours(10) && dtLocal.TimeOfDay <= TimeSpan.FromHours(14.5);
                if (MarketHours)
                    Environment.SetEnvironmentVariable("TZ", "Etc/GMT" + (nHours > 0 ? "-" : "+") + Math.Abs(nHours));
            }
            TimeZoneInfo.ClearCachedData();
        }

        public Window()
        {
            Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory);
            File.Delete("Stocklist.mdb");
            Sql(File.ReadAllText("Stocklist.sql"));
            new DataFeeder.DataFeederCls().fnDeleteAllStocks();
            foreach (string strFile in Directory.GetFiles("C:/GarnoNorDF", "*.txt", SearchOption.AllDirectories))
                File.Delete(strFile);
            Run(() => Form = new frmDataFeeder(), Reply(DialogResult.OK));
            Form.Show();
        }

        // The AmiBroker stand-in's one database, as DataFeederCls sees it
        public static dynamic AmiBroker
        {
            get { return Activator.CreateInstance(Type.GetType("Broker.Application, AmiBroker")); }
        }

        public static string Tickers()
        {
            string strTickers = "";
            for (int i = 0; i < AmiBroker.Stocks.Count; i++)
                strTickers += " " + AmiBroker.Stocks[i].Ticker;
            return strTickers.Trim();
        }

        public static dynamic Quotations(string strTicker)
        {
            for (int i = 0; i < AmiBroker.Stocks.Count; i++)
                if (AmiBroker.Stocks[i].Ticker == strTicker)
                    return AmiBroker.Stocks[i].Quotations;
            return null;
        }

        // Starts a process named Broker, as a running AmiBroker is named
        public static Process StartBroker()
        {
            if (!File.Exists("Broker"))
                Process.Start("cp", "/bin/sleep Broker").WaitForExit();
            ProcessStartInfo psi = new ProcessStartInfo("./Broker", "60");
            psi.UseShellExecute = false;
            return Process.Start(psi);
        }

        public void Connect()
        {
            using (Process broker = StartBroker())
            {
                Press("btnConnectAmiBroker", Reply(DialogResult.OK));
                broker.Kill();
                broker.WaitForExit();
            }
            Assert.Equal(new[] { "Connection is OK" }, Captions);
        }

        public T Control<T>(string strName)
        {
            return (T)Get(Form, strName);
        }

        // Waits until the condition holds, as the window works on other threads
        public static void WaitUntil(Func<bool> condition)
        {
            for (int i = 0; i < 600 && !condition(); i++)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(50);
            }
            Assert.True(condition());
        }

        public static object Sql(string strSql)
        {
            using (SqliteConnection db = new SqliteConnection("Data Source=Stocklist.mdb"))
            {
                db.Open();
                return new SqliteCommand(strSql, db).ExecuteScalar();
            }
        }

        public static Action<Form> Reply(DialogResult dr)
        {
            return f => f.DialogResult = dr;
        }

        public static Action<Form> Click(string strButton)
        {
            return f =>
            {
                foreach (Control c in f.Controls)
                    if (c is Button && c.Text == strButton)
                        ((Button)c).PerformClick();
            };
        }

        public static Action<Form> Then(Action<Form> first, Action<Form> second)
        {
            return f => { first(f); second(f); };
        }

        public ListView List
        {
            get { return Control<ListView>("lvStocks"); }
        }

        public void Refresh()
        {
            Call(Form, "RefreshListView");
        }

        public static object Call(object o, string strName, params object[] args)
        {
            return o.GetType().GetMethod(strName, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(o, args);
        }

        /// <summary>
        /// Waits until the SQL gives the value, as the window stores some changes on other threads
        /// </summary>
        public static void WaitFor(string strSql, object expected)
        {
            WaitUntil(() => expected.Equals(Sql(strSql)));
        }

        public static object Get(object o, string strName)
        {
            return o.GetType().GetField(strName, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);
        }

        /// <summary>
        /// Runs the action, answering each modal window it opens with the next answer
        /// and keeping the window's caption
        /// </summary>
        public void Run(Action action, params Action<Form>[] answers)
        {
            Captions.Clear();
            _answers = new Queue<Action<Form>>(answers);
            Timer timer = new Timer();
            timer.Interval = 100;
            timer.Tick += delegate
            {
                Form top = null;
                foreach (Form f in Application.OpenForms)
                    if (f.Modal && f.Visible && f.DialogResult == DialogResult.None)
                        top = f;
                if (top == null || _answers.Count == 0)
                    return;
                Captions.Add(top.Text);
                Action<Form> answer = _answers.Dequeue();
                top.BeginInvoke(answer, top);
            };
            timer.Start();
            try
            {
                action();
            }
            finally
            {
                timer.Stop();
            }
            Assert.Empty(_answers);
        }

        public void Press(string strButton, params Action<Form>[] answers)
        {
            Run(() => Control<Button>(strButton).PerformClick(), answers);
        }

        public void Dispose()
        {
            Form.Close();
            Form.Dispose();
        }
    }
}
