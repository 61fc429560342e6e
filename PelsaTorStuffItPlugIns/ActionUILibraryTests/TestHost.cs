using System;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;
using OfficeStandIn;

namespace ActionUILibraryTests
{
    /// <summary>
    /// What the tests share: one Word stand-in for the process (the library keeps the first
    /// application object it is given), the install path pointing at the built command-line tool,
    /// and a driver for the modal windows that the library opens.
    /// </summary>
    internal static class TestHost
    {
        public static OfficeApplication Word = new OfficeApplication("Word");

        static TestHost()
        {
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(@"Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options"))
            {
                key.SetValue("Install Path", AppDomain.CurrentDomain.BaseDirectory);
            }
        }

        /// <summary>
        /// A Word stand-in with no documents, which the library's Word wrapper takes up afresh.
        /// </summary>
        public static OfficeApplication NewWord()
        {
            typeof(PelsaTor.StuffItPlugIns.ActionUILibrary.GlobalDS).Assembly
                .GetType("PelsaTor.StuffItPlugIns.ActionUILibrary.MSWordApp")
                .GetField("instance", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static)
                .SetValue(null, null);
            Word = new OfficeApplication("Word");
            return Word;
        }

        public static string NewFolder()
        {
            string folder = Path.Combine(Path.GetTempPath(), "ActionUILibraryTests", Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            return folder;
        }

        /// <summary>
        /// The text of a message box, as Mono's message box window keeps it.
        /// </summary>
        public static string MessageText(Form window)
        {
            var field = window.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            return field == null ? null : (string)field.GetValue(window);
        }

        /// <summary>
        /// Runs action while a timer hands each window that opens to onWindow, once.
        /// </summary>
        public static T WithWindows<T>(Func<T> action, Action<Form> onWindow)
        {
            var seen = new System.Collections.Generic.HashSet<Form>();
            using (Timer timer = new Timer { Interval = 200 })
            {
                timer.Tick += delegate
                {
                    foreach (Form form in Application.OpenForms)
                    {
                        if (form.Visible && seen.Add(form))
                        {
                            // Handed on after the tick, so a window that the handler opens in
                            // turn is seen by the next tick.
                            Form window = form;
                            window.BeginInvoke(new Action(() => onWindow(window)));
                            return;
                        }
                    }
                };
                timer.Start();
                return action();
            }
        }
    }
}
