/*
 * Drives the main window's AmiBroker buttons through the Window helper, then reads back
 * AmiBroker's ticker list or the text folders to see what each button left behind. Connecting is
 * tested against processes named Broker. When no such process runs, or when two run, the result is
 * the "Connection not established" box and a red button. Window.Connect, with exactly one running,
 * turns the button green. Every button that needs AmiBroker refuses with a box while unconnected,
 * so the add, synchronize and delete tests connect first.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Xunit;

namespace RenveTec.Tests
{
    public class AmiBrokerTests
    {
        [Fact]
        public void ConnectNeedsExactlyOneAmiBroker()
        {
            using (Window w = new Window())
            using (Process first = Window.StartBroker())
            {
                // The button is fetched once, so its colour and text are read from the same
                // control across every step below.
                Button btnConnect = w.Control<Button>("btnConnectAmiBroker");
                // The process is killed and waited for before the press, so the handler finds no
                // Broker process at all.
                first.Kill();
                first.WaitForExit();
                // Reply answers the one box the handler shows, and Run fails the test if any
                // queued answer is left unused.
                w.Press("btnConnectAmiBroker", Window.Reply(DialogResult.OK));
                Assert.Equal(new[] { "Connection not established" }, w.Captions);
                Assert.Equal(Color.Red, btnConnect.BackColor);

                // Connect starts and stops its own Broker process around the press, and the button
                // keeps the connected state afterwards.
                w.Connect();
                Assert.Equal("AmiBroker is Connected", btnConnect.Text);
                Assert.Equal(Color.Green, btnConnect.BackColor);

                using (Process one = Window.StartBroker())
                using (Process two = Window.StartBroker())
                {
                    // Both processes are still running during the press and are killed only after
                    // it, so this checks that two are refused just as none are.
                    w.Press("btnConnectAmiBroker", Window.Reply(DialogResult.OK));
                    one.Kill();
                    two.Kill();
                    one.WaitForExit();
                    two.WaitForExit();
                }
                Assert.Equal(new[] { "Connection not established" }, w.Captions);
                Assert.Equal(Color.Red, btnConnect.BackColor);
            }
        }

        [Fact]
        public void AmiBrokerButtonsNeedAConnection()
        {
            using (Window w = new Window())
            {
                // Each button is pressed while unconnected, and each must show exactly one box
                // with this caption.
                foreach (string strButton in new[] { "btnAddABStocks", "btnSyncronize", "btnBackfill1min", "btnBackfill5min", "btnBackfillEOD", "btnDeleteAllData", "btnStart" })
                {
                    w.Press(strButton, Window.Reply(DialogResult.OK));
                    Assert.Equal(new[] { "AmiBroker is NOT Connected" }, w.Captions);
                }
                // None of the refused presses reached AmiBroker, so its ticker list is still
                // empty.
                Assert.Equal("", Window.Tickers());
            }
        }

        [Fact]
        public void AddStocksAddsTheTickedStocksAndTickedIndices()
        {
            using (Window w = new Window())
            {
                w.Connect();
                // A ticker that is not in the stock list stays in AmiBroker when stocks are added.
                Window.AmiBroker.Stocks.Add("INFY.NS");
                w.Press("btnAddABStocks");
                Assert.Equal("INFY.NS NIFTY SENSEX", Window.Tickers());

                // Remove(2) drops the third ticker, SENSEX. The second press then shows that
                // unticking chkSensex keeps SENSEX out and ticking TCS brings it in.
                Window.AmiBroker.Stocks.Remove(2);
                w.Control<CheckBox>("chkSensex").Checked = false;
                w.List.Items[1].Checked = true;
                // The tick is stored on another thread, so the press waits until TCS reads CHECKED
                // = 1.
                Window.WaitFor("SELECT CHECKED FROM SelectedStockList WHERE INDEXNAME = 'TCS'", 1L);
                w.Press("btnAddABStocks");
                Assert.Equal("INFY.NS NIFTY TCS", Window.Tickers());
            }
        }

        [Fact]
        public void SynchronizeLeavesOnlyTheTickedStocksAfterYes()
        {
            using (Window w = new Window())
            {
                w.Connect();
                Window.AmiBroker.Stocks.Add("WIPRO");
                Window.AmiBroker.Stocks.Add("INFY.NS");
                // No leaves both tickers in place. Yes drops WIPRO, which is not ticked, and adds
                // the ticked indices.
                w.Press("btnSyncronize", Window.Reply(DialogResult.No));
                Assert.Equal("INFY.NS WIPRO", Window.Tickers());

                w.Press("btnSyncronize", Window.Reply(DialogResult.Yes));
                Assert.Equal("INFY.NS NIFTY SENSEX", Window.Tickers());
            }
        }

        [Fact]
        public void DeleteAllDataEmptiesAmiBrokerOrTheTextFoldersThenSynchronizes()
        {
            using (Window w = new Window())
            {
                w.Connect();
                Window.AmiBroker.Stocks.Add("WIPRO");
                // INFY gets one quotation, so after the Yes press the test can see that INFY is
                // back but empty and WIPRO is gone.
                Window.AmiBroker.Stocks.Add("INFY").Quotations.Add(DateTime.Today);
                w.Press("btnDeleteAllData", Window.Reply(DialogResult.Yes));
                Assert.Equal("INFY NIFTY SENSEX", Window.Tickers());
                Assert.Equal(0, Window.Quotations("INFY").Count);

                // In text-file mode the button works on the three folders. A file of one bar is
                // written to each folder for INFY.
                w.Control<RadioButton>("rdoTextfile").Checked = true;
                string[] strFiles = { "C:/GarnoNorDF/ONEDAY/INFY.txt", "C:/GarnoNorDF/FIVEDAYS/INFY.txt", "C:/GarnoNorDF/EOD/INFY.txt" };
                foreach (string strFile in strFiles)
                    File.WriteAllText(strFile, "01/01/2026,09:15:00,1,1,1,1,1");
                Window.AmiBroker.Stocks.Add("WIPRO");
                // No keeps the files. The WIPRO added just before shows that the later Yes press
                // still synchronizes AmiBroker.
                w.Press("btnDeleteAllData", Window.Reply(DialogResult.No));
                Assert.True(File.Exists(strFiles[0]));

                w.Press("btnDeleteAllData", Window.Reply(DialogResult.Yes));
                foreach (string strFile in strFiles)
                    Assert.False(File.Exists(strFile));
                Assert.Equal("INFY NIFTY SENSEX", Window.Tickers());
            }
        }
    }
}
