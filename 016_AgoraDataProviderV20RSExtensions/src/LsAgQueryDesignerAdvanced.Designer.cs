namespace Agora.DataProvider.V20.RSExtensions
{
    using Agora.Fenteno.SQL;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Forms;

    public partial class LsAgQueryDesignerAdvanced : System.Windows.Forms.UserControl
    {
        private Agora.Fenteno.SQL.clsCommon queryClass;
        private System.ComponentModel.IContainer components;

        public LsAgQueryDesignerAdvanced()
        {
            this.InitializeComponent();
            this.Dock = DockStyle.Fill;
        }

        public string QueryText
        {
            get
            {
                return this.queryClass.pSQLString;
            }
            set
            {
                this.queryClass.pSQLString = value;
            }
        }

        public Agora.Fenteno.SQL.clsCommon QueryClass
        {
            get
            {
                return this.queryClass;
            }
            set
            {
                this.queryClass = value;
            }
        }

        public string GetQueryString()
        {
            return this.QueryText;
        }

        public void execute()
        {
            this.queryClass.ExecuteSQL();
        }

        public bool InitConnectionDetails(string connectionString)
        {
            string url = "";
            string username = "";
            string password = "";
            Dictionary<string, string> dictionary = new Dictionary<string, string>();
            bool flag = false;
            if ((connectionString != null) && (connectionString != ""))
            {
                while (!flag)
                {
                    if (connectionString.IndexOf('=') < 0)
                    {
                        flag = true;
                    }
                    else
                    {
                        int index = connectionString.IndexOf(';');
                        if ((index >= 0) && (index < connectionString.IndexOf('=')))
                        {
                            connectionString = connectionString.Substring(index + 1);
                            continue;
                        }
                        if (index < 0)
                        {
                            flag = true;
                            index = connectionString.Length;
                        }
                        string keyName = connectionString.Substring(0, connectionString.IndexOf('='));
                        string keyValue = connectionString.Substring(connectionString.IndexOf('=') + 1, (index - connectionString.IndexOf('=')) - 1);
                        dictionary.Add(keyName.ToLower(), keyValue);
                        if (flag)
                        {
                            connectionString = "";
                        }
                        else
                        {
                            connectionString = connectionString.Substring(index + 1);
                        }
                    }
                }
                dictionary.TryGetValue("url", out url);
                dictionary.TryGetValue("username", out username);
                dictionary.TryGetValue("password", out password);
                if ((url == null) || (url == ""))
                {
                    return false;
                }
                if ((username == null) || (username == ""))
                {
                    return false;
                }
                if (password == null)
                {
                    password = "";
                }
                this.queryClass.AgoraWebServiceConnect(url);
                this.queryClass.AgoraLogon(true, username, password);
                this.queryClass.GetProductListNEW();
                this.splitContainer1.Panel1.Controls.Add(this.queryClass.pUserCtrlFentenoListNEW);
                this.queryClass.pUserCtrlFentenoListNEW.Dock = DockStyle.Fill;
                this.splitContainer1.Panel2.Controls.Add(this.queryClass.pUserCtrlSQLEditor);
                this.queryClass.pUserCtrlSQLEditor.Dock = DockStyle.Fill;
                return true;
            }
            return false;
        }

        public void disposeConnection()
        {
            this.queryClass.ShutdownEngine();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.splitContainer1.SuspendLayout();
            base.SuspendLayout();
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Size = new System.Drawing.Size(0x2af, 0x251);
            this.splitContainer1.SplitterDistance = 0xe5;
            this.splitContainer1.TabIndex = 0;
            base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            base.Controls.Add(this.splitContainer1);
            base.Name = "LsAgQueryDesignerAdvanced";
            base.Size = new System.Drawing.Size(0x2af, 0x251);
            this.splitContainer1.ResumeLayout(false);
            base.ResumeLayout(false);
        }

        private System.Windows.Forms.SplitContainer splitContainer1;
    }
}
