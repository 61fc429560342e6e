// Part of the command-line tool's stand-in: the prompt for the password of an encrypted archive.
using System.Drawing;
using System.Windows.Forms;

namespace ArchiverCmd
{
    public static class PasswordPrompt
    {
        /// <summary>
        /// Asks for the password of the named archive; null when the user cancels.
        /// </summary>
        public static string Ask(string archiveName)
        {
            using (Form form = new Form())
            {
                TextBox password = new TextBox();
                Button ok = new Button();
                Button cancel = new Button();
                form.Text = "Password for " + archiveName;
                form.ClientSize = new Size(300, 75);
                form.FormBorderStyle = FormBorderStyle.FixedDialog;
                form.StartPosition = FormStartPosition.CenterScreen;
                password.SetBounds(10, 10, 280, 22);
                password.UseSystemPasswordChar = true;
                ok.Text = "OK";
                ok.DialogResult = DialogResult.OK;
                ok.SetBounds(130, 42, 75, 25);
                cancel.Text = "Cancel";
                cancel.DialogResult = DialogResult.Cancel;
                cancel.SetBounds(215, 42, 75, 25);
                form.Controls.AddRange(new Control[] { password, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                return form.ShowDialog() == DialogResult.OK ? password.Text : null;
            }
        }
    }
}
