/*
 * Checks the backfill and live-feed buttons against the quote service reached through Window's
 * proxy. The bars that land in AmiBroker or in the text folders are compared with the rows the
 * same URL gives a plain WebClient. ServiceRows takes away the header lines the code is expected
 * to skip, so the expected counts follow whatever the service answers. Backfills finish on other
 * threads, so WaitForBackfill polls before anything is read. The EOD and BackFill tests also call
 * BackfillData directly, which reaches the download past the trial refusal. The live-feed test
 * takes a different branch depending on Window.MarketHours.
 */
using System;
using System.IO;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace RenveTec.Tests
{
    public class QuoteTests
    {
        /// <summary>
        /// {0} is the symbol as it goes into the URL, and {1} is the range, such as "1d" or "5d".
        /// </summary>
        const string ChartUrl = "http://chartapi.finance.yahoo.com/instrument/1.0/{0}/chartdata;type=quote;range={1}/csv/";
        /// <summary>
        /// {1} is the start date and {2} the end date, each split into month, day and year parts.
        /// </summary>
        const string EodUrl = "http://ichart.finance.yahoo.com/table.csv?s={0}&a={1:MM}&b={1:dd}&c={1:yyyy}&d={2:MM}&e={2:dd}&f={2:yyyy}";

        // The rows the quote service stand-in answers, less the header the window skips
        private static int ServiceRows(string strUrl, int nHeaderLines)
        {
            // Trim removes the trailing newline so it is not counted as a row. For example, 25
            // lines less 20 header lines expects 5 bars.
            string[] strLines = new WebClient().DownloadString(strUrl).Trim().Split('\n');
            return strLines.Length - nHeaderLines;
        }

        private static void WaitForBackfill(Window w, string strButton)
        {
            // Two things must hold: the form's IsBackfillComplete flag and the pressed button
            // being enabled again. WaitUntil gives up after about 600 polls of 50 ms.
            Window.WaitUntil(() => (bool)Window.Call(w.Form, "IsBackfillComplete") && w.Control<Button>(strButton).Enabled);
        }

        [Fact]
        public void BackfillFeedsTheBarsIntoAmiBroker()
        {
            using (Window w = new Window())
            {
                w.Connect();
                w.Press("btnBackfill5min");
                WaitForBackfill(w, "btnBackfill5min");
                Assert.Equal("INFY NIFTY SENSEX", Window.Tickers());
                // Five-day chart answers are counted with 20 lines skipped, for the index and for
                // the stock alike.
                Assert.Equal(ServiceRows(string.Format(ChartUrl, "%5ENSEI", "5d"), 20), Window.Quotations("NIFTY").Count);
                Assert.Equal(ServiceRows(string.Format(ChartUrl, "INFY.NS", "5d"), 20), Window.Quotations("INFY").Count);
            }
        }

        [Fact]
        public void BackfillAsTextFileWritesOneFilePerStock()
        {
            using (Window w = new Window())
            {
                // With SENSEX unticked no SENSEX file may appear. Text mode needs no connection
                // and writes nothing to AmiBroker, as the check at the end shows.
                w.Control<CheckBox>("chkSensex").Checked = false;
                w.Control<RadioButton>("rdoTextfile").Checked = true;
                Assert.Equal("Last 1 Day Data", w.Control<Button>("btnBackfill1min").Text);
                w.Press("btnBackfill1min");
                WaitForBackfill(w, "btnBackfill1min");

                string[] strRows = File.ReadAllLines("C:/GarnoNorDF/ONEDAY/INFY.txt");
                // One-day answers are counted with 15 lines skipped.
                Assert.Equal(ServiceRows(string.Format(ChartUrl, "INFY.NS", "1d"), 15), strRows.Length);
                // A row is date, time, four prices and a whole-number volume.
                Assert.Matches(@"^\d\d/\d\d/\d{4},\d\d:\d\d:\d\d,[\d.]+,[\d.]+,[\d.]+,[\d.]+,\d+$", strRows[0]);
                Assert.True(File.Exists("C:/GarnoNorDF/ONEDAY/NIFTY.txt"));
                Assert.False(File.Exists("C:/GarnoNorDF/ONEDAY/SENSEX.txt"));
                Assert.Equal("", Window.Tickers());
            }
        }

        [Fact]
        public void EodAsksTheRangeIsRefusedInTrialAndDownloadsItBehindThatCheck()
        {
            using (Window w = new Window())
            {
                w.Connect();
                // A first 1-minute backfill gives NIFTY bars, so the test can show that the
                // refused EOD backfill adds none.
                w.Press("btnBackfill1min");
                WaitForBackfill(w, "btnBackfill1min");
                int nBars = Window.Quotations("NIFTY").Count;
                DateTime dtStart = DateTime.Today.AddDays(-20);
                // The answers are used in order. First the start is set to tomorrow and OK is
                // clicked, which gives the wrong-range box. Then the start is set 20 days back and
                // OK is clicked again, which gives the trial refusal box.
                w.Press("btnBackfillEOD",
                    Window.Then(f => ((DateTimePicker)Window.Get(f, "dtpStart")).Value = DateTime.Today.AddDays(1), Window.Click("OK")),
                    Window.Reply(DialogResult.OK),
                    Window.Then(f => ((DateTimePicker)Window.Get(f, "dtpStart")).Value = dtStart, Window.Click("OK")),
                    Window.Reply(DialogResult.OK));
                Assert.Equal(new[] { "Select the Date Range", "WRONG DATE RANGE", "Select the Date Range", "BACKFILL WITH EOD DATA NOT AVAILABLE" }, w.Captions);
                Assert.Equal(nBars, Window.Quotations("NIFTY").Count);

                // The refused backfill leaves the earlier one's count complete, so the other buttons still answer
                w.Press("btnAddStock", Window.Reply(DialogResult.OK));
                Assert.Equal(new[] { "CAN'T ADD MORE STOCKS" }, w.Captions);

                // AmiBroker is emptied, then BackfillData is called directly with EOD and no dates
                // in data. The expected count still uses dtStart, the start picked in the second
                // dialog.
                new DataFeeder.DataFeederCls().fnDeleteAllStocks();

                ThreadBackfillData data = new ThreadBackfillData();
                data.strStockName = "NIFTY";
                data.strIndexName = "^NSEI";
                data.bfDataType = BackfillDataType.EOD;
                Window.Call(w.Form, "BackfillData", data);
                dynamic quotations = Window.Quotations("NIFTY");
                Assert.Equal(ServiceRows(string.Format(EodUrl, "%5ENSEI", dtStart, DateTime.Today), 1), quotations.Count);
                // The first bar falls on the first weekday on or after dtStart, at 16:00. For
                // example, a Saturday start adds 2 days and gives Monday 16:00.
                Assert.Equal(dtStart.AddDays(dtStart.DayOfWeek == DayOfWeek.Saturday ? 2 : dtStart.DayOfWeek == DayOfWeek.Sunday ? 1 : 0).AddHours(16), quotations[0].Date);
            }
        }

        [Fact]
        public void StartFeedsLiveDataAtEachRefreshUntilStop()
        {
            System.Timers.Timer timer;
            using (Window w = new Window())
            {
                w.Connect();
                // The file is deleted so that any lines read later come only from this run.
                File.Delete("C:/GarnoNorDF/AmiBrokerDB/LiveData.txt");
                w.Control<ComboBox>("cmbRefreshRate").SelectedIndex = 0;
                // Index 0 of the refresh list sets the timer to 5000 ms. The timer is read from
                // the form's static _timer field by reflection.
                timer = (System.Timers.Timer)typeof(frmDataFeeder).GetField("_timer", System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic).GetValue(null);
                Assert.Equal(5000, timer.Interval);

                // Outside market hours Start shows one "IT IS NOT A MARKET TIME" box, answered
                // with OK. Inside market hours no box opens, so no answers are queued.
                w.Press("btnStart", Window.MarketHours ? new Action<Form>[0] : new[] { Window.Reply(DialogResult.OK) });
                Assert.True(timer.Enabled);
                Assert.False(w.Control<Button>("btnStart").Enabled);
                if (Window.MarketHours)
                {
                    // Each refresh after the first adds one live quotation a symbol, the third one too
                    Window.WaitUntil(() => Window.Quotations("INFY") != null && Window.Quotations("INFY").Count >= 2 &&
                                           Window.Quotations("NIFTY") != null && Window.Quotations("NIFTY").Count >= 2);
                    string[] strLines = File.ReadAllLines("C:/GarnoNorDF/AmiBrokerDB/LiveData.txt");
                    // Each symbol has one line, NIFTY first and then INFY, and the symbol is the
                    // first comma-separated field.
                    Assert.Equal(new[] { "NIFTY", "INFY" }, Array.ConvertAll(strLines, strLine => strLine.Split(',')[0]));
                }
                else
                {
                    Assert.Equal(new[] { "IT IS NOT A MARKET TIME" }, w.Captions);
                    // Waiting past one 5-second interval shows that the enabled timer puts nothing
                    // into AmiBroker outside market hours.
                    Thread.Sleep(6000);
                    Assert.Equal("", Window.Tickers());
                }

                // Stop disables the timer and enables Start again.
                w.Press("btnStop");
                Assert.False(timer.Enabled);
                Assert.True(w.Control<Button>("btnStart").Enabled);
            }

            // As a text file the feed needs no AmiBroker, to start or to stop
            using (Window w = new Window())
            {
                w.Control<RadioButton>("rdoTextfile").Checked = true;
                // The static timer taken from the first window is the one checked again here.
                w.Press("btnStart", Window.MarketHours ? new Action<Form>[0] : new[] { Window.Reply(DialogResult.OK) });
                w.Press("btnStop");
                Assert.False(timer.Enabled);
                Assert.True(w.Control<Button>("btnStart").Enabled);
            }
        }

        [Fact]
        public void BackFillDownloadsEachStockAndSetsTheEventAfterTheLast()
        {
            using (new Window())
            {
                ManualResetEvent done = new ManualResetEvent(false);
                // With a count of 2, done is expected to be set once both queued downloads have
                // run, within 30 s.
                BackFill backFill = new BackFill(done, 2, false);
                ThreadBackfillData data = new ThreadBackfillData();
                data.bfDataType = BackfillDataType.FIVEMIN;
                data.strStockName = "NIFTY";
                data.strIndexName = "^NSEI";
                ThreadPool.QueueUserWorkItem(backFill.BackfillData, data);
                data.strStockName = "TCS";
                data.strIndexName = "TCS.NS";
                ThreadPool.QueueUserWorkItem(backFill.BackfillData, data);
                Assert.True(done.WaitOne(30000));
                // BackFill skips 22 lines of the answer, the header and two bars
                Assert.Equal(ServiceRows(string.Format(ChartUrl, "%5ENSEI", "5d"), 22), File.ReadAllLines("C:/GarnoNorDF/FIVEDAYS/NIFTY.txt").Length);
                Assert.Equal(ServiceRows(string.Format(ChartUrl, "TCS.NS", "5d"), 22), File.ReadAllLines("C:/GarnoNorDF/FIVEDAYS/TCS.txt").Length);

                // This run has a count of 1 and returns synchronously, so WaitOne(0) checks that
                // done is already set. With true the EOD bars are looked for in AmiBroker under
                // TCS.
                done.Reset();
                data.bfDataType = BackfillDataType.EOD;
                data.startDate = DateTime.Today.AddDays(-14);
                data.endDate = DateTime.Today;
                new BackFill(done, 1, true).BackfillData(data);
                Assert.True(done.WaitOne(0));
                Assert.Equal(ServiceRows(string.Format(EodUrl, "TCS.NS", data.startDate, data.endDate), 1), Window.Quotations("TCS").Count);
            }
        }
    }
}
