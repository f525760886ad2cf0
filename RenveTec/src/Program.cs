using System;
using System.Windows.Forms;

namespace RenveTec
{
    static class Program
    {
        /// <summary>
        /// The main entry point of the Data Feeder
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.Run(new frmDataFeeder());
        }
    }
}
