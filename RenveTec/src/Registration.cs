/*
 * A fixed dialog that tells how to register and shows this machine's serial code in a read-only
 * box, where it can be selected and copied. Close ends it with OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace RenveTec
{
    /// <summary>
    /// Tells how to register the full version and shows the serial code of this machine
    /// </summary>
    public class Registration : Form
    {
        private TextBox txtSerialCode = new TextBox();

        public Registration()
        {
            Label lblInfo = new Label();
            lblInfo.Text = "To register the full version, send the serial code below to the Quotara Team\n" +
                           "(www.quotara.example). Once it is in the license file, restart the Data Feeder.";
            lblInfo.SetBounds(12, 12, 420, 45);

            // The code is read once, while the form is built, so any exception from the query
            // comes out of this constructor.
            txtSerialCode.Text = License.GetSerialCode();
            txtSerialCode.ReadOnly = true;
            txtSerialCode.SetBounds(12, 62, 420, 20);

            Button btnClose = new Button();
            btnClose.Text = "Close";
            btnClose.DialogResult = DialogResult.OK;
            btnClose.SetBounds(357, 95, 75, 25);

            this.Controls.AddRange(new Control[] { lblInfo, txtSerialCode, btnClose });
            // Enter clicks Close, which returns OK.
            this.AcceptButton = btnClose;
            this.Text = "REGISTER";
            this.ClientSize = new Size(444, 132);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.StartPosition = FormStartPosition.CenterParent;
        }
    }
}
