/*
 * Asks for a start and an end day with two date pickers. On OK, when the start is not after the
 * end, it copies both days into the public fields _dtStart and _dtEnd and closes with OK. The
 * caller reads those fields once ShowDialog returns OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace RenveTec
{
    /// <summary>
    /// Asks for the range of days an EOD backfill downloads
    /// </summary>
    public class DateRangeSelector : Form
    {
        /// <summary>
        /// These are set only by a successful OK; after Cancel they keep whatever value they had,
        /// which is DateTime.MinValue unless the caller set them.
        /// </summary>
        public DateTime _dtStart;
        public DateTime _dtEnd;

        private DateTimePicker dtpStart = new DateTimePicker();
        private DateTimePicker dtpEnd = new DateTimePicker();
        private Button btnOK = new Button();

        public DateRangeSelector()
        {
            dtpEnd.Value = DateTime.Today;
            // The default range runs from the same calendar day seven years back up to today.
            dtpStart.Value = DateTime.Today.AddYears(-7);

            Label lblStart = new Label();
            lblStart.Text = "Start Date";
            lblStart.SetBounds(12, 15, 80, 20);
            dtpStart.SetBounds(95, 12, 200, 20);

            Label lblEnd = new Label();
            lblEnd.Text = "End Date";
            lblEnd.SetBounds(12, 45, 80, 20);
            dtpEnd.SetBounds(95, 42, 200, 20);

            btnOK.Text = "OK";
            btnOK.SetBounds(139, 80, 75, 25);
            btnOK.Click += new EventHandler(btnOK_Click);

            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(220, 80, 75, 25);

            this.Controls.AddRange(new Control[] { lblStart, dtpStart, lblEnd, dtpEnd, btnOK, btnCancel });
            this.CancelButton = btnCancel;
            this.Text = "Select the Date Range";
            this.ClientSize = new Size(310, 117);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.StartPosition = FormStartPosition.CenterParent;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Only the days are compared. Equal days pass, giving a one-day range.
            if (dtpStart.Value.Date > dtpEnd.Value.Date)
            {
                MessageBox.Show("The Start Date must not be after the End Date.", "WRONG DATE RANGE", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // .Date drops the time of day the pickers' Value carries, so both fields hold
            // midnight.
            _dtStart = dtpStart.Value.Date;
            _dtEnd = dtpEnd.Value.Date;
            this.DialogResult = DialogResult.OK;
        }
    }
}
