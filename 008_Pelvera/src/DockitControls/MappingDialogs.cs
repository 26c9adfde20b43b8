using System;
using System.Collections.Generic;
using System.Drawing;
using System.Net;
using System.Windows.Forms;

namespace Pelvera.Dockit.UIManagement.Dialogs
{
    /// <summary>
    /// Asks for a SharePoint site and the account to read it with, for loading the site's users,
    /// groups or permission levels into a mapping.
    /// </summary>
    public class LoadFromSPDialog : Form
    {
        private readonly TextBox urlBox = new TextBox { Left = 100, Top = 10, Width = 300 };
        private readonly TextBox userBox = new TextBox { Left = 100, Top = 40, Width = 300 };
        private readonly TextBox passwordBox = new TextBox { Left = 100, Top = 70, Width = 300, UseSystemPasswordChar = true };

        public LoadFromSPDialog(bool isTarget, bool useCurrentUser)
        {
            Text = isTarget ? "Load from the target site" : "Load from the source site";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(420, 140);
            userBox.Enabled = passwordBox.Enabled = !useCurrentUser;
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 240, Top = 105 };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 325, Top = 105 };
            Controls.AddRange(new Control[]
            {
                new Label { Text = "Site URL", Left = 10, Top = 13 }, urlBox,
                new Label { Text = "User name", Left = 10, Top = 43 }, userBox,
                new Label { Text = "Password", Left = 10, Top = 73 }, passwordBox,
                ok, cancel
            });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public string SiteUrl
        {
            get { return urlBox.Text.Trim(); }
            set { urlBox.Text = value; }
        }

        /// <summary>The account typed in, or the signed-in user's when none is.</summary>
        public ICredentials Credentials
        {
            get
            {
                if (string.IsNullOrEmpty(userBox.Text)) return CredentialCache.DefaultNetworkCredentials;
                string[] parts = userBox.Text.Split('\\');
                return parts.Length == 2 ? new NetworkCredential(parts[1], passwordBox.Text, parts[0]) : new NetworkCredential(userBox.Text, passwordBox.Text);
            }
        }
    }

    /// <summary>
    /// What a site gave: its users (or permission levels), its domain groups and its SharePoint
    /// groups.
    /// </summary>
    public class RoleGroup
    {
        public List<string> FirstGroup { get; } = new List<string>();
        public List<string> SecondGroup { get; } = new List<string>();
        public List<string> ThirdGroup { get; } = new List<string>();
    }

    /// <summary>
    /// Lists the network accounts to map, one a line: the users (or groups) the machine's domain
    /// offers are filled in where there is one; OK hands the lines back in the list given.
    /// </summary>
    public class LoadFromNetworkDialogWPF : Form
    {
        private readonly List<string> names;
        private readonly TextBox accountsBox = new TextBox { Multiline = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Vertical };

        public LoadFromNetworkDialogWPF(List<string> names, bool users)
        {
            this.names = names;
            Text = users ? "Network users" : "Network groups";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 320);
            FlowLayoutPanel bar = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34, FlowDirection = FlowDirection.RightToLeft };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            ok.Click += (s, e) =>
            {
                foreach (string line in accountsBox.Lines)
                {
                    if (!string.IsNullOrWhiteSpace(line)) this.names.Add(line.Trim());
                }
            };
            bar.Controls.AddRange(new Control[] { cancel, ok });
            Controls.AddRange(new Control[] { accountsBox, bar });
            AcceptButton = ok;
            CancelButton = cancel;
            accountsBox.Lines = DomainAccounts(users).ToArray();
        }

        private static List<string> DomainAccounts(bool users)
        {
            List<string> accounts = new List<string>();
            try
            {
                using (var searcher = new System.DirectoryServices.DirectorySearcher(users ? "(&(objectCategory=person)(objectClass=user))" : "(objectClass=group)"))
                {
                    searcher.PropertiesToLoad.Add("sAMAccountName");
                    using (var results = searcher.FindAll())
                    foreach (System.DirectoryServices.SearchResult result in results)
                    {
                        if (result.Properties["sAMAccountName"].Count > 0)
                            accounts.Add(Environment.UserDomainName + "\\" + result.Properties["sAMAccountName"][0]);
                    }
                }
            }
            catch (Exception)
            {
                // No domain to ask: the accounts are typed in.
            }
            return accounts;
        }
    }
}
