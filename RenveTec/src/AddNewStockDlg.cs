/*
 * Collects a stock's name and its name in AmiBroker, checks that neither is blank, and hands both
 * to AddDialog.AddToStockList before closing with OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace RenveTec
{
    /// <summary>
    /// Adds to the stock list a stock that the master stock table lacks
    /// </summary>
    public class AddNewStockDlg : Form
    {
        private TextBox txtStockName = new TextBox();
        private TextBox txtSymbol = new TextBox();

        public AddNewStockDlg()
        {
            Label lblStockName = new Label();
            lblStockName.Text = "Stock Name";
            lblStockName.SetBounds(12, 15, 110, 20);
            txtStockName.SetBounds(125, 12, 200, 20);

            Label lblSymbol = new Label();
            lblSymbol.Text = "Name in AmiBroker";
            lblSymbol.SetBounds(12, 45, 110, 20);
            txtSymbol.SetBounds(125, 42, 200, 20);

            Button btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.SetBounds(169, 80, 75, 25);
            // OK gets no DialogResult, unlike Cancel, so clicking it doesn't close the form by
            // itself; btnOK_Click decides, and the dialog stays open when a field is blank.
            btnOK.Click += new EventHandler(btnOK_Click);

            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(250, 80, 75, 25);

            this.Controls.AddRange(new Control[] { lblStockName, txtStockName, lblSymbol, txtSymbol, btnOK, btnCancel });
            // Esc now clicks Cancel, which closes the dialog with DialogResult.Cancel.
            this.CancelButton = btnCancel;
            this.Text = "Add New Stock";
            this.ClientSize = new Size(340, 117);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.StartPosition = FormStartPosition.CenterParent;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Trimming makes a field of only spaces count as empty, and "  INFY " is passed on as
            // "INFY".
            string strStockName = txtStockName.Text.Trim();
            string strSymbol = txtSymbol.Text.Trim();
            if ((strStockName == "") || (strSymbol == ""))
            {
                MessageBox.Show("Please enter both the Stock Name and its Name in AmiBroker (such as INFY).", "Stock not complete", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            AddDialog.AddToStockList(strStockName, strSymbol);

            // On a form shown with ShowDialog, setting DialogResult closes it, so the caller sees
            // OK only after AddToStockList has returned.
            this.DialogResult = DialogResult.OK;
        }
    }
}
