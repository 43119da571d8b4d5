using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BarcodePrinter.Repositories;
using BarcodePrinter.Views;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BarcodePrinter.Tests
{
    /// <summary>
    /// Reaches a form's fields and handlers, answers the modal windows a handler opens, and puts the
    /// program's files back as shipped before each test.
    /// </summary>
    public abstract class Ui
    {
        private const BindingFlags Members = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;
        protected static readonly string Source = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../src/BarcodePrinter"));
        protected static readonly string Formats = Path.Combine(Application.StartupPath, "Formats");
        protected const string PrintOut = "/var/tmp/printout";

        /// <summary>
        /// The test host is the process here, so the files the program reads beside its executable go
        /// beside the host; Settings.xml is read beside the program's assembly.
        /// </summary>
        protected Ui()
        {
            File.Copy(Path.Combine(Source, "Settings.xml"), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.xml"), true);
            File.Copy(Path.Combine(Source, "SyncSetting.json"), Path.Combine(Application.StartupPath, "SyncSetting.json"), true);
            if (Directory.Exists(Formats))
                Directory.Delete(Formats, true);
            Directory.CreateDirectory(Formats);
            foreach (string file in Directory.GetFiles(Path.Combine(Source, "Formats")))
                File.Copy(file, Path.Combine(Formats, Path.GetFileName(file)));
            // The test host's base directory has no trailing separator, which the price code path assumes.
            typeof(Helpers.Utilities).GetField("_purchasePriceCodePath", Members).SetValue(null, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Purchase Price Code.xml"));
            UserSettings.Instance = new UserSettings();
            ApiSyncSettings.LoadSyncSettings();
            ProductsController.Products = null;
        }

        protected static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, Members).GetValue(owner);
        }

        protected static object Invoke(object owner, string method, params object[] args)
        {
            return owner.GetType().GetMethod(method, Members).Invoke(owner, args);
        }

        /// <summary>
        /// Runs act. Each modal window that opens meanwhile is recorded (a message box by its text,
        /// another window by its class name), handed to answer after the tick that found it, and
        /// closed if answer left it open.
        /// </summary>
        protected static List<string> Dialogs(Action act, Action<Form> answer = null)
        {
            var seen = new List<string>();
            var handled = new HashSet<Form>();
            var timer = new System.Windows.Forms.Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible && !handled.Contains(f)).ToList())
                {
                    handled.Add(form);
                    FieldInfo text = form.GetType().GetField("msgbox_text", Members);
                    seen.Add(text == null ? form.GetType().Name : (string)text.GetValue(form));
                    form.BeginInvoke(new Action(() =>
                    {
                        answer?.Invoke(form);
                        if (!form.IsDisposed && form.Visible)
                            form.Close();
                    }));
                }
            };
            timer.Start();
            try
            {
                act();
            }
            finally
            {
                timer.Dispose();
            }
            return seen;
        }

        /// <summary>Clicks a window's button by its text, as "Yes" on a message box.</summary>
        protected static void Press(Form form, string button)
        {
            form.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == button).PerformClick();
        }

        /// <summary>Lets the window's queued work run, as the message loop would between a user's actions.</summary>
        protected static void Settle(int milliseconds = 200)
        {
            var until = DateTime.Now.AddMilliseconds(milliseconds);
            while (DateTime.Now < until)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        /// <summary>Starts the main window as Program.Main does, after its checks.</summary>
        protected static MainForm OpenMain()
        {
            var main = new MainForm();
            Assert.True(main.RunCheckers());
            main.Show();
            return main;
        }

        /// <summary>
        /// Runs act and returns the jobs it leaves in the stand-in printer, waiting up to ten seconds
        /// for the expected number.
        /// </summary>
        protected static List<string> PrintedJobs(Action act, int expected)
        {
            Directory.CreateDirectory(PrintOut);
            var before = Directory.GetFiles(PrintOut, "job-*.prn");
            act();
            List<string> jobs = new List<string>();
            for (int i = 0; i < 100 && jobs.Count < expected; i++)
            {
                Thread.Sleep(100);
                jobs = Directory.GetFiles(PrintOut, "job-*.prn").Except(before).ToList();
            }
            Thread.Sleep(300);
            return Directory.GetFiles(PrintOut, "job-*.prn").Except(before)
                .OrderBy(f => int.Parse(Path.GetFileNameWithoutExtension(f).Substring(4))).Select(File.ReadAllText).ToList();
        }
    }
}
