// Host example, Outlook mode: plays Outlook (the Outlook.ApplicationClass stand-in) for the Outlook
// add-in. It sets up what Outlook and the plug-ins' installer would, connects the add-in, and shows
// one window with the explorer's Tools and Help menus, New Mail, and the open mail with its Insert
// menu, Attach File, Send and its attachments.
using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Extensibility;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.Outlook;
using Microsoft.Win32;

namespace OfficeHost
{
    public class OutlookWindow : Form
    {
        private readonly ApplicationClass outlook;
        private readonly MenuStrip menus = new MenuStrip();
        private readonly ToolStrip mailBar = new ToolStrip();
        private readonly ListBox attachmentList = new ListBox();
        private MailItemClass mail;

        public OutlookWindow(ApplicationClass outlook)
        {
            this.outlook = outlook;
            Text = "Microsoft Outlook " + outlook.Version + " (host example)";
            ClientSize = new Size(900, 360);
            attachmentList.Dock = DockStyle.Fill;
            Controls.Add(attachmentList);
            Controls.Add(mailBar);
            Controls.Add(menus);
            MainMenuStrip = menus;
            Build();
        }

        /// <summary>
        /// The explorer's menus, and the open mail's commands, read anew after each command.
        /// </summary>
        private void Build()
        {
            menus.Items.Clear();
            foreach (string menu in new[] { "Tools", "Help" })
            {
                ToolStripMenuItem item = new ToolStripMenuItem(menu);
                foreach (CommandBarControl control in outlook.CommandBars[menu].Controls)
                    item.DropDownItems.Add(HostWindow.Item(control, Build));
                menus.Items.Add(item);
            }
            ToolStripMenuItem newMail = new ToolStripMenuItem("New Mail");
            // Outlook opens each new mail in its own inspector window. This host instead shows one
            // mail in the same window, and a second New Mail replaces the mail that is shown.
            newMail.Click += delegate { mail = outlook.InspectorWindows.NewMail(); Build(); };
            menus.Items.Add(newMail);

            mailBar.Items.Clear();
            attachmentList.Items.Clear();
            if (mail == null)
                return;
            ToolStripMenuItem insert = new ToolStripMenuItem("Insert");
            foreach (CommandBarControl control in ((Inspector)outlook.ActiveInspector()).CommandBars["Insert"].Controls)
                insert.DropDownItems.Add(HostWindow.Item(control, Build));
            mailBar.Items.Add(new ToolStripLabel(mail.Sent ? "Sent mail:" : "New mail:"));
            mailBar.Items.Add(insert);
            ToolStripButton attach = new ToolStripButton("Attach File...");
            attach.Click += delegate
            {
                using (OpenFileDialog dialog = new OpenFileDialog())
                {
                    if (dialog.ShowDialog(this) == DialogResult.OK)
                        mail.Attachments.Add(dialog.FileName);
                }
                Build();
            };
            ToolStripButton send = new ToolStripButton("Send");
            send.Click += delegate
            {
                mail.SendMail();
                Build();
            };
            mailBar.Items.Add(attach);
            mailBar.Items.Add(send);
            foreach (AttachmentClass attachment in mail.Attachments)
                attachmentList.Items.Add(string.Format("{0} ({1} bytes)", attachment.FileName, attachment.Content.Length));
        }

        /// <summary>
        /// What Outlook and the installer leave, where the add-in reads it, written only when
        /// missing: the Options key with the installer's defaults, Outlook's version, its secure
        /// attachment folder, and a Windows product name that puts the add-in's temporary folders
        /// under the user's documents.
        /// </summary>
        private static void SetUp(string version)
        {
            using (RegistryKey options = Registry.CurrentUser.CreateSubKey(@"Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options"))
            {
                Default(options, "Install Path", AppDomain.CurrentDomain.BaseDirectory);
                Default(options, "CompressAttachments", "1");
                Default(options, "CompressionMode", "SITX");
                Default(options, "Extensions", ".ace;.arj;.avi;.bmp;.cab;.gif;.gz;.hqx;.lhz;.mov;.mp3;.mpe;.mpeg;.mpg;.msg;.rar;.sit;.sitx;.tar;.taz;.tgz;.zip");
                Default(options, "AlwaysCompressFiles", "0");
                Default(options, "AskForPassword", "0");
                Default(options, "AlwaysAskPassword", "0");
            }
            using (RegistryKey curVer = Registry.ClassesRoot.CreateSubKey(@"Outlook.Application\CurVer"))
            {
                curVer.SetValue("", "Outlook.Application." + version.Split('.')[0]);
            }
            using (RegistryKey security = Registry.CurrentUser.CreateSubKey(@"Software\Microsoft\Office\" + version + @"\Outlook\Security"))
            {
                string folder = Path.Combine(Path.GetTempPath(), "OutlookSecureTemp");
                Directory.CreateDirectory(folder);
                Default(security, "OutlookSecureTempFolder", folder + Path.DirectorySeparatorChar);
            }
            using (RegistryKey windows = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Microsoft\Windows NT\CurrentVersion"))
            {
                Default(windows, "ProductName", "Windows Vista");
            }
        }

        private static void Default(RegistryKey key, string name, string value)
        {
            if (key.GetValue(name) == null)
                key.SetValue(name, value);
        }

        public static void Run(string version)
        {
            SetUp(version);
            ApplicationClass outlook = new ApplicationClass(version);
            Assembly.Load("StuffItOutlookAddin");
            IDTExtensibility2 addIn = (IDTExtensibility2)Microsoft.VisualBasic.Interaction.CreateObject("StuffItOutlookAddin.Connect");
            Array custom = new object[0];
            // Office passes the add-in's COMAddIn object as the third argument, but this host
            // passes null.
            addIn.OnConnection(outlook, ext_ConnectMode.ext_cm_Startup, null, ref custom);
            addIn.OnStartupComplete(ref custom);
            using (OutlookWindow window = new OutlookWindow(outlook))
            {
                System.Windows.Forms.Application.Run(window);
            }
            // When Office closes, it calls OnBeginShutdown before OnDisconnection. This host goes
            // straight to OnDisconnection after the window closes.
            addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom);
        }
    }
}
