/*
 * Gives every test one shared application domain, rooted at the test assembly's folder and using
 * the configurator's config file. Each test body runs there on a new STA thread, with a WinForms
 * timer answering message boxes. Ui.Run sends a serializable Runner into that domain, so Messages
 * and Answer are the domain's own static copies. Tests run one at a time, as the assembly
 * attribute sets, because they share that domain, its statics and the processes started inside it.
 * StandIns ends those processes once the collection is done.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace UpdateConfig.Tests
{
    /// <summary>
    /// Runs test code on an STA thread in an application domain set up as the configurator's own (its
    /// folder, with a trailing separator, and its config file), answering every message box it opens.
    /// </summary>
    public static class Ui
    {
        private const string DomainName = "Configurator";
        /// <summary>
        /// Created on the first Run and kept afterwards, so statics such as SqlStandIn's process
        /// survive from test to test.
        /// </summary>
        private static AppDomain domain;

        /// <summary>
        /// AnswerMessageBoxes fills this with each box's text, and it is cleared at the start of
        /// every Run.
        /// </summary>
        public static readonly List<string> Messages = new List<string>();
        /// <summary>
        /// Reset to Yes on every Run, and a test may change it before a box appears.
        /// </summary>
        public static DialogResult Answer = DialogResult.Yes;

        public static string Folder { get { return AppDomain.CurrentDomain.BaseDirectory; } }

        /// <summary>Ends the stand-in processes that the tests started, in the domain that holds them.</summary>
        public static void EndStandIns()
        {
            // There is nothing to end if no test ever created the domain.
            if (domain != null)
                domain.DoCallBack(EndStandInsInDomain);
        }

        private static void EndStandInsInDomain()
        {
            SqlStandIn.Stop();
            Configurator.StopService();
        }

        public static void Run(Action action)
        {
            if (domain == null)
            {
                // The CodeBase URI is turned into a local path with a trailing separator, so file
                // names can be joined by plain concatenation, as Folder's users do.
                string folder = Path.GetDirectoryName(new Uri(typeof(Ui).Assembly.CodeBase).LocalPath) + Path.DirectorySeparatorChar;
                domain = AppDomain.CreateDomain(DomainName, null, new AppDomainSetup
                {
                    ApplicationBase = folder,
                    ConfigurationFile = folder + "FENROTOR Process Monitor Service Configurator.exe.config",
                });
            }
            // Runner is Serializable, so DoCallBack carries it and its Action into the domain,
            // where Go runs.
            domain.DoCallBack(new Runner { Action = action }.Go);
        }

        [Serializable]
        private class Runner
        {
            public Action Action;

            public void Go()
            {
                // Looks for a requested assembly as an .exe of that name in the folder and returns
                // null when there is none.
                AppDomain.CurrentDomain.AssemblyResolve += (sender, args) =>
                {
                    string exe = Folder + new AssemblyName(args.Name).Name + ".exe";
                    return File.Exists(exe) ? Assembly.LoadFrom(exe) : null;
                };
                string error = null;
                Thread thread = new Thread(() =>
                {
                    // A WinForms timer ticks only while its thread pumps messages, which a modal
                    // message box does, so boxes are answered from inside their own loop.
                    var answerer = new System.Windows.Forms.Timer { Interval = 50 };
                    answerer.Tick += delegate { AnswerMessageBoxes(); };
                    answerer.Start();
                    Messages.Clear();
                    Answer = DialogResult.Yes;
                    // The exception is kept as text because it cannot be thrown across the thread.
                    // Go rethrows it after Join.
                    try { Action(); }
                    catch (Exception e) { error = e.ToString(); }
                    finally
                    {
                        answerer.Dispose();
                        // A copy of the open forms is iterated because disposing a form changes
                        // Application.OpenForms.
                        foreach (Form form in OpenForms())
                            form.Dispose();
                    }
                });
                thread.SetApartmentState(ApartmentState.STA);
                thread.Start();
                // A hung UI thread fails the test after 120 seconds instead of blocking the run.
                if (!thread.Join(TimeSpan.FromSeconds(120)))
                    throw new TimeoutException("The UI thread did not finish.");
                if (error != null)
                    throw new Exception(error);
            }
        }

        private static List<Form> OpenForms()
        {
            List<Form> forms = new List<Form>();
            foreach (Form form in Application.OpenForms)
                forms.Add(form);
            return forms;
        }

        private static void AnswerMessageBoxes()
        {
            foreach (Form form in OpenForms())
            {
                if (form.GetType().Name != "MessageBoxForm")
                    continue;
                // Reads the message box form's private msgbox_text field by reflection.
                FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
                Messages.Add((string)text.GetValue(form));
                // Setting DialogResult closes the modal box with the current Answer.
                form.DialogResult = Answer;
            }
        }

        /// <summary>Lets the form handle its messages for a while.</summary>
        public static void Pump(int milliseconds = 200)
        {
            // Calls DoEvents with 10 ms sleeps until the time runs out, so timers and posted
            // messages get handled. The default is 200 ms.
            DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
            while (DateTime.Now < end)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        public static T Find<T>(Control root, string name) where T : Control
        {
            // Searches all descendants and returns the first match. If no control has the name,
            // indexing the empty result throws IndexOutOfRangeException.
            return (T)root.Controls.Find(name, true)[0];
        }
    }

    /// <summary>Every test class shares it; when the run is over, it ends the stand-ins that the tests started.</summary>
    [CollectionDefinition(Name)]
    public class StandIns : ICollectionFixture<StandIns>, IDisposable
    {
        /// <summary>
        /// Test classes join the collection by this name, so xUnit makes one StandIns for all of
        /// them and disposes it at the end.
        /// </summary>
        public const string Name = "Stand-ins";

        public void Dispose()
        {
            Ui.EndStandIns();
        }
    }
}
