using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace RenveTec
{
    /// <summary>
    /// Splash screen shown while the main window initialises
    /// </summary>
    public class Splash : Form
    {
        public Splash()
        {
            Label lblName = new Label();
            lblName.Text = "Quotara DATA FEEDER\nfor AmiBroker\n\nLoading ...";
            lblName.Font = new Font("Arial", 14F, FontStyle.Bold);
            lblName.TextAlign = ContentAlignment.MiddleCenter;
            lblName.Dock = DockStyle.Fill;

            this.Controls.Add(lblName);
            this.BackColor = Color.LightCyan;
            this.FormBorderStyle = FormBorderStyle.None;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(360, 180);
            this.ShowInTaskbar = false;
        }

        // The main window aborts the splash thread when it is done. The whole message loop runs in a
        // finally block, where an abort waits, and the splash closes itself once the abort is
        // requested: so the thread never stops halfway through a call to the window system, which
        // under Mono loses window events that the main window waits for. The loop is neither modal
        // nor Application.Run: Mono keeps one stack of modal windows for all threads, which a modal
        // splash closing beside the main window's first message box breaks, and Application.Run on
        // this thread was seen to leave the main window's thread spinning with no window shown.
        public new DialogResult ShowDialog()
        {
            try { }
            finally
            {
                Show();
                while (Visible && (Thread.CurrentThread.ThreadState & ThreadState.AbortRequested) == 0)
                {
                    Application.DoEvents();
                    Thread.Sleep(50);
                }
                Close();
            }
            return DialogResult;
        }
    }
}
