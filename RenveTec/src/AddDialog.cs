/*
 * Shows the Add Stock dialog and adds the picked stock to the stock list. The constructor lays out
 * a list with OK and Cancel, then fills it with the StockList rows whose INDEXNAME is not yet in
 * SelectedStockList, ordered by company name. OK with a row selected inserts it unticked through
 * AddToStockList and closes the dialog with OK. OK with nothing selected shows an error box and
 * leaves the dialog open. Cancel closes the dialog through its DialogResult and also answers the
 * Escape key.
 */
using System;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace RenveTec
{
    /// <summary>
    /// Lists the stocks of the master stock table that are not yet in the stock list,
    /// and adds the picked one to the stock list
    /// </summary>
    public class AddDialog : Form
    {
        //the connection string of the stock list database, the one the main window uses
        public const string ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=Stocklist.mdb";

        /// <summary>
        /// Column 0 holds the company name and column 1 the symbol, which btnOK_Click reads back in
        /// that order.
        /// </summary>
        private ListView lvStocks = new ListView();

        public AddDialog()
        {
            lvStocks.View = View.Details;
            lvStocks.FullRowSelect = true;
            // With single selection, SelectedItems[0] is the only pick.
            lvStocks.MultiSelect = false;
            lvStocks.Columns.Add("Stock Name", 230);
            lvStocks.Columns.Add("Name in AmiBroker", 120);
            lvStocks.SetBounds(12, 12, 380, 300);

            Button btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.SetBounds(236, 322, 75, 25);
            btnOK.Click += new EventHandler(btnOK_Click);

            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            // A button with a DialogResult closes the modal dialog without a Click handler.
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(317, 322, 75, 25);

            this.Controls.AddRange(new Control[] { lvStocks, btnOK, btnCancel });
            this.CancelButton = btnCancel;
            this.Text = "Add Stock";
            this.ClientSize = new Size(404, 359);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.StartPosition = FormStartPosition.CenterParent;

            OleDbConnection thisConnection = new OleDbConnection(ConnectionString);
            thisConnection.Open();
            OleDbCommand cmdRetrieve = thisConnection.CreateCommand();
            // The subquery leaves out stocks already in the list, so no stock can be added twice
            // through this dialog.
            cmdRetrieve.CommandText = "SELECT COMPNAME, INDEXNAME FROM StockList WHERE INDEXNAME NOT IN " +
                                      "(SELECT INDEXNAME FROM SelectedStockList) ORDER BY COMPNAME";
            OleDbDataReader stkReader = cmdRetrieve.ExecuteReader();
            while (stkReader.Read())
            {
                lvStocks.Items.Add(new ListViewItem(new string[] { stkReader["COMPNAME"].ToString(), stkReader["INDEXNAME"].ToString() }));
            }
            stkReader.Close();
            thisConnection.Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Returning before DialogResult is set keeps the dialog open for another try.
            if (lvStocks.SelectedItems.Count == 0)
            {
                MessageBox.Show("Please select a stock to add.", "No stock selected", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            ListViewItem item = lvStocks.SelectedItems[0];
            AddToStockList(item.SubItems[0].Text, item.SubItems[1].Text);

            // Setting DialogResult closes the modal dialog, and only after the insert has run.
            this.DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Inserts a stock, unticked, into the stock list (table SelectedStockList)
        /// </summary>
        public static void AddToStockList(string strStockName, string strSymbol)
        {
            OleDbConnection thisConnection = new OleDbConnection(ConnectionString);
            thisConnection.Open();
            OleDbCommand cmd = thisConnection.CreateCommand();
            // OLE DB binds "?" placeholders by position, so the order of the AddWithValue calls
            // matters and their names do not. CHECKED 0 makes the stock start unticked.
            cmd.CommandText = "INSERT INTO SelectedStockList (COMPNAME, INDEXNAME, CHECKED) VALUES (?, ?, 0)";
            cmd.Parameters.AddWithValue("@COMPNAME", strStockName);
            cmd.Parameters.AddWithValue("@INDEXNAME", strSymbol);
            cmd.ExecuteNonQuery();
            thisConnection.Close();
        }
    }
}
