namespace RenveTec
{
    public partial class frmDataFeeder
    {
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.ListView lvStocks;
        private System.Windows.Forms.ColumnHeader colSL;
        private System.Windows.Forms.ColumnHeader colStockName;
        private System.Windows.Forms.ColumnHeader colABName;
        private System.Windows.Forms.Button btnAddStock;
        private System.Windows.Forms.Button btnDelStock;
        private System.Windows.Forms.Button btnSyncronize;
        private System.Windows.Forms.Button btnAddABStocks;
        private System.Windows.Forms.Button btnConnectAmiBroker;
        private System.Windows.Forms.Button btnStart;
        private System.Windows.Forms.Button btnStop;
        private System.Windows.Forms.Button btnBackfill1min;
        private System.Windows.Forms.Button btnBackfill5min;
        private System.Windows.Forms.Button btnDeleteAllData;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.PictureBox pictureBox2;
        private System.Windows.Forms.PictureBox pbdynamic;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.CheckBox chkSelectAll;
        private System.Windows.Forms.PictureBox pbStatic;
        private System.Windows.Forms.CheckBox chkNifty;
        private System.Windows.Forms.CheckBox chkSensex;
        private System.Windows.Forms.Label lblrefreshRate;
        private System.Windows.Forms.ComboBox cmbRefreshRate;
        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.Button btnRegister;
        private System.Windows.Forms.Label lblRegistered;
        private System.Windows.Forms.Button btnBackfillEOD;
        private System.Windows.Forms.Button btnTest;
        private System.Windows.Forms.Button btnAddNewStocks;
        private System.Windows.Forms.RadioButton rdoTextfile;
        private System.Windows.Forms.RadioButton rdoAmibroker;
        private System.Windows.Forms.Label lblNifty;
        private System.Windows.Forms.Label lblArrow;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmDataFeeder));
            this.lvStocks = new System.Windows.Forms.ListView();
            this.colSL = new System.Windows.Forms.ColumnHeader();
            this.colStockName = new System.Windows.Forms.ColumnHeader();
            this.colABName = new System.Windows.Forms.ColumnHeader();
            this.btnAddStock = new System.Windows.Forms.Button();
            this.btnDelStock = new System.Windows.Forms.Button();
            this.btnSyncronize = new System.Windows.Forms.Button();
            this.btnAddABStocks = new System.Windows.Forms.Button();
            this.btnConnectAmiBroker = new System.Windows.Forms.Button();
            this.btnStart = new System.Windows.Forms.Button();
            this.btnStop = new System.Windows.Forms.Button();
            this.btnBackfill1min = new System.Windows.Forms.Button();
            this.btnBackfill5min = new System.Windows.Forms.Button();
            this.btnDeleteAllData = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.lblrefreshRate = new System.Windows.Forms.Label();
            this.cmbRefreshRate = new System.Windows.Forms.ComboBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.rdoTextfile = new System.Windows.Forms.RadioButton();
            this.rdoAmibroker = new System.Windows.Forms.RadioButton();
            this.btnBackfillEOD = new System.Windows.Forms.Button();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.btnAddNewStocks = new System.Windows.Forms.Button();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.pictureBox2 = new System.Windows.Forms.PictureBox();
            this.pbdynamic = new System.Windows.Forms.PictureBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.chkSelectAll = new System.Windows.Forms.CheckBox();
            this.pbStatic = new System.Windows.Forms.PictureBox();
            this.chkNifty = new System.Windows.Forms.CheckBox();
            this.chkSensex = new System.Windows.Forms.CheckBox();
            this.lblMessage = new System.Windows.Forms.Label();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnRegister = new System.Windows.Forms.Button();
            this.lblRegistered = new System.Windows.Forms.Label();
            this.btnTest = new System.Windows.Forms.Button();
            this.lblNifty = new System.Windows.Forms.Label();
            this.lblArrow = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.pictureBox1).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.pictureBox2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.pbdynamic).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.pbStatic).BeginInit();
            this.SuspendLayout();
            // 
            // lvStocks
            // 
            this.lvStocks.BackColor = System.Drawing.Color.LavenderBlush;
            this.lvStocks.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lvStocks.CheckBoxes = true;
            this.lvStocks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
                this.colSL,
                this.colStockName,
                this.colABName});
            this.lvStocks.FullRowSelect = true;
            this.lvStocks.GridLines = true;
            this.lvStocks.Location = new System.Drawing.Point(225, 133);
            this.lvStocks.Name = "lvStocks";
            this.lvStocks.Size = new System.Drawing.Size(382, 375);
            this.lvStocks.TabIndex = 0;
            this.lvStocks.UseCompatibleStateImageBehavior = false;
            this.lvStocks.View = System.Windows.Forms.View.Details;
            this.lvStocks.ItemChecked += new System.Windows.Forms.ItemCheckedEventHandler(this.lvStocks_ItemChecked);
            // 
            // colSL
            // 
            this.colSL.Text = "SL";
            this.colSL.Width = 47;
            // 
            // colStockName
            // 
            this.colStockName.Text = "Stock Name";
            this.colStockName.Width = 198;
            // 
            // colABName
            // 
            this.colABName.Text = "Name in AmiBroker";
            this.colABName.Width = 115;
            // 
            // btnAddStock
            // 
            this.btnAddStock.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnAddStock.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnAddStock.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnAddStock.Location = new System.Drawing.Point(17, 16);
            this.btnAddStock.Name = "btnAddStock";
            this.btnAddStock.Size = new System.Drawing.Size(144, 27);
            this.btnAddStock.TabIndex = 1;
            this.btnAddStock.Text = "ADD";
            this.btnAddStock.UseCompatibleTextRendering = true;
            this.btnAddStock.UseVisualStyleBackColor = false;
            this.btnAddStock.Click += new System.EventHandler(this.btnAddStock_Click);
            // 
            // btnDelStock
            // 
            this.btnDelStock.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnDelStock.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnDelStock.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnDelStock.Location = new System.Drawing.Point(17, 43);
            this.btnDelStock.Name = "btnDelStock";
            this.btnDelStock.Size = new System.Drawing.Size(144, 27);
            this.btnDelStock.TabIndex = 2;
            this.btnDelStock.Text = "DELETE";
            this.btnDelStock.UseCompatibleTextRendering = true;
            this.btnDelStock.UseVisualStyleBackColor = false;
            this.btnDelStock.Click += new System.EventHandler(this.btnDelStock_Click);
            // 
            // btnSyncronize
            // 
            this.btnSyncronize.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnSyncronize.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnSyncronize.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnSyncronize.Location = new System.Drawing.Point(15, 44);
            this.btnSyncronize.Name = "btnSyncronize";
            this.btnSyncronize.Size = new System.Drawing.Size(144, 27);
            this.btnSyncronize.TabIndex = 3;
            this.btnSyncronize.Text = "SYNCHRONIZE";
            this.btnSyncronize.UseCompatibleTextRendering = true;
            this.btnSyncronize.UseVisualStyleBackColor = false;
            this.btnSyncronize.Click += new System.EventHandler(this.btnSyncronize_Click);
            // 
            // btnAddABStocks
            // 
            this.btnAddABStocks.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnAddABStocks.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnAddABStocks.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnAddABStocks.Location = new System.Drawing.Point(15, 14);
            this.btnAddABStocks.Name = "btnAddABStocks";
            this.btnAddABStocks.Size = new System.Drawing.Size(144, 27);
            this.btnAddABStocks.TabIndex = 4;
            this.btnAddABStocks.Text = "ADD STOCKS";
            this.btnAddABStocks.UseCompatibleTextRendering = true;
            this.btnAddABStocks.UseVisualStyleBackColor = false;
            this.btnAddABStocks.Click += new System.EventHandler(this.btnAddABStocks_Click);
            // 
            // btnConnectAmiBroker
            // 
            this.btnConnectAmiBroker.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnConnectAmiBroker.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnConnectAmiBroker.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnConnectAmiBroker.Location = new System.Drawing.Point(26, 240);
            this.btnConnectAmiBroker.Name = "btnConnectAmiBroker";
            this.btnConnectAmiBroker.Size = new System.Drawing.Size(177, 62);
            this.btnConnectAmiBroker.TabIndex = 5;
            this.btnConnectAmiBroker.Text = "CONNECT TO AMIBROKER";
            this.btnConnectAmiBroker.UseCompatibleTextRendering = true;
            this.btnConnectAmiBroker.UseVisualStyleBackColor = false;
            this.btnConnectAmiBroker.Click += new System.EventHandler(this.btnConnectAmiBroker_Click);
            // 
            // btnStart
            // 
            this.btnStart.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnStart.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnStart.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnStart.Location = new System.Drawing.Point(20, 25);
            this.btnStart.Name = "btnStart";
            this.btnStart.Size = new System.Drawing.Size(108, 32);
            this.btnStart.TabIndex = 6;
            this.btnStart.Text = "START";
            this.btnStart.UseCompatibleTextRendering = true;
            this.btnStart.UseVisualStyleBackColor = false;
            this.btnStart.Click += new System.EventHandler(this.btnStart_Click);
            // 
            // btnStop
            // 
            this.btnStop.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnStop.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnStop.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnStop.Location = new System.Drawing.Point(149, 25);
            this.btnStop.Name = "btnStop";
            this.btnStop.Size = new System.Drawing.Size(108, 32);
            this.btnStop.TabIndex = 7;
            this.btnStop.Text = "STOP";
            this.btnStop.UseCompatibleTextRendering = true;
            this.btnStop.UseVisualStyleBackColor = false;
            this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
            // 
            // btnBackfill1min
            // 
            this.btnBackfill1min.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnBackfill1min.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnBackfill1min.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnBackfill1min.Location = new System.Drawing.Point(16, 42);
            this.btnBackfill1min.Name = "btnBackfill1min";
            this.btnBackfill1min.Size = new System.Drawing.Size(145, 27);
            this.btnBackfill1min.TabIndex = 8;
            this.btnBackfill1min.Text = "BACKFILL-1 MIN";
            this.btnBackfill1min.UseCompatibleTextRendering = true;
            this.btnBackfill1min.UseVisualStyleBackColor = false;
            this.btnBackfill1min.Click += new System.EventHandler(this.btnBackfill_Click);
            // 
            // btnBackfill5min
            // 
            this.btnBackfill5min.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnBackfill5min.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnBackfill5min.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnBackfill5min.Location = new System.Drawing.Point(16, 72);
            this.btnBackfill5min.Name = "btnBackfill5min";
            this.btnBackfill5min.Size = new System.Drawing.Size(145, 27);
            this.btnBackfill5min.TabIndex = 9;
            this.btnBackfill5min.Text = "BACKFILL-5 MIN";
            this.btnBackfill5min.UseCompatibleTextRendering = true;
            this.btnBackfill5min.UseVisualStyleBackColor = false;
            this.btnBackfill5min.Click += new System.EventHandler(this.btnBackfill_Click);
            // 
            // btnDeleteAllData
            // 
            this.btnDeleteAllData.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnDeleteAllData.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnDeleteAllData.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnDeleteAllData.Location = new System.Drawing.Point(16, 132);
            this.btnDeleteAllData.Name = "btnDeleteAllData";
            this.btnDeleteAllData.Size = new System.Drawing.Size(145, 27);
            this.btnDeleteAllData.TabIndex = 12;
            this.btnDeleteAllData.Text = "Delete All Data";
            this.btnDeleteAllData.UseCompatibleTextRendering = true;
            this.btnDeleteAllData.UseVisualStyleBackColor = false;
            this.btnDeleteAllData.Click += new System.EventHandler(this.btnDeleteAllData_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.groupBox1.Controls.Add(this.lblrefreshRate);
            this.groupBox1.Controls.Add(this.cmbRefreshRate);
            this.groupBox1.Controls.Add(this.btnStop);
            this.groupBox1.Controls.Add(this.btnStart);
            this.groupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.groupBox1.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            this.groupBox1.Location = new System.Drawing.Point(227, 516);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(380, 69);
            this.groupBox1.TabIndex = 13;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "REAL TIME DATA";
            // 
            // lblrefreshRate
            // 
            this.lblrefreshRate.AutoSize = true;
            this.lblrefreshRate.Location = new System.Drawing.Point(265, 16);
            this.lblrefreshRate.Name = "lblrefreshRate";
            this.lblrefreshRate.Size = new System.Drawing.Size(111, 14);
            this.lblrefreshRate.TabIndex = 9;
            this.lblrefreshRate.Text = "Chart Refresh Rate";
            // 
            // cmbRefreshRate
            // 
            this.cmbRefreshRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbRefreshRate.FormattingEnabled = true;
            this.cmbRefreshRate.Items.AddRange(new object[] {
                "  5 Sec",
                "10 Sec",
                "15 Sec",
                "20 Sec "});
            this.cmbRefreshRate.Location = new System.Drawing.Point(289, 33);
            this.cmbRefreshRate.Name = "cmbRefreshRate";
            this.cmbRefreshRate.Size = new System.Drawing.Size(62, 22);
            this.cmbRefreshRate.TabIndex = 8;
            this.cmbRefreshRate.SelectedIndexChanged += new System.EventHandler(this.cmbRefreshRate_SelectedIndexChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.rdoTextfile);
            this.groupBox2.Controls.Add(this.rdoAmibroker);
            this.groupBox2.Controls.Add(this.btnBackfillEOD);
            this.groupBox2.Controls.Add(this.btnDeleteAllData);
            this.groupBox2.Controls.Add(this.btnBackfill5min);
            this.groupBox2.Controls.Add(this.btnBackfill1min);
            this.groupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.groupBox2.Location = new System.Drawing.Point(26, 385);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(177, 163);
            this.groupBox2.TabIndex = 14;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "DOWNLOAD DATA";
            // 
            // rdoTextfile
            // 
            this.rdoTextfile.AutoSize = true;
            this.rdoTextfile.Location = new System.Drawing.Point(95, 20);
            this.rdoTextfile.Name = "rdoTextfile";
            this.rdoTextfile.Size = new System.Drawing.Size(76, 17);
            this.rdoTextfile.TabIndex = 15;
            this.rdoTextfile.TabStop = true;
            this.rdoTextfile.Text = "as Text file";
            this.rdoTextfile.UseVisualStyleBackColor = true;
            // 
            // rdoAmibroker
            // 
            this.rdoAmibroker.AutoSize = true;
            this.rdoAmibroker.Location = new System.Drawing.Point(14, 20);
            this.rdoAmibroker.Name = "rdoAmibroker";
            this.rdoAmibroker.Size = new System.Drawing.Size(83, 17);
            this.rdoAmibroker.TabIndex = 14;
            this.rdoAmibroker.TabStop = true;
            this.rdoAmibroker.Text = "in Amibroker";
            this.rdoAmibroker.UseVisualStyleBackColor = true;
            this.rdoAmibroker.CheckedChanged += new System.EventHandler(this.OnRdoDownloadData);
            // 
            // btnBackfillEOD
            // 
            this.btnBackfillEOD.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnBackfillEOD.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnBackfillEOD.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnBackfillEOD.Location = new System.Drawing.Point(16, 102);
            this.btnBackfillEOD.Name = "btnBackfillEOD";
            this.btnBackfillEOD.Size = new System.Drawing.Size(145, 27);
            this.btnBackfillEOD.TabIndex = 13;
            this.btnBackfillEOD.Text = "BACKFILL - EOD";
            this.btnBackfillEOD.UseCompatibleTextRendering = true;
            this.btnBackfillEOD.UseVisualStyleBackColor = false;
            this.btnBackfillEOD.Click += new System.EventHandler(this.btnBackfill_Click);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.btnAddABStocks);
            this.groupBox3.Controls.Add(this.btnSyncronize);
            this.groupBox3.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.groupBox3.Location = new System.Drawing.Point(27, 301);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(176, 78);
            this.groupBox3.TabIndex = 15;
            this.groupBox3.TabStop = false;
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.btnAddNewStocks);
            this.groupBox4.Controls.Add(this.btnDelStock);
            this.groupBox4.Controls.Add(this.btnAddStock);
            this.groupBox4.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.groupBox4.Location = new System.Drawing.Point(26, 128);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(177, 107);
            this.groupBox4.TabIndex = 16;
            this.groupBox4.TabStop = false;
            // 
            // btnAddNewStocks
            // 
            this.btnAddNewStocks.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnAddNewStocks.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, 0);
            this.btnAddNewStocks.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.btnAddNewStocks.Location = new System.Drawing.Point(17, 71);
            this.btnAddNewStocks.Name = "btnAddNewStocks";
            this.btnAddNewStocks.Size = new System.Drawing.Size(144, 27);
            this.btnAddNewStocks.TabIndex = 3;
            this.btnAddNewStocks.Text = "ADD NEW STOCKS";
            this.btnAddNewStocks.UseCompatibleTextRendering = true;
            this.btnAddNewStocks.UseVisualStyleBackColor = false;
            this.btnAddNewStocks.Click += new System.EventHandler(this.btnAddNewStocks_Click);
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = (System.Drawing.Image)resources.GetObject("pictureBox1.Image");
            this.pictureBox1.Location = new System.Drawing.Point(43, 17);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(105, 89);
            this.pictureBox1.TabIndex = 17;
            this.pictureBox1.TabStop = false;
            // 
            // pictureBox2
            // 
            this.pictureBox2.Image = (System.Drawing.Image)resources.GetObject("pictureBox2.Image");
            this.pictureBox2.Location = new System.Drawing.Point(336, 19);
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.Size = new System.Drawing.Size(158, 85);
            this.pictureBox2.TabIndex = 18;
            this.pictureBox2.TabStop = false;
            // 
            // pbdynamic
            // 
            this.pbdynamic.Image = (System.Drawing.Image)resources.GetObject("pbdynamic.Image");
            this.pbdynamic.Location = new System.Drawing.Point(149, 10);
            this.pbdynamic.Name = "pbdynamic";
            this.pbdynamic.Size = new System.Drawing.Size(187, 89);
            this.pbdynamic.TabIndex = 19;
            this.pbdynamic.TabStop = false;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Arial", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.label1.Location = new System.Drawing.Point(46, 560);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(14, 12);
            this.label1.TabIndex = 20;
            this.label1.Text = "A ";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            this.label2.ForeColor = System.Drawing.Color.DarkSlateGray;
            this.label2.Location = new System.Drawing.Point(66, 558);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(76, 14);
            this.label2.TabIndex = 21;
            this.label2.Text = "Quotara !";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("Arial", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.label3.Location = new System.Drawing.Point(148, 560);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(37, 12);
            this.label3.TabIndex = 22;
            this.label3.Text = "Product";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Arial", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.label4.Location = new System.Drawing.Point(68, 574);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(78, 12);
            this.label4.TabIndex = 23;
            this.label4.Text = "www.quotara.example";
            // 
            // chkSelectAll
            // 
            this.chkSelectAll.AutoSize = true;
            this.chkSelectAll.Location = new System.Drawing.Point(225, 114);
            this.chkSelectAll.Name = "chkSelectAll";
            this.chkSelectAll.Size = new System.Drawing.Size(70, 17);
            this.chkSelectAll.TabIndex = 26;
            this.chkSelectAll.Text = "Select All";
            this.chkSelectAll.UseVisualStyleBackColor = true;
            this.chkSelectAll.CheckedChanged += new System.EventHandler(this.chkSelectAll_CheckedChanged);
            // 
            // pbStatic
            // 
            this.pbStatic.Image = (System.Drawing.Image)resources.GetObject("pbStatic.Image");
            this.pbStatic.Location = new System.Drawing.Point(149, 10);
            this.pbStatic.Name = "pbStatic";
            this.pbStatic.Size = new System.Drawing.Size(187, 89);
            this.pbStatic.TabIndex = 27;
            this.pbStatic.TabStop = false;
            // 
            // chkNifty
            // 
            this.chkNifty.AutoSize = true;
            this.chkNifty.Location = new System.Drawing.Point(489, 114);
            this.chkNifty.Name = "chkNifty";
            this.chkNifty.Size = new System.Drawing.Size(57, 17);
            this.chkNifty.TabIndex = 28;
            this.chkNifty.Text = "NIFTY";
            this.chkNifty.UseVisualStyleBackColor = true;
            this.chkNifty.CheckedChanged += new System.EventHandler(this.chkNifty_CheckedChanged);
            // 
            // chkSensex
            // 
            this.chkSensex.AutoSize = true;
            this.chkSensex.Location = new System.Drawing.Point(543, 114);
            this.chkSensex.Name = "chkSensex";
            this.chkSensex.Size = new System.Drawing.Size(69, 17);
            this.chkSensex.TabIndex = 29;
            this.chkSensex.Text = "SENSEX";
            this.chkSensex.UseVisualStyleBackColor = true;
            this.chkSensex.CheckedChanged += new System.EventHandler(this.chkSensex_CheckedChanged);
            // 
            // lblMessage
            // 
            this.lblMessage.Anchor = System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lblMessage.AutoSize = true;
            this.lblMessage.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            this.lblMessage.ForeColor = System.Drawing.Color.Blue;
            this.lblMessage.Location = new System.Drawing.Point(15, 599);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblMessage.Size = new System.Drawing.Size(753, 13);
            this.lblMessage.TabIndex = 32;
            this.lblMessage.Text = "Message from Quotara Team                                                                                                                                            ";
            this.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblMessage.Visible = false;
            // 
            // btnHelp
            // 
            this.btnHelp.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnHelp.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.btnHelp.ForeColor = System.Drawing.SystemColors.ControlLightLight;
            this.btnHelp.Location = new System.Drawing.Point(528, 69);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(79, 34);
            this.btnHelp.TabIndex = 33;
            this.btnHelp.Text = "HELP";
            this.btnHelp.UseVisualStyleBackColor = false;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // btnRegister
            // 
            this.btnRegister.BackColor = System.Drawing.Color.LightSeaGreen;
            this.btnRegister.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.btnRegister.ForeColor = System.Drawing.SystemColors.ControlLightLight;
            this.btnRegister.Location = new System.Drawing.Point(528, 17);
            this.btnRegister.Name = "btnRegister";
            this.btnRegister.Size = new System.Drawing.Size(79, 46);
            this.btnRegister.TabIndex = 34;
            this.btnRegister.Text = "REGISTER";
            this.btnRegister.UseVisualStyleBackColor = false;
            this.btnRegister.Click += new System.EventHandler(this.btnRegister_Click);
            // 
            // lblRegistered
            // 
            this.lblRegistered.AutoSize = true;
            this.lblRegistered.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            this.lblRegistered.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.lblRegistered.Location = new System.Drawing.Point(518, 25);
            this.lblRegistered.Name = "lblRegistered";
            this.lblRegistered.Size = new System.Drawing.Size(95, 30);
            this.lblRegistered.TabIndex = 35;
            this.lblRegistered.Text = "REGISTERED\r\n    VERSION";
            // 
            // btnTest
            // 
            this.btnTest.Location = new System.Drawing.Point(11, 104);
            this.btnTest.Name = "btnTest";
            this.btnTest.Size = new System.Drawing.Size(48, 24);
            this.btnTest.TabIndex = 36;
            this.btnTest.Text = "Test";
            this.btnTest.UseVisualStyleBackColor = true;
            this.btnTest.Visible = false;
            this.btnTest.Click += new System.EventHandler(this.btnTest_Click);
            // 
            // lblNifty
            // 
            this.lblNifty.AutoSize = true;
            this.lblNifty.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            this.lblNifty.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.lblNifty.Location = new System.Drawing.Point(370, 110);
            this.lblNifty.Name = "lblNifty";
            this.lblNifty.Size = new System.Drawing.Size(60, 20);
            this.lblNifty.TabIndex = 37;
            this.lblNifty.Text = "NIFTY";
            this.lblNifty.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblNifty.Visible = false;
            // 
            // lblArrow
            // 
            this.lblArrow.AutoSize = true;
            this.lblArrow.Location = new System.Drawing.Point(462, 114);
            this.lblArrow.Name = "lblArrow";
            this.lblArrow.Size = new System.Drawing.Size(19, 13);
            this.lblArrow.TabIndex = 38;
            this.lblArrow.Text = "<--";
            this.lblArrow.Visible = false;
            // 
            // frmDataFeeder
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.LightCyan;
            this.ClientSize = new System.Drawing.Size(619, 617);
            this.Controls.Add(this.lblArrow);
            this.Controls.Add(this.lblNifty);
            this.Controls.Add(this.btnTest);
            this.Controls.Add(this.lblRegistered);
            this.Controls.Add(this.btnRegister);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.lblMessage);
            this.Controls.Add(this.chkSensex);
            this.Controls.Add(this.chkNifty);
            this.Controls.Add(this.pbStatic);
            this.Controls.Add(this.chkSelectAll);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.pbdynamic);
            this.Controls.Add(this.pictureBox2);
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnConnectAmiBroker);
            this.Controls.Add(this.lvStocks);
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(635, 655);
            this.MinimumSize = new System.Drawing.Size(635, 655);
            this.Name = "frmDataFeeder";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Quotara DATA FEEDER 2.9.0  for AmiBroker";
            this.Load += new System.EventHandler(this.frmDataFeeder_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmDataFeeder_FormClosing);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.pictureBox1).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.pictureBox2).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.pbdynamic).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.pbStatic).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
