namespace XMLConverter {
    public partial class frmOpenDB : System.Windows.Forms.Form {
        //Form overrides dispose to clean up the component list.

        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing) {
                if ((components != null)) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
    private System.ComponentModel.IContainer components;
    internal System.Windows.Forms.GroupBox GroupBox1;
    internal System.Windows.Forms.RadioButton rbSQLServer;
    internal System.Windows.Forms.RadioButton rbOracle;
    internal System.Windows.Forms.RadioButton rbMySQL;
    internal XPButton Button1;
    internal System.Windows.Forms.RadioButton rbODBC;
    internal System.Windows.Forms.Panel Panel1;
    internal System.Windows.Forms.Label Label1;
    internal XPButton btnOk;
    internal XPButton btnHelp;
    public XPButton btnCancel;
    internal System.Windows.Forms.CheckBox chbSaveInfo;
    internal System.Windows.Forms.Panel ProgressBar4;
    internal System.Windows.Forms.Panel Panel2;
    internal System.Windows.Forms.Button lblMySQL;
    internal System.Windows.Forms.TextBox txbxInitCtlg;
    internal System.Windows.Forms.Label Label5;
    internal System.Windows.Forms.TextBox txbxConnStr;
    internal System.Windows.Forms.Label Label4;
    internal System.Windows.Forms.TextBox txbxPassword;
    internal System.Windows.Forms.Label Label3;
    internal System.Windows.Forms.TextBox txbxUserName;
    internal System.Windows.Forms.Label Label2;
    internal System.Windows.Forms.RichTextBox RichTextBox1;
    internal System.Windows.Forms.Label Label6;
    internal System.Windows.Forms.Label Label7;
    internal System.Windows.Forms.TextBox txbxExtProps;
    internal System.Windows.Forms.CheckBox chbTrustedConnection;
    internal System.Windows.Forms.ListBox ListBox1;
    public bool ReturnCode;
    bool BrowseODBC;
    #region Windows Form Designer generated code
        //NOTE: The following procedure is required by the Windows Form Designer
    //It can be modified using the Windows Form Designer.  
    //Do not modify it using the code editor.
    [System.Diagnostics.DebuggerStepThrough()]
    void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmOpenDB));
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.chbTrustedConnection = new System.Windows.Forms.CheckBox();
            this.Button1 = new XMLConverter.XPButton();
            this.rbODBC = new System.Windows.Forms.RadioButton();
            this.rbMySQL = new System.Windows.Forms.RadioButton();
            this.rbSQLServer = new System.Windows.Forms.RadioButton();
            this.rbOracle = new System.Windows.Forms.RadioButton();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.btnHelp = new XMLConverter.XPButton();
            this.btnCancel = new XMLConverter.XPButton();
            this.btnOk = new XMLConverter.XPButton();
            this.chbSaveInfo = new System.Windows.Forms.CheckBox();
            this.ProgressBar4 = new System.Windows.Forms.Panel();
            this.Label1 = new System.Windows.Forms.Label();
            this.Panel2 = new System.Windows.Forms.Panel();
            this.txbxExtProps = new System.Windows.Forms.TextBox();
            this.Label6 = new System.Windows.Forms.Label();
            this.RichTextBox1 = new System.Windows.Forms.RichTextBox();
            this.lblMySQL = new System.Windows.Forms.Button();
            this.txbxInitCtlg = new System.Windows.Forms.TextBox();
            this.Label5 = new System.Windows.Forms.Label();
            this.txbxConnStr = new System.Windows.Forms.TextBox();
            this.Label4 = new System.Windows.Forms.Label();
            this.txbxPassword = new System.Windows.Forms.TextBox();
            this.Label3 = new System.Windows.Forms.Label();
            this.txbxUserName = new System.Windows.Forms.TextBox();
            this.Label2 = new System.Windows.Forms.Label();
            this.Label7 = new System.Windows.Forms.Label();
            this.ListBox1 = new System.Windows.Forms.ListBox();
            this.GroupBox1.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.Panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // GroupBox1
            // 
            this.GroupBox1.Controls.Add(this.chbTrustedConnection);
            this.GroupBox1.Controls.Add(this.Button1);
            this.GroupBox1.Controls.Add(this.rbODBC);
            this.GroupBox1.Controls.Add(this.rbMySQL);
            this.GroupBox1.Controls.Add(this.rbSQLServer);
            this.GroupBox1.Controls.Add(this.rbOracle);
            this.GroupBox1.Location = new System.Drawing.Point(26, 1);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(247, 104);
            this.GroupBox1.TabIndex = 0;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "Select Database Type";
            // 
            // chbTrustedConnection
            // 
            this.chbTrustedConnection.Location = new System.Drawing.Point(121, 39);
            this.chbTrustedConnection.Name = "chbTrustedConnection";
            this.chbTrustedConnection.Size = new System.Drawing.Size(121, 16);
            this.chbTrustedConnection.TabIndex = 5;
            this.chbTrustedConnection.Text = "Trusted Connection";
            this.chbTrustedConnection.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.chbTrustedConnection.CheckedChanged += new System.EventHandler(this.chbTrustedConnection_CheckedChanged);
            // 
            // Button1
            // 
            this.Button1.BackColor = System.Drawing.SystemColors.Window;
            this.Button1.ButtonTipText = "";
            this.Button1.DialogResult = System.Windows.Forms.DialogResult.None;
            this.Button1.Image = null;
            this.Button1.ImageAlign = XMLConverter.XPButton.ImageAligns.Left;
            this.Button1.Location = new System.Drawing.Point(121, 55);
            this.Button1.Name = "Button1";
            this.Button1.Size = new System.Drawing.Size(121, 21);
            this.Button1.TabIndex = 4;
            this.Button1.Text = "ODBC Administrator";
            this.Button1.Click += new System.EventHandler(this.Button1_Click);
            // 
            // rbODBC
            // 
            this.rbODBC.Location = new System.Drawing.Point(8, 58);
            this.rbODBC.Name = "rbODBC";
            this.rbODBC.Size = new System.Drawing.Size(112, 17);
            this.rbODBC.TabIndex = 2;
            this.rbODBC.Text = "ODBC connection";
            this.rbODBC.CheckedChanged += new System.EventHandler(this.rbODBC_CheckedChanged);
            // 
            // rbMySQL
            // 
            this.rbMySQL.Location = new System.Drawing.Point(8, 79);
            this.rbMySQL.Name = "rbMySQL";
            this.rbMySQL.Size = new System.Drawing.Size(189, 17);
            this.rbMySQL.TabIndex = 3;
            this.rbMySQL.Text = "MySQL";
            this.rbMySQL.CheckedChanged += new System.EventHandler(this.rbMySQL_CheckedChanged);
            this.rbMySQL.KeyDown += new System.Windows.Forms.KeyEventHandler(this.rbMySQL_KeyDown);
            // 
            // rbSQLServer
            // 
            this.rbSQLServer.Location = new System.Drawing.Point(8, 37);
            this.rbSQLServer.Name = "rbSQLServer";
            this.rbSQLServer.Size = new System.Drawing.Size(189, 18);
            this.rbSQLServer.TabIndex = 1;
            this.rbSQLServer.Text = "MS SQL Server";
            this.rbSQLServer.CheckedChanged += new System.EventHandler(this.rbSQLServer_CheckedChanged);
            this.rbSQLServer.KeyDown += new System.Windows.Forms.KeyEventHandler(this.rbSQLServer_KeyDown);
            // 
            // rbOracle
            // 
            this.rbOracle.Location = new System.Drawing.Point(8, 16);
            this.rbOracle.Name = "rbOracle";
            this.rbOracle.Size = new System.Drawing.Size(189, 17);
            this.rbOracle.TabIndex = 0;
            this.rbOracle.Text = "Oracle";
            this.rbOracle.CheckedChanged += new System.EventHandler(this.rbOracle_CheckedChanged);
            this.rbOracle.KeyDown += new System.Windows.Forms.KeyEventHandler(this.rbOracle_KeyDown);
            // 
            // Panel1
            // 
            this.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.Panel1.Controls.Add(this.chbSaveInfo);
            this.Panel1.Controls.Add(this.ProgressBar4);
            this.Panel1.Controls.Add(this.btnHelp);
            this.Panel1.Controls.Add(this.btnCancel);
            this.Panel1.Controls.Add(this.btnOk);
            this.Panel1.Controls.Add(this.Label1);
            this.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.Panel1.Location = new System.Drawing.Point(0, 498);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(299, 97);
            this.Panel1.TabIndex = 3;
            // 
            // btnHelp
            // 
            this.btnHelp.BackColor = System.Drawing.SystemColors.Window;
            this.btnHelp.ButtonTipText = "";
            this.btnHelp.DialogResult = System.Windows.Forms.DialogResult.None;
            this.btnHelp.Image = null;
            this.btnHelp.ImageAlign = XMLConverter.XPButton.ImageAligns.Left;
            this.btnHelp.Location = new System.Drawing.Point(203, 28);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(85, 25);
            this.btnHelp.TabIndex = 3;
            this.btnHelp.Text = "Help";
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.BackColor = System.Drawing.SystemColors.Window;
            this.btnCancel.ButtonTipText = "";
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.None;
            this.btnCancel.Image = null;
            this.btnCancel.ImageAlign = XMLConverter.XPButton.ImageAligns.Left;
            this.btnCancel.Location = new System.Drawing.Point(105, 28);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(86, 25);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOk
            // 
            this.btnOk.BackColor = System.Drawing.SystemColors.Window;
            this.btnOk.ButtonTipText = "";
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.None;
            this.btnOk.Image = null;
            this.btnOk.ImageAlign = XMLConverter.XPButton.ImageAligns.Left;
            this.btnOk.Location = new System.Drawing.Point(7, 28);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(85, 25);
            this.btnOk.TabIndex = 1;
            this.btnOk.Text = "OK";
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // chbSaveInfo
            // 
            this.chbSaveInfo.Location = new System.Drawing.Point(89, 3);
            this.chbSaveInfo.Name = "chbSaveInfo";
            this.chbSaveInfo.Size = new System.Drawing.Size(137, 16);
            this.chbSaveInfo.TabIndex = 0;
            this.chbSaveInfo.Text = "Save connection info";
            this.chbSaveInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ProgressBar4
            // 
            this.ProgressBar4.BackColor = System.Drawing.Color.Silver;
            this.ProgressBar4.Location = new System.Drawing.Point(3, 21);
            this.ProgressBar4.Name = "ProgressBar4";
            this.ProgressBar4.Size = new System.Drawing.Size(289, 1);
            this.ProgressBar4.TabIndex = 18;
            // 
            // Label1
            // 
            this.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.Label1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.Label1.Location = new System.Drawing.Point(0, 58);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(295, 35);
            this.Label1.TabIndex = 0;
            this.Label1.Text = "In order to connect you must specify the Database type, User name, Password and Da" +
                "tabase host string.";
            this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // Panel2
            // 
            this.Panel2.Controls.Add(this.txbxExtProps);
            this.Panel2.Controls.Add(this.Label6);
            this.Panel2.Controls.Add(this.RichTextBox1);
            this.Panel2.Controls.Add(this.lblMySQL);
            this.Panel2.Controls.Add(this.txbxInitCtlg);
            this.Panel2.Controls.Add(this.Label5);
            this.Panel2.Controls.Add(this.txbxConnStr);
            this.Panel2.Controls.Add(this.Label4);
            this.Panel2.Controls.Add(this.txbxPassword);
            this.Panel2.Controls.Add(this.Label3);
            this.Panel2.Controls.Add(this.txbxUserName);
            this.Panel2.Controls.Add(this.Label2);
            this.Panel2.Location = new System.Drawing.Point(3, 192);
            this.Panel2.Name = "Panel2";
            this.Panel2.Size = new System.Drawing.Size(292, 224);
            this.Panel2.TabIndex = 2;
            // 
            // txbxExtProps
            // 
            this.txbxExtProps.Location = new System.Drawing.Point(87, 121);
            this.txbxExtProps.Name = "txbxExtProps";
            this.txbxExtProps.Size = new System.Drawing.Size(200, 20);
            this.txbxExtProps.TabIndex = 32;
            this.txbxExtProps.Visible = false;
            // 
            // Label6
            // 
            this.Label6.Location = new System.Drawing.Point(10, 116);
            this.Label6.Name = "Label6";
            this.Label6.Size = new System.Drawing.Size(67, 39);
            this.Label6.TabIndex = 31;
            this.Label6.Text = "Insert query:";
            // 
            // RichTextBox1
            // 
            this.RichTextBox1.Location = new System.Drawing.Point(87, 121);
            this.RichTextBox1.Name = "RichTextBox1";
            this.RichTextBox1.Size = new System.Drawing.Size(200, 96);
            this.RichTextBox1.TabIndex = 4;
            this.RichTextBox1.Text = "";
            this.RichTextBox1.TextChanged += new System.EventHandler(this.RichTextBox1_TextChanged);
            // 
            // lblMySQL
            // 
            this.lblMySQL.BackColor = System.Drawing.SystemColors.Window;
            this.lblMySQL.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblMySQL.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.lblMySQL.Location = new System.Drawing.Point(241, 1);
            this.lblMySQL.Name = "lblMySQL";
            this.lblMySQL.Size = new System.Drawing.Size(26, 9);
            this.lblMySQL.TabIndex = 29;
            this.lblMySQL.UseVisualStyleBackColor = false;
            this.lblMySQL.Visible = false;
            this.lblMySQL.Click += new System.EventHandler(this.lblMySQL_Click);
            // 
            // txbxInitCtlg
            // 
            this.txbxInitCtlg.Location = new System.Drawing.Point(87, 94);
            this.txbxInitCtlg.Name = "txbxInitCtlg";
            this.txbxInitCtlg.Size = new System.Drawing.Size(200, 20);
            this.txbxInitCtlg.TabIndex = 3;
            this.txbxInitCtlg.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txbxInitCtlg_KeyDown);
            // 
            // Label5
            // 
            this.Label5.Location = new System.Drawing.Point(10, 95);
            this.Label5.Name = "Label5";
            this.Label5.Size = new System.Drawing.Size(88, 18);
            this.Label5.TabIndex = 28;
            this.Label5.Text = "Initial Catalog:";
            // 
            // txbxConnStr
            // 
            this.txbxConnStr.Location = new System.Drawing.Point(87, 66);
            this.txbxConnStr.Name = "txbxConnStr";
            this.txbxConnStr.Size = new System.Drawing.Size(200, 20);
            this.txbxConnStr.TabIndex = 2;
            this.txbxConnStr.TextChanged += new System.EventHandler(this.txbxConnStr_TextChanged);
            this.txbxConnStr.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txbxConnStr_KeyDown);
            // 
            // Label4
            // 
            this.Label4.Location = new System.Drawing.Point(10, 68);
            this.Label4.Name = "Label4";
            this.Label4.Size = new System.Drawing.Size(83, 16);
            this.Label4.TabIndex = 27;
            this.Label4.Text = "Database:";
            // 
            // txbxPassword
            // 
            this.txbxPassword.Location = new System.Drawing.Point(87, 38);
            this.txbxPassword.Name = "txbxPassword";
            this.txbxPassword.PasswordChar = '*';
            this.txbxPassword.Size = new System.Drawing.Size(200, 20);
            this.txbxPassword.TabIndex = 1;
            this.txbxPassword.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txbxPassword_KeyDown);
            // 
            // Label3
            // 
            this.Label3.Location = new System.Drawing.Point(10, 40);
            this.Label3.Name = "Label3";
            this.Label3.Size = new System.Drawing.Size(85, 17);
            this.Label3.TabIndex = 26;
            this.Label3.Text = "Password:";
            // 
            // txbxUserName
            // 
            this.txbxUserName.Location = new System.Drawing.Point(87, 10);
            this.txbxUserName.Name = "txbxUserName";
            this.txbxUserName.Size = new System.Drawing.Size(200, 20);
            this.txbxUserName.TabIndex = 0;
            this.txbxUserName.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txbxUserName_KeyDown);
            // 
            // Label2
            // 
            this.Label2.Location = new System.Drawing.Point(10, 12);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(85, 17);
            this.Label2.TabIndex = 22;
            this.Label2.Text = "User Name:";
            // 
            // Label7
            // 
            this.Label7.Location = new System.Drawing.Point(10, 113);
            this.Label7.Name = "Label7";
            this.Label7.Size = new System.Drawing.Size(67, 17);
            this.Label7.TabIndex = 23;
            this.Label7.Text = "Select DSN:";
            // 
            // ListBox1
            // 
            this.ListBox1.Location = new System.Drawing.Point(86, 111);
            this.ListBox1.Name = "ListBox1";
            this.ListBox1.Size = new System.Drawing.Size(200, 69);
            this.ListBox1.TabIndex = 1;
            this.ListBox1.SelectedIndexChanged += new System.EventHandler(this.ListBox1_SelectedIndexChanged);
            this.ListBox1.Enter += new System.EventHandler(this.ListBox1_Enter);
            // 
            // frmOpenDB
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(299, 595);
            this.Controls.Add(this.ListBox1);
            this.Controls.Add(this.Label7);
            this.Controls.Add(this.Panel2);
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.GroupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmOpenDB";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Connect to  Database";
            this.GroupBox1.ResumeLayout(false);
            this.Panel1.ResumeLayout(false);
            this.Panel2.ResumeLayout(false);
            this.Panel2.PerformLayout();
            this.ResumeLayout(false);

        }
#endregion
    }
}
