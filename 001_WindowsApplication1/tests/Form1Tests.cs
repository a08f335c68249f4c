using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using Xunit;

namespace WindowsApplication1.Tests
{
    // Run with MONO_IOMAP=all under Xvfb; the key lives in Mono's registry (~/.mono/registry).
    public class Form1Tests
    {
        /// <summary>
        /// Registry subkey under HKCU that Open seeds, Form1 reads on Load, and the click tests
        /// expect to be gone or missing afterward.
        /// </summary>
        private const string Key = @"Software\SYSANOR15";

        // Form1 writes beside Application.ExecutablePath (under the console runner: the runner's folder);
        // nothing in the code creates Setei, so the test does.
        private static readonly string Setei = Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Setei")).FullName;

        private static Form1 Open(string userId)
        {
            // A null userId skips seeding, so Load runs against whatever key state exists.
            if (userId is not null)
            {
                // CreateSubKey opens the key or creates it, and disposing it before Form1 is built
                // writes the value first.
                using (var k = Registry.CurrentUser.CreateSubKey(Key))
                {
                    k.SetValue("USER_ID", userId);
                }
            }

            var f = new Form1();
            f.Show(); // Load runs here
            return f;
        }

        private static string Code()
        {
            // Ten characters: hour, fixed digits, day; at 09h on the 17th this gives "09" +
            // "260219" + "17" = "0926021917".
            return DateTime.Now.ToString("HH") + "260219" + DateTime.Now.ToString("dd");
        }

        // Clicks Button1 and closes every MessageBox it shows; returns how many it showed.
        private static int Click(Form1 f)
        {
            int shown = 0;
            // A Forms timer ticks on the UI thread inside the modal loop of each box, so it can
            // close boxes while PerformClick is still blocked.
            var t = new Timer { Interval = 50 };
            t.Tick += (s, e) =>
            {
                // ToArray snapshots the forms, because closing one changes OpenForms during the
                // loop.
                foreach (var box in Application.OpenForms.Cast<Form>().ToArray())
                {
                    if (!(box is Form1))
                    {
                        shown++;
                        box.Close();
                    }
                }
            };
            t.Start();
            try
            {
                f.Button1.PerformClick();
            }
            finally
            {
                // Disposing in finally stops the timer even if the click throws, so later tests
                // see no stray ticks.
                t.Dispose();
            }

            return shown;
        }

        [Fact]
        public void Title_EndsWithHourDayAndUserId()
        {
            using (var f = Open("4321"))
            {
                // At 09h on the 17th with user 4321, the title must end in " 0917 4321".
                Assert.EndsWith(" " + DateTime.Now.ToString("HHdd") + " 4321", f.Text);
            }
        }

        [Fact]
        public void PassCode_EnablesButton()
        {
            using (var f = Open("1"))
            {
                f.TextBox1.Text = Code();
                Assert.True(f.Button1.Enabled);
            }
        }

        [Fact]
        public void PassCode_WrongLeavesButtonDisabled()
        {
            using (var f = Open("1"))
            {
                f.TextBox1.Text = "0000000000";
                Assert.False(f.Button1.Enabled);
            }
        }

        [Fact]
        public void Click_DeletesKeyAndWritesSetei0()
        {
            // Removing the old file first means the later read only passes if this click wrote it.
            File.Delete(Path.Combine(Setei, "Setei0.txt"));
            using (var f = Open("1"))
            {
                f.TextBox1.Text = Code();
                Assert.Equal(0, Click(f));
            }

            // OpenSubKey returns null when the key is absent.
            Assert.Null(Registry.CurrentUser.OpenSubKey(Key));
            var sjis = Encoding.GetEncoding("Shift-JIS");
            // Bytes are compared exactly, so both the encoding and the trailing newline matter.
            Assert.Equal(sjis.GetBytes("SETUP=0" + Environment.NewLine), File.ReadAllBytes(Path.Combine(Setei, "Setei0.txt")));
            Assert.False(File.Exists(Path.Combine(Setei, "Setei.txt")));
        }

        [Fact]
        public void Click_WithoutKey_ShowsMessageAndWritesNoSetei0()
        {
            File.Delete(Path.Combine(Setei, "Setei0.txt"));
            using (var f = Open(null))
            {
                // The false argument means no exception if the key is already gone.
                Registry.CurrentUser.DeleteSubKeyTree(Key, false); // Load created it
                f.TextBox1.Text = Code();
                Assert.Equal(1, Click(f));
            }

            Assert.False(File.Exists(Path.Combine(Setei, "Setei0.txt")));
            Assert.False(File.Exists(Path.Combine(Setei, "Setei.txt")));
        }
    }
}
