// Host example: plays Word, Excel or PowerPoint (the OfficeStandIn application) for the Office
// add-in, as Office loads a COM add-in, or Outlook for the Outlook add-in (OutlookHost.cs).
//   OfficeHost <Word|Excel|PowerPoint> <11.0|12.0> [documents...]
//   OfficeHost Outlook <11.0|12.0>
// It opens the documents, creates the add-in by its ProgId, connects it, and shows one window with
// the documents and the program's menus and toolbars (on 11.0) or the add-in's ribbon buttons (on
// 12.0). Closing the window disconnects the add-in.
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using Extensibility;
using Microsoft.Office.Core;
using Microsoft.Win32;
using OfficeStandIn;

namespace OfficeHost
{
    public class HostWindow : Form
    {
        private readonly OfficeApplication application;
        private readonly object addIn;
        private readonly ListBox documentList = new ListBox();
        private readonly MenuStrip menus = new MenuStrip();
        private readonly ToolStrip toolbar = new ToolStrip();

        public HostWindow(OfficeApplication application, object addIn)
        {
            this.application = application;
            this.addIn = addIn;
            Text = application.Caption + " " + application.Version + " (host example)";
            ClientSize = new Size(900, 360);
            documentList.Dock = DockStyle.Fill;
            Controls.Add(documentList);
            Controls.Add(toolbar);
            Controls.Add(menus);
            MainMenuStrip = menus;
            if (application.Version == "12.0")
                BuildRibbon();
            else
                BuildMenus();
            ShowDocuments();
            Activated += delegate { ShowDocuments(); };
        }

        private void ShowDocuments()
        {
            documentList.Items.Clear();
            foreach (OfficeDocument document in application.Documents)
                documentList.Items.Add(document.FullName);
        }

        /// <summary>
        /// The File, Tools and Help menus and the toolbars, read anew from the command bars each
        /// time, so that they show what the add-in put there.
        /// </summary>
        private void BuildMenus()
        {
            menus.Items.Clear();
            toolbar.Items.Clear();
            foreach (string menu in new[] { "File", "Tools", "Help" })
            {
                ToolStripMenuItem item = new ToolStripMenuItem(menu);
                foreach (CommandBarControl control in application.CommandBars[menu].Controls)
                    item.DropDownItems.Add(Item(control));
                menus.Items.Add(item);
            }
            ToolStripMenuItem view = new ToolStripMenuItem("View");
            foreach (CommandBar bar in application.CommandBars)
            {
                if (bar.Name == "File" || bar.Name == "Tools" || bar.Name == "Help" || bar.Name.EndsWith("Menu Bar"))
                    continue;
                CommandBar shown = bar;
                ToolStripMenuItem toggle = new ToolStripMenuItem(bar.Name) { Checked = bar.Visible };
                toggle.Click += delegate { shown.Visible = !shown.Visible; BuildMenus(); };
                view.DropDownItems.Add(toggle);
                if (!bar.Visible)
                    continue;
                toolbar.Items.Add(new ToolStripLabel(bar.Name + ":"));
                foreach (CommandBarControl control in bar.Controls)
                    toolbar.Items.Add(Item(control));
                toolbar.Items.Add(new ToolStripSeparator());
            }
            menus.Items.Add(view);
        }

        private ToolStripItem Item(CommandBarControl control)
        {
            return Item(control, ShowDocuments);
        }

        /// <summary>
        /// A menu item that presses the control, then refreshes what the window shows.
        /// </summary>
        internal static ToolStripItem Item(CommandBarControl control, Action refresh)
        {
            string text = string.IsNullOrEmpty(control.Caption) ? control.TooltipText : control.Caption;
            ToolStripMenuItem item = new ToolStripMenuItem(text.Replace("&", ""));
            item.Click += delegate { control.Execute(); refresh(); };
            return item;
        }

        /// <summary>
        /// One button for each button of the add-in's ribbon, calling its onAction callback.
        /// </summary>
        private void BuildRibbon()
        {
            XElement ui = XElement.Parse(((IRibbonExtensibility)addIn).GetCustomUI("Microsoft.Word.Document"));
            string loadImage = (string)ui.Attribute("loadImage");
            foreach (XElement button in ui.Descendants().Where(e => e.Name.LocalName == "button"))
            {
                string id = (string)button.Attribute("id");
                string onAction = (string)button.Attribute("onAction");
                ToolStripButton item = new ToolStripButton((string)button.Attribute("label"));
                if (loadImage != null)
                    Callback(loadImage, (string)button.Attribute("image"));
                item.Click += delegate { Callback(onAction, new RibbonControl(id, this)); ShowDocuments(); };
                toolbar.Items.Add(item);
            }
        }

        private object Callback(string name, object argument)
        {
            return addIn.GetType().GetMethod(name).Invoke(addIn, new[] { argument });
        }

        [STAThread]
        public static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            string program = args.Length > 0 ? args[0] : "Word";
            string version = args.Length > 1 ? args[1] : "11.0";
            if (program.Equals("Outlook", StringComparison.OrdinalIgnoreCase))
            {
                OutlookWindow.Run(version);
                return;
            }
            OfficeApplication application = new OfficeApplication(program, version);
            foreach (string file in args.Skip(2))
                application.Documents.Open(file);

            // What the installer leaves: the Options key, which the add-in cannot read its settings
            // without, and the install folder, where the command-line tool lies.
            using (RegistryKey options = Registry.CurrentUser.CreateSubKey(@"Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options"))
            {
                if (options.GetValue("Install Path") == null)
                    options.SetValue("Install Path", AppDomain.CurrentDomain.BaseDirectory);
            }

            Assembly.Load("StuffItOfficePlugIns");
            IDTExtensibility2 addIn = (IDTExtensibility2)Microsoft.VisualBasic.Interaction.CreateObject("StuffItOfficePlugIns.Connect");
            Array custom = new object[0];
            addIn.OnConnection(application, ext_ConnectMode.ext_cm_Startup, null, ref custom);
            addIn.OnStartupComplete(ref custom);
            using (HostWindow window = new HostWindow(application, addIn))
            {
                Application.Run(window);
            }
            addIn.OnBeginShutdown(ref custom);
            addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom);
        }
    }
}
