/*
 * Shows the given text in a read-only rich text box, titled by the caller, with an OK button that
 * closes the form. Clicked links open only when they are absolute http, https, ftp or mailto URIs.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;

namespace tester
{
    public partial class FormExplanation : Form
    {
        public FormExplanation(String text, String title)
        {
            InitializeComponent();
            richTextBox_exp.Text = text;
            this.Text = title;
        }

        private void button1_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void richTextBox_exp_LinkClicked(object sender, LinkClickedEventArgs e)
        {
            Uri uri;
            if (!Uri.TryCreate(e.LinkText, UriKind.Absolute, out uri))
            {
                return;
            }
            // Any other scheme, such as file, is ignored, so only these four reach Process.Start.
            if (uri.Scheme != Uri.UriSchemeHttp && uri.Scheme != Uri.UriSchemeHttps
                && uri.Scheme != Uri.UriSchemeFtp && uri.Scheme != Uri.UriSchemeMailto)
            {
                return;
            }
            Process.Start(uri.AbsoluteUri);
        }
    }
}
