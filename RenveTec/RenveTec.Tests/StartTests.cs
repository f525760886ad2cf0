/*
 * Checks what a fresh window shows on start. Without an answer from the license server it opens
 * one box, runs as a trial with the register button shown, and lists the two stocks of the new
 * stock list. The help test puts its own xdg-open first on PATH, so it can record which file the
 * Help button opens.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Xunit;

namespace RenveTec.Tests
{
    public class StartTests
    {
        [Fact]
        public void StartsInTrialModeWithTheStockList()
        {
            using (Window w = new Window())
            {
                Assert.Equal(new[] { "NO RESPONSE FROM LICENSE SERVER" }, w.Captions);
                Assert.EndsWith(": TRIAL VERSION", w.Form.Text);
                Assert.True(((Button)Window.Get(w.Form, "btnRegister")).Visible);
                ListView lv = w.List;
                Assert.Equal(2, lv.Items.Count);
                Assert.Equal("INFY", lv.Items[0].SubItems[2].Text);
                Assert.True(lv.Items[0].Checked);

                // The register dialog is answered by keeping its serial code text and closing it.
                // Captions then holds the dialog's caption first and the code second.
                w.Press("btnRegister", f => { w.Captions.Add(((TextBox)Window.Get(f, "txtSerialCode")).Text); f.Close(); });
                Assert.Equal("REGISTER", w.Captions[0]);
                Assert.Equal(License.GetSerialCode(), w.Captions[1]);
                Assert.NotEqual("", w.Captions[1]);
            }
        }

        [Fact]
        public void HelpOpensTheHelpPageWithTheDesktopsViewer()
        {
            using (Window w = new Window())
            {
                Directory.CreateDirectory("desktop");
                // The script writes its first argument, the path being opened, to opened.txt.
                File.WriteAllText("desktop/xdg-open", "#!/bin/sh\necho \"$1\" > opened.txt\n");
                Process.Start("chmod", "+x desktop/xdg-open").WaitForExit();
                Environment.SetEnvironmentVariable("PATH", Path.GetFullPath("desktop") + ":" + Environment.GetEnvironmentVariable("PATH"));
                // An earlier opened.txt is removed so that the wait only succeeds on this press.
                File.Delete("opened.txt");
                w.Press("btnHelp");
                Window.WaitUntil(() => File.Exists("opened.txt"));
                Assert.EndsWith("/DataFeederHelp.pdf", File.ReadAllText("opened.txt").Trim());
            }
        }
    }
}
