/*
 * Runs the private Main entry point by reflection on an STA thread, with an empty temporary folder
 * as the working directory. A Windows Forms timer on that thread closes the first open form and
 * records that one appeared. The test passes only if Main returns within 30 seconds after a form
 * was shown.
 */
using System;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

public class ProgramTests
{
    [Fact]
    public void MainShowsMessageAndReturnsWhenGameIsMissing()
    {
        string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        Directory.CreateDirectory(folder);
        Environment.CurrentDirectory = folder;
        bool shown = false;
        Thread run = new Thread(() =>
        {
            // This timer ticks only while a message loop runs on this thread, such as a modal
            // dialog's loop.
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 200 };
            timer.Tick += (sender, e) =>
            {
                if (Application.OpenForms.Count > 0)
                {
                    shown = true;
                    Application.OpenForms[0].Close();
                }
            };
            timer.Start();
            Type.GetType("FixPermissions.Program, FixPermissions").GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { new string[0] });
        });
        // As a background thread, a hung Main cannot keep the test process alive.
        run.IsBackground = true;
        run.SetApartmentState(ApartmentState.STA);
        run.Start();
        // Join returns false after 30000 ms if Main never returns.
        Assert.True(run.Join(30000), "Main did not return after its message");
        Assert.True(shown);
    }
}
