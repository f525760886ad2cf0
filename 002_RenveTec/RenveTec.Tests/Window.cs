using System;
using System.Collections.Generic;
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

        // The quote service stand-in, reached through http_proxy as the program reaches the real one
        static Window()
        {
            int nPort = ((System.Net.IPEndPoint)QuoteServer.Server.Start(0).LocalEndpoint).Port;
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" + nPort);
        }

        public Window()
        {
            Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory);
            File.Delete("Stocklist.mdb");
            Sql(File.ReadAllText("Stocklist.sql"));
            Run(() => Form = new frmDataFeeder(), Reply(DialogResult.OK));
            Form.Show();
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
            get { return (ListView)Get(Form, "lvStocks"); }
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
            for (int i = 0; i < 100 && !expected.Equals(Sql(strSql)); i++)
                System.Threading.Thread.Sleep(50);
            Assert.Equal(expected, Sql(strSql));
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

        public void Handler(string strName, object sender, params Action<Form>[] answers)
        {
            Run(() => Call(Form, strName, sender, EventArgs.Empty), answers);
        }

        public void Dispose()
        {
            Form.Close();
            Form.Dispose();
        }
    }
}
