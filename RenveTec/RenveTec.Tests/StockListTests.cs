/*
 * Exercises the stock list: the ListView the window fills from SelectedStockList, the Add Stock
 * dialog that offers rows of StockList, deleting, ticking and adding new stocks. Pick selects a
 * dialog row by its second column, while Symbols reads the third column of the main list. Trial
 * mode refuses a third stock, so tests that add one delete TCS first. Ticks are stored on another
 * thread, so tests check them through WaitFor on the database rather than right after setting
 * them.
 */
using System;
using System.Windows.Forms;
using Xunit;

namespace RenveTec.Tests
{
    public class StockListTests
    {
        private static Action<Form> Pick(string strSymbol)
        {
            return f =>
            {
                // Only the form's top-level controls are searched. Every row is set, so only the
                // matching row stays selected.
                foreach (Control c in f.Controls)
                    if (c is ListView)
                        foreach (ListViewItem item in ((ListView)c).Items)
                            item.Selected = (item.SubItems[1].Text == strSymbol);
            };
        }

        private static string[] Symbols(ListView lv)
        {
            // The main list's third column holds the symbol, while the Add Stock dialog keeps it
            // in the second.
            string[] strSymbols = new string[lv.Items.Count];
            for (int i = 0; i < lv.Items.Count; i++)
                strSymbols[i] = lv.Items[i].SubItems[2].Text;
            return strSymbols;
        }

        [Fact]
        public void TrialListShowsTwoStocks()
        {
            using (Window w = new Window())
            {
                // A third row in the table still leaves only INFY and TCS shown in trial mode.
                Window.Sql("INSERT INTO SelectedStockList VALUES ('Wipro', 'WIPRO', 0)");
                w.Refresh();
                Assert.Equal(new[] { "INFY", "TCS" }, Symbols(w.List));
            }
        }

        [Fact]
        public void AddPicksAStockOfTheMasterListAndIsRefusedPastTwoInTrial()
        {
            using (Window w = new Window())
            {
                Window.Sql("DELETE FROM SelectedStockList WHERE INDEXNAME = 'TCS'");
                w.Refresh();

                // OK with nothing picked is refused and the dialog stays open
                w.Press("btnAddStock", Window.Click("OK"), Window.Reply(DialogResult.OK), Window.Then(Pick("RELIANCE"), Window.Click("OK")));
                Assert.Equal(new[] { "Add Stock", "No stock selected", "Add Stock" }, w.Captions);
                Assert.Equal(new[] { "INFY", "RELIANCE" }, Symbols(w.List));
                // The added stock is stored unticked.
                Assert.Equal(0L, Window.Sql("SELECT CHECKED FROM SelectedStockList WHERE INDEXNAME = 'RELIANCE'"));

                // With two stocks listed again, Add is refused before any dialog opens.
                w.Press("btnAddStock", Window.Reply(DialogResult.OK));
                Assert.Equal(new[] { "CAN'T ADD MORE STOCKS" }, w.Captions);
            }
        }

        [Fact]
        public void AddDialogListsOnlyStocksNotYetListed()
        {
            using (AddDialog dlg = new AddDialog())
            {
                ListView lv = (ListView)Window.Get(dlg, "lvStocks");
                // The dialog fills its list from the database in its constructor, leaving out
                // every stock already in the list.
                Assert.True(lv.Items.Count > 10);
                foreach (ListViewItem item in lv.Items)
                    Assert.DoesNotContain(item.SubItems[1].Text, new[] { "INFY", "TCS" });
            }
        }

        [Fact]
        public void DeleteRemovesTickedStocksAfterAsking()
        {
            using (Window w = new Window())
            {
                // Unticking INFY leaves no stock ticked, so Delete only shows its warning box.
                w.List.Items[0].Checked = false;
                Window.WaitFor("SELECT CHECKED FROM SelectedStockList WHERE INDEXNAME = 'INFY'", 0L);
                w.Press("btnDelStock", Window.Reply(DialogResult.OK));
                Assert.Equal(new[] { "Not a single stock selected" }, w.Captions);

                w.List.Items[1].Checked = true;
                Window.WaitFor("SELECT CHECKED FROM SelectedStockList WHERE INDEXNAME = 'TCS'", 1L);
                // No keeps both rows. Yes then removes TCS, the ticked stock, from the view and
                // from the table.
                w.Press("btnDelStock", Window.Reply(DialogResult.No));
                Assert.Equal(2, w.List.Items.Count);

                w.Press("btnDelStock", Window.Reply(DialogResult.Yes));
                Assert.Equal(new[] { "INFY" }, Symbols(w.List));
                Assert.Equal(1L, Window.Sql("SELECT COUNT(*) FROM SelectedStockList"));
            }
        }

        [Fact]
        public void TickingIsStoredAndSelectAllTicksAll()
        {
            using (Window w = new Window())
            {
                w.List.Items[0].Checked = false;
                Window.WaitFor("SELECT SUM(CHECKED) FROM SelectedStockList", 0L);

                ((CheckBox)Window.Get(w.Form, "chkSelectAll")).Checked = true;
                Window.WaitFor("SELECT SUM(CHECKED) FROM SelectedStockList", 2L);
                Assert.Equal(2, w.List.CheckedItems.Count);
            }
            // A new window reads the ticks back from the table, so INFY is still ticked.
            using (Window w = new Window())
                Assert.True(w.List.Items[0].Checked);
        }

        [Fact]
        public void AddNewStocksIsRefusedInTrialAndItsDialogAddsAStock()
        {
            using (Window w = new Window())
            {
                w.Press("btnAddNewStocks", Window.Reply(DialogResult.OK));
                Assert.Equal(new[] { "CAN'T ADD NEW STOCKS" }, w.Captions);

                // TCS is removed first to leave room for the new stock under the trial limit.
                Window.Sql("DELETE FROM SelectedStockList WHERE INDEXNAME = 'TCS'");
                AddNewStockDlg dlg = new AddNewStockDlg();
                ((TextBox)Window.Get(dlg, "txtStockName")).Text = "Yes Bank";
                // The dialog has a name but no symbol, so the first OK gives "Stock not complete".
                // The symbol is filled in before the second OK.
                w.Run(() => dlg.ShowDialog(), Window.Click("OK"), Window.Reply(DialogResult.OK), Window.Then(f => ((TextBox)Window.Get(f, "txtSymbol")).Text = "YESBANK", Window.Click("OK")));
                Assert.Equal(new[] { "Add New Stock", "Stock not complete", "Add New Stock" }, w.Captions);
                Assert.Equal(DialogResult.OK, dlg.DialogResult);
                w.Refresh();
                Assert.Equal(new[] { "INFY", "YESBANK" }, Symbols(w.List));
            }
        }

        [Fact]
        public void ClosingTheWindowClosesTheConnection()
        {
            // The form keeps _thisConnection open for its lifetime. Opening it again throws, and
            // reflection wraps the InvalidOperationException as the inner exception.
            Window w = new Window();
            object conn = Window.Get(w.Form, "_thisConnection");
            Exception ex = Assert.ThrowsAny<Exception>(() => Window.Call(conn, "Open"));
            Assert.IsType<InvalidOperationException>(ex.InnerException);
            // Disposing the window closes the connection, so Open now succeeds. It is then closed
            // again.
            w.Dispose();
            Window.Call(conn, "Open");
            Window.Call(conn, "Close");
        }
    }
}
