using System;
using System.Collections;
using System.Collections.Generic;
using System.Threading;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Net;
using System.Globalization;
using System.Data.OleDb;
using System.Timers;
using Microsoft.Win32;
using System.IO;

//Amibroker references
using DataFeeder;
using System.Management;

namespace RenveTec
{
    public partial class frmDataFeeder : Form
    {
        private const int _nSoftwareVersion = 140; // must modify it when any upadte happens
        //To check whether file retrieval is a valid operation or not, I mean is internet is connected 
        public bool _bFileRetrievalValid = true;
        private const int _nFileSizeBackfill = 670720;
        public bool _bIsUpdateAvaliable = false;
        
        //variable to hold data from the first line of the license file
        public string[] _strDFData; 

        //Software Expiry date
        string _strExpiryDate = "";

        //List to hold the lines of the license file with the serial codes of regitered users
        private List<string> _newLicList = new List<string>();

        //to hold the reference of the regitered user
        public int _nRegIndex;
        
        //List to hold the stocks read from the database
        private List<StockData> _sDataList = new List<StockData>();

        //List to hold LiveData
        private List<string> _sLiveData = new List<string>();

        //List to hold StockList,that means new listview item value
        private List<string> _sStockList = new List<string>();

        //List to hold current Live Data of the symbols , that means Current Price, Current Volume
        private List<SymbolData> _symCurrDataList = new List<SymbolData>();

        //List to hold Previous Data of the symbols, that means Previous Price, Previous Volume
        private List<SymbolData> _symPrevDataList = new List<SymbolData>();

        //Web requests keeping the cookies of the quote services
        private RequestWithCookie _reqCookie;
        private RequestWithCookie _reqLiveDataCookie;

        //To hold the connection
        private OleDbConnection _thisConnection;

        //Timer object for Live Data feed
        private static System.Timers.Timer _timer;

        //To track whether AmiBroker is connected or nor
        private bool _bAmiBrokerConnected = false;

        //object to hold additons/deletions to the Listview
        private AddDialog _dlgAdd;
        private AddNewStockDlg _dlgAddNewStock; 

        //To track, previous symbol data is taken or not
        private bool _bSymbolPrevDataTaken = false;

        //To enable Nifty and Sensex value update
        private bool _bNifty = true;
        private bool _bSensex = true;

        //to track whether market is open
        private static bool _bMarketOpen = true;

        //To decide whether it is a Full Version or not
        private bool _bFullVersion = false;

        //Variable to hold total stocks for backfill data
        private int _nTotalStocksForBackFill;

        //Variable of counter for backfill stocks
        private static int _nBackfillCompleted = 0;

        //Initializations
        private Thread _thSplash;
        private bool _bInternetConnectionDetected = true;
        private DateTime _dtStart;
        private DateTime _dtEnd;

        static DateTime _offset = new DateTime(1970, 1, 1);

        private bool _bLiveDataThreadRunning = false;

        public frmDataFeeder()
        {
            InitializeComponent();

            _thSplash = new System.Threading.Thread(new ThreadStart(DoSplash));
            _thSplash.Start();

            InitializeDialog();
            EstablishDBConnection();
        }

        /// <summary>
        /// Show the splash screen
        /// </summary>
        private void DoSplash() 
        { 
            Splash objSplash = new Splash(); 
            objSplash.ShowDialog(); 
        } 

        /// <summary>
        /// Initialize the dialog attributes
        /// </summary>
        private void InitializeDialog()
        {
            rdoAmibroker.Checked = true;

            btnStop.Enabled = false;

            chkNifty.Checked = _bNifty;
            chkSensex.Checked = _bSensex;

            _timer = new System.Timers.Timer();
            _timer.Elapsed += new ElapsedEventHandler(this.FeedLiveData);
            //default 10 seconds interval
            _timer.Interval = 10000;

            //default refresh rate, as 10 sec , so index is 1 in cmbRefreshRate
            cmbRefreshRate.SelectedIndex = 1; 

            string strMessage = "";

            if (ReadSLDataFeederFile())
            {
                int nShowMessage = 0;
                bool bShowMessage = false;

                nShowMessage = IsShowMessageBar();
                bShowMessage = (nShowMessage > 0) ? true : false;
                lblMessage.Visible = true;

                int nDBVer = 0;
                nDBVer = GetCurrVerAvailable();

                if ((nDBVer  > _nSoftwareVersion))
                {
                    strMessage = "NEW Update is available for you at www.quotara.example .";
                }
                strMessage += GetMessage();

                string strHDSerialCodes = License.GetSerialCode();

                if (IsSerialCodeRegistered(strHDSerialCodes))
                {
                    string strCSVLine = _newLicList[_nRegIndex];// it is just to maintain generalization in IsSoftwareVersionExpired method
                    
                    if (IsSoftwareExpired(strCSVLine))
                    {
                        _bFullVersion = false;

                        this.Text = this.Text + ": LICENSE EXPIRED";
                        lblRegistered.Text = "LICENSE\nEXPIRED";
                        _thSplash.Abort(); 
                    }
                    else if (IsFullVersion(strCSVLine) == 0)
                    {
                        _bFullVersion = false;

                        this.Text = this.Text + ": UNREGISTERED TEMPORARILY";
                        lblRegistered.Text = "UNREGISTERED\n TEMPORARILY";
                        _thSplash.Abort();
                    }
                    else
                    {
                        _bFullVersion = true;

                        this.Text = this.Text + ": REGISTERED VERSION";
                        lblRegistered.Text = "EXPIRY DATE\n  " + _strExpiryDate;
                        _thSplash.Abort();
                    }

                    btnRegister.Visible = false;
                    lblRegistered.Visible = true;
                }
                else if (bShowMessage)
                {
                    _bFullVersion = true;

                    this.Text = this.Text + ": FULLY FUNCTIONAL ";
                    btnRegister.Visible = true;
                    lblRegistered.Visible = false;
                    _thSplash.Abort();
                }
                else
                {
                    _bFullVersion = false;

                    this.Text = this.Text + ": TRIAL VERSION";
                    btnRegister.Visible = true;
                    lblRegistered.Visible = false;
                    _thSplash.Abort();                
                }
            }
            else
            {
                _bInternetConnectionDetected = false;
                _thSplash.Abort();
                MessageBox.Show("SORRY !!! There is NO response from License server.\nSo this Software will work now in TRIAL mode.\n\nSorry for inconvenience caused to you.", 
                    "NO RESPONSE FROM LICENSE SERVER", 
                    MessageBoxButtons.OK, 
                    MessageBoxIcon.Error);

                _bFullVersion = false;

                this.Text = this.Text + ": TRIAL VERSION";
                btnRegister.Visible = true;
                lblRegistered.Visible = false;
            }



            lblMessage.Text = strMessage;

            _reqCookie = new RequestWithCookie("http://chartapi.finance.yahoo.com");
            _reqLiveDataCookie = new RequestWithCookie("http://download.finance.yahoo.com");
        }

        /// <summary>
        /// On Form Load, set all the toolTips and Refresh the ListView
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void frmDataFeeder_Load(object sender, System.EventArgs e)
        {
            _thisConnection.Open();

            SetToolTips();
            SetPropertiesofConnectionButton();

            RefreshListView();
        }

        private void frmDataFeeder_FormClosing(Object sender,FormClosingEventArgs e)
        {
            _thisConnection.Close();
        }

        /// <summary>
        /// Set the ToolTips for all the buttons
        /// </summary>
        private void SetToolTips()
        {
            ToolTip toolTip;

            toolTip = new ToolTip();
            toolTip.SetToolTip(btnAddStock, "Add Stock to the Stock List");
            toolTip.SetToolTip(btnDelStock, "Delete Stocks from the Stock List");
            toolTip.SetToolTip(btnSyncronize, "Delete All existing AmiBroker Symbols and \nadd there only the checked stocks in the Stock List");
            toolTip.SetToolTip(btnAddABStocks, "Add All Checked Stocks in the list to AmiBroker Symbols list");
            toolTip.SetToolTip(btnStart, "Start Live Data Feeding to AmiBroker");
            toolTip.SetToolTip(btnStop, "Stop Live Data Feeding to AmiBroker");
            toolTip.SetToolTip(btnBackfill1min, "Backfill in AmiBroker with 1-min Data for Last 1 Day");
            toolTip.SetToolTip(btnBackfill5min, "Backfill in AmiBroker with 5-min Data for Last 5 Days");
            toolTip.SetToolTip(btnDeleteAllData, "Delete All Data in AmiBroker and Synchronize Stock List");
            toolTip.SetToolTip(btnBackfillEOD, "Backfill in AmiBroker with EOD data for Last 6-7 Years");
            toolTip.SetToolTip(btnConnectAmiBroker, "Establish Connection with AmiBroker");
            toolTip.SetToolTip(btnHelp, "Get Help doc for Data Feeder");
            toolTip.SetToolTip(btnAddNewStocks, "Add Stocks which you didn't find in the list\nwhile using ADD");
        }

        /// <summary>
        /// Add New Stock to the Listview
        /// <param name="sender">Object containing sender information</param>
        /// <param name="e">Arguments for mouse events</param>
        /// </summary>
        private void btnAddStock_Click(object sender, System.EventArgs e)
        {
            if (!IsBackfillComplete())
                return;

            if (!_bFullVersion && (lvStocks.Items.Count == 2))
            {
                MessageBox.Show("SORRY !!! You can't add more than 2 stocks as \nthis software is running in trial mode.", "CAN'T ADD MORE STOCKS", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            if (_bFullVersion && (lvStocks.Items.Count == 180))
            {
                MessageBox.Show("SORRY !!! You can't add more than 100 stocks .", "CAN'T ADD MORE STOCKS", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }



            //Pull up the DialogWindow
            _dlgAdd = new AddDialog();
            _dlgAdd.ShowDialog();

            if(_dlgAdd.DialogResult == DialogResult.OK)
            {
                RefreshListView();
            }          
        }

        /// <summary>
        /// Delete selected stocks from the Listview
        /// <param name="sender">Object containing calling sender information</param>
        /// <param name="e">Arguments for the mouse event</param>
        /// </summary>
        private void btnDelStock_Click(object sender, System.EventArgs e)
        {
            if (!IsBackfillComplete())
                return;

            if (lvStocks.CheckedItems.Count > 0) // if atleast there are selected stocks
            {
                DialogResult dr = MessageBox.Show("Are you sure that you want to delete selected stocks ?", "Are you sure ?", MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                if (dr == DialogResult.No)
                    return;

                _thisConnection.Close();
                _thisConnection.Open();

                foreach (ListViewItem item in lvStocks.CheckedItems)
                {
                    OleDbCommand cmd = _thisConnection.CreateCommand();
                    
                    //attach the indexname of the stock to be deleted, to the delete query 
                    cmd.CommandText = "DELETE FROM SelectedStockList WHERE INDEXNAME=?";
                    cmd.Parameters.AddWithValue("@INDEXNAME", item.SubItems[2].Text);
                    cmd.ExecuteNonQuery();
                }

                _thisConnection.Close();

                RefreshListView();
            }
            else//otherwise, show the information bar message
                MessageBox.Show("You havn't selected any stock to delete", "Not a single stock selected", MessageBoxButtons.OK, MessageBoxIcon.Error);

        }


        /// <summary>
        /// Establishing a OleDb Connection to the Stocklist.mdb
        /// Connection will be opened and will be kept opened untill Form Closing and Exit
        ///utilise the same oleDbConnection to avoid Connection overload
        /// </summary>
        private void EstablishDBConnection()
        {
          _thisConnection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=Stocklist.mdb");
        }

        /// <summary>
        /// Refresh the contents of the Listview depending on the underlying DB table
        /// </summary>
        private void RefreshListView()
        {
            lvStocks.Items.Clear();
            _sDataList.Clear();

            _thisConnection.Close();
            _thisConnection.Open();

            OleDbCommand cmdRetrieve = _thisConnection.CreateCommand();
            cmdRetrieve.CommandText = "SELECT * FROM SelectedStockList";

            OleDbDataReader stkReader = cmdRetrieve.ExecuteReader();

            int nPosition = 0;

            while (stkReader.Read())
            {
                _sDataList.Add(new StockData(stkReader["COMPNAME"].ToString(), 
                                    stkReader["INDEXNAME"].ToString(), 
                                    (Convert.ToDecimal(stkReader["CHECKED"].ToString()) > 0)));                
            }

            stkReader.Close();

            foreach (StockData stkData in _sDataList)
            {
                if (!_bFullVersion)
                {
                    if (nPosition > 1)
                    {
                        break;
                    }
                }
                else if (nPosition > 179)
                    break;

                nPosition++;
                string strPosition = Convert.ToString(nPosition);

                ListViewItem item = new ListViewItem();
                item.Checked = stkData.bChecked;
                item.Text = strPosition;
                item.Tag = strPosition;


                ListViewItem.ListViewSubItem subitemStockName = new ListViewItem.ListViewSubItem();
                subitemStockName.Text = stkData.strStockName;
                item.SubItems.Add(subitemStockName);

                subitemStockName = new ListViewItem.ListViewSubItem();
                subitemStockName.Text = stkData.strIndexName;
                item.SubItems.Add(subitemStockName);

                lvStocks.Items.Add(item);

            }
        }

        /// <summary>
        /// Start the Real Time Data Feed
        /// <param name="sender">Object sending information</param>
        /// <param name="e">Argument for the mouse events</param>
        /// </summary>
        private void btnStart_Click(object sender, System.EventArgs e)
        {
            if (rdoAmibroker.Checked)
            {
                if (!CheckAmiBrokerConnection())
                    return;
            }

            if (!IsBackfillComplete())
                return;

            if (!IsThisMarketTime())
            {
                MessageBox.Show("SORRY !!! It is not a Share Market Time ( 9:00AM-3:30PM ). \nReal Time Data Feeding will be automatically started after 9:00 AM on Share Market working day.",
                                "IT IS NOT A MARKET TIME",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
            }


            _sStockList.Clear();
            foreach (ListViewItem item in lvStocks.CheckedItems)
            {
                _sStockList.Add(item.SubItems[2].Text);
            }

            lvStocks.CheckBoxes = false;

            btnStop.Enabled = true;

            pbdynamic.Visible = true;
            pbStatic.Visible = false;


            _bSymbolPrevDataTaken = false;

            cmbRefreshRate.Enabled = false;
            DisableAllControls();

            _timer.Start();
        }

        /// <summary>
        /// Stop the Real Time Data Feed
        /// <param name="sender">Object sending information</param>
        /// <param name="e">Argument for the mouse events</param>
        /// </summary>
        private void btnStop_Click(object sender, System.EventArgs e)
        {
            if (rdoAmibroker.Checked && !CheckAmiBrokerConnection())
                return;

            ((Button)sender).Enabled = false;

            DoOnStop();
        }

        public void DoOnStop()
        {
            lvStocks.CheckBoxes = true;

            pbdynamic.Visible = false;
            pbStatic.Visible = true;


            _bSymbolPrevDataTaken = false;

            cmbRefreshRate.Enabled = true;
            EnableAllControls();

            _timer.Stop();
        }

        /// <summary>
        /// Check or Uncheck all the stocks, if it is checked or not
        /// <param name="sender">Object sending information</param>
        /// <param name="e">Event Argument</param>
        /// </summary>
        private void chkSelectAll_CheckedChanged(object sender, System.EventArgs e)
        {
            if (chkSelectAll.Checked)
            {
                foreach (ListViewItem item in lvStocks.Items)
                {
                    item.Checked = true;
                }
            }
            else
            {
                foreach (ListViewItem item in lvStocks.Items)
                {
                    item.Checked = false;
                }
            }
            if (chkSelectAll.Checked)
            {
                chkNifty.Checked = chkSensex.Checked = true;
            }
        }

        /// <summary>
        /// Check that a single AmiBroker instance is running and mark it as connected
        /// </summary>
        /// <param name="sender">Object sending information</param>
        /// <param name="e">Mouse event argument</param>
        private void btnConnectAmiBroker_Click(object sender, System.EventArgs e)
        {
            if (!IsBackfillComplete())
                return;


            int nProcessOpen = IsProcessOpen("Broker");

            if (nProcessOpen > 1)
            {
                MessageBox.Show("There are more than one instance of AmiBroker running\n\n" +
                                "Please make sure that ONLY ONE instance of AmiBroker is running and visible .\n\n" +
                                "KILL all instances of BROKER.EXE in Task Manager and \n" +
                                "then Start a Single instance of AmiBroker",
                                "Connection not established",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
                _bAmiBrokerConnected = false;
            }
            else if (nProcessOpen == 0)
            {
                MessageBox.Show("AmiBroker is NOT running at all .  \n\nPlease run a Single instance of AmiBroker",
                                "Connection not established",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
                _bAmiBrokerConnected = false;
            }
            else
            {
                _bAmiBrokerConnected = true;

            }
            SetPropertiesofConnectionButton();

            if (_bAmiBrokerConnected)
            {
                MessageBox.Show("Quotara is connected to AmiBroker, \nyou can proceed with other Amibroker related tasks", 
                    "Connection is OK", 
                    MessageBoxButtons.OK, 
                    MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Add the checked stocks to the AmiBroker symbols
        /// </summary>
        /// <param name="sender">Object sending information</param>
        /// <param name="e">Mouse event argument</param>
        private void btnAddABStocks_Click(object sender, System.EventArgs e)
        {
            if (!CheckAmiBrokerConnection())
                return;

            if (!IsBackfillComplete())
                return;


            string strStockNames = "";
            foreach (ListViewItem item in lvStocks.CheckedItems)
            {
                strStockNames += item.SubItems[2].Text + ",";
            }

            if (_bNifty)
                strStockNames += "NIFTY,";

            if (_bSensex)
                strStockNames += "SENSEX,";

            DisableAllControls();

            DataFeederCls objDataFeeder = new DataFeeder.DataFeederCls();
            objDataFeeder.fnAddStocks(strStockNames);

            EnableAllControls();
        }

        /// <summary>
        /// Synchronize the AmiBroker symbols with the checked stocks
        /// </summary>
        /// <param name="sender">Object sending information</param>
        /// <param name="e">Mouse event argument</param>
        private void btnSyncronize_Click(object sender, System.EventArgs e)
        {
            if (!CheckAmiBrokerConnection())
                return;

            if (!IsBackfillComplete())
                return;


            Button btnSender = (Button)sender;


            if(btnSender != btnDeleteAllData)
            {
                DialogResult DlgRes = MessageBox.Show(
                    "After Synchronization only selected Stocks in the Stock List will be there in AmiBroker Symbol list\n" +
                    " and rest all other Symbols will be deleted.\n\n" +
                    "Do you want to proceed further with the Synchronization ?", 
                    "Are you sure ?", MessageBoxButtons.YesNo, 
                    MessageBoxIcon.Question);
                if (DlgRes == DialogResult.No)
                    return;
            }



            string strStockNames = "";
            foreach (ListViewItem item in lvStocks.CheckedItems)
            {
                strStockNames += item.SubItems[2].Text + ",";
            }

            if (_bNifty)
                strStockNames += "NIFTY,";

            if (_bSensex)
                strStockNames += "SENSEX,";

            DisableAllControls();

            DataFeederCls objDataFeeder = new DataFeeder.DataFeederCls();
            objDataFeeder.fnAddStocks(strStockNames);
            objDataFeeder.fnDeleteStocksForSync(strStockNames);

            EnableAllControls();
        }

        /// <summary>
        /// Enable all the controls of the dialog
        /// </summary>
        private void EnableAllControls()
        {
            btnAddNewStocks.Enabled = rdoTextfile.Enabled = rdoAmibroker.Enabled = btnBackfillEOD.Enabled =
                cmbRefreshRate.Enabled = chkSensex.Enabled = chkNifty.Enabled = btnAddStock.Enabled =
                btnDelStock.Enabled = btnConnectAmiBroker.Enabled = btnAddABStocks.Enabled = btnSyncronize.Enabled =
                btnBackfill1min.Enabled = btnBackfill5min.Enabled = btnDeleteAllData.Enabled = btnStart.Enabled =
                chkSelectAll.Enabled = lvStocks.CheckBoxes = true;
        }

        /// <summary>
        /// Disable all the controls of the dialog
        /// </summary>
        private void DisableAllControls()
        {
            btnAddNewStocks.Enabled = rdoTextfile.Enabled = rdoAmibroker.Enabled = btnBackfillEOD.Enabled =
                cmbRefreshRate.Enabled = chkSensex.Enabled = chkNifty.Enabled = btnAddStock.Enabled =
                btnDelStock.Enabled = btnConnectAmiBroker.Enabled = btnAddABStocks.Enabled = btnSyncronize.Enabled =
                btnBackfill1min.Enabled = btnBackfill5min.Enabled = btnDeleteAllData.Enabled = btnStart.Enabled =
                chkSelectAll.Enabled = lvStocks.CheckBoxes = false;
        }

        /// <summary>
        /// If any checkBox state is changed (That is Stock is Checked or UnChecked)
        /// Update the database Stocklist.mdb table SelectedStockList. 
        /// Update the "CHECKED" field to 1 for the Checked stock and what remain just leave it as 0
        /// 
        /// <param name="sender">Object sending information</param>
        /// <param name="e">Mouse event argument</param>
        /// </summary>
        private void lvStocks_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            ThreadData thData;

            thData = new ThreadData();

            thData.DBConnection = _thisConnection;

            if (e.Item.Checked)
            {
                thData.stkData.bChecked = true;

                e.Item.BackColor = Color.SteelBlue;
                e.Item.ForeColor = Color.White;
            }
            else
            {
                thData.stkData.bChecked = false;

                e.Item.BackColor = Color.Empty;
                e.Item.ForeColor = Color.Black;
            }

            thData.stkData.strIndexName = e.Item.SubItems[2].Text;

            UpdateDBforStockListChanges(thData);
               
        }

        /// <summary>
        /// If any checkBox state is changed (That is Stock is Checked or UnChecked)
        /// Update the database Stocklist.mdb table SelectedStockList. 
        /// Update the "CHECKED" field to 1 for the Checked stock and what remain just leave it as 0
        /// 
        /// <param name="stateInfo">State info contains the object which we have passed as thData</param>
        /// </summary>
        void UpdateDBforStockListChanges(object stateInfo)
        {
            string strChecked ="";

            ThreadData thData = (ThreadData)stateInfo;

            if (thData.stkData.bChecked)
                strChecked = "1";
            else
                strChecked = "0";

            try
            {

                OleDbCommand cmdRetrieve = thData.DBConnection.CreateCommand();
                cmdRetrieve.CommandText = "UPDATE SelectedStockList SET CHECKED = " + strChecked + " WHERE INDEXNAME = ?";
                cmdRetrieve.Parameters.AddWithValue("@INDEXNAME", thData.stkData.strIndexName);


                cmdRetrieve.ExecuteNonQuery();
            }
            catch (System.Data.DataException)
            {
                UpdateDBforStockListChanges(stateInfo);
            }

        }

        /// <summary>
        /// Back Fill data for 1-min, 5-min and End-of-Day
        /// </summary>
        /// <param name="sender">Object sending information</param>
        /// <param name="e">Mouse event argument</param>
        private void btnBackfill_Click(object sender, System.EventArgs e)
        {
            if (rdoAmibroker.Checked)
            {
                if (!CheckAmiBrokerConnection())
                    return;
            }

            if (!IsBackfillComplete())
                return;


            ThreadBackfillData thBackfillData = new ThreadBackfillData();

            BackfillDataType backfillType;

		    Button btnSender = (Button)sender;
            if(btnSender == btnBackfill1min)
                backfillType = BackfillDataType.ONEMIN;
            else if(btnSender == btnBackfill5min)
                backfillType = BackfillDataType.FIVEMIN;
            else
                backfillType = BackfillDataType.EOD;


            if (backfillType == BackfillDataType.EOD)
            {
                _dtStart = new DateTime();
                _dtEnd = new DateTime();

                DateRangeSelector select = new DateRangeSelector();
                DialogResult dr = select.ShowDialog();
                _dtStart = select._dtStart;
                _dtEnd = select._dtEnd;

                if (dr != DialogResult.OK)
                {
                    return;
                }
                else
                {
                    if (!_bFullVersion)
                    {
                        MessageBox.Show("SORRY !!! Backfill with EOD is not available \nas this Software is running in Trial mode.", "BACKFILL WITH EOD DATA NOT AVAILABLE",
                                            MessageBoxButtons.OK, MessageBoxIcon.Error);

                        return;
                    }
                }
            }

            thBackfillData.bfDataType = backfillType;

            _nBackfillCompleted = 0;
            _nTotalStocksForBackFill = 0;
            if (_bNifty)
                _nTotalStocksForBackFill++;
            if (_bSensex)
                _nTotalStocksForBackFill++;

            _nTotalStocksForBackFill += lvStocks.CheckedItems.Count;

            if (_bNifty)
            {
                thBackfillData.strStockName = "NIFTY";
                thBackfillData.strIndexName = "^NSEI";
                ThreadPool.QueueUserWorkItem(new WaitCallback(BackfillData), thBackfillData);
            }

            if (_bSensex)
            {
                thBackfillData.strStockName = "SENSEX";
                thBackfillData.strIndexName = "^BSESN";
                ThreadPool.QueueUserWorkItem(new WaitCallback(BackfillData), thBackfillData);
            }

            foreach (ListViewItem item in lvStocks.CheckedItems)
            {
                //Pass the symbol name to the thread
                thBackfillData.strStockName = item.SubItems[2].Text;

                string strIndex = item.SubItems[2].Text.Substring(0, 1);

                if ((strIndex.CompareTo("^") == 0) || (thBackfillData.strStockName.IndexOf('=') > -1))
                    thBackfillData.strIndexName = item.SubItems[2].Text;
                else
                    thBackfillData.strIndexName = item.SubItems[2].Text + ".NS";

                ThreadPool.QueueUserWorkItem(new WaitCallback(BackfillData), thBackfillData);
            }

            DisableAllControls();
        }

        /// <summary>
        /// Thread based method
        /// Downloads the backfill data of one symbol into a text file
        /// and, for AmiBroker, imports that file
        /// </summary>
        /// <param name="stateInfo"></param>
        void BackfillData(object stateInfo)
        {
            //extracting the symname object passed by thread
            ThreadBackfillData thBackfillData = (ThreadBackfillData)stateInfo;

            string strStockName = thBackfillData.strStockName;
            string strIndexName = thBackfillData.strIndexName;
            BackfillDataType backfillType = thBackfillData.bfDataType;

            string strURLtoGetData = "";
            int nSkipInitialLines = 0;

            string strPathtoSaveFile = "C:\\GarnoNorDF\\";

            if (rdoAmibroker.Checked)
            {
                strPathtoSaveFile += "AmiBrokerDB\\";
            }

            switch (backfillType)
            {
                case BackfillDataType.ONEMIN:
                    strURLtoGetData = "http://chartapi.finance.yahoo.com/instrument/1.0/" + strIndexName + "/chartdata;type=quote;range=1d/csv/";
                    nSkipInitialLines = 15;
                    if (!rdoAmibroker.Checked)
                    {
                        strPathtoSaveFile += "ONEDAY\\";
                    }
                    break;
                case BackfillDataType.FIVEMIN:
                    strURLtoGetData = "http://chartapi.finance.yahoo.com/instrument/1.0/" + strIndexName + "/chartdata;type=quote;range=5d/csv/";
                    nSkipInitialLines = 20;
                    if (!rdoAmibroker.Checked)
                    {
                        strPathtoSaveFile += "FIVEDAYS\\";
                    }
                    break;
                case BackfillDataType.EOD:
                    nSkipInitialLines = 1;
                    strURLtoGetData = "http://ichart.finance.yahoo.com/table.csv?s=" + strIndexName +
                                      "&d=" + Convert.ToString(_dtEnd.Month) +
                                      "&e=" + Convert.ToString(_dtEnd.Day) +
                                      "&f=" + Convert.ToString(_dtEnd.Year) +
                                      "&g=d&a=" + Convert.ToString(_dtStart.Month) +
                                      "&b=" + Convert.ToString(_dtStart.Day) +
                                      "&c=" + Convert.ToString(_dtStart.Year) +
                                      "&ignore=.csv";
                    if (!rdoAmibroker.Checked)
                    {
                        strPathtoSaveFile += "EOD\\";
                    }
                    break;
            }
            strPathtoSaveFile = strPathtoSaveFile + strStockName + ".txt";

            try
            {
                HttpWebRequest req = _reqCookie.CreateRequest(strURLtoGetData);
                req.Method = "GET";

                HttpWebResponse response = (HttpWebResponse)req.GetResponse();
                Stream readStream = response.GetResponseStream();

                bool bAppendData = false;
                if (File.Exists(strPathtoSaveFile))
                {
                    File.Delete(strPathtoSaveFile);
                }

                CultureInfo provider = new CultureInfo("en-US", true);
                string strDtFileTime = "1/1/2000 00:00:00";
                DateTime dtFileTime = DateTime.Parse(strDtFileTime, provider, DateTimeStyles.NoCurrentDateDefault);

                bool bStartWriting = false;

                if (backfillType != BackfillDataType.EOD)
                {
                    if (bAppendData)
                    {
                        StreamReader srCntrlFileRead = new StreamReader(strPathtoSaveFile);
                        System.Collections.ArrayList lstFileLines = new System.Collections.ArrayList();
                        string strFileLine;

                        while ((strFileLine = srCntrlFileRead.ReadLine()) != null)
                        {
                            lstFileLines.Add(strFileLine);
                        }

                        if (lstFileLines.Count < 1)
                            return;
                        string strLastLine = (string)lstFileLines[lstFileLines.Count - 1];

                        string[] strSplittedLine = strLastLine.Split(',');

                        string strTime = strSplittedLine[0] + " " + strSplittedLine[1];
                        dtFileTime = DateTime.Parse(strTime, provider, DateTimeStyles.NoCurrentDateDefault);

                        srCntrlFileRead.Close();
                    }
                }

                Stream streamRead = new FileStream(strPathtoSaveFile, FileMode.Append, FileAccess.Write);

                StreamReader srWebData = new StreamReader(readStream);
                StreamWriter swWrite = new StreamWriter(streamRead);

                int j = 1;  // header lines read
                string str;
                str = srWebData.ReadLine();
                while ((str != null) && (j < nSkipInitialLines))
                {
                    j++;
                    str = srWebData.ReadLine();
                }
                if (backfillType == BackfillDataType.EOD)
                {
                    while ((str = srWebData.ReadLine()) != null)
                    {
                        str = str.Replace('-', '/');
                        str = "16:00:00," + str;
                        swWrite.WriteLine(str);
                    }
                }
                else
                {
                    while ((str = srWebData.ReadLine()) != null)
                    {
                        string[] strWriteLine = str.Split(',');
                        //don't write the read value to file , if file time >= time of read value
                        if (bAppendData && !bStartWriting)
                        {
                            string strOffsetTime = GetDateTimeFromOffset(Convert.ToInt32(strWriteLine[0]));
                            DateTime dtOffsetTime = DateTime.Parse(strOffsetTime, provider, DateTimeStyles.NoCurrentDateDefault);
                            if (dtOffsetTime > dtFileTime)
                            {
                                bStartWriting = true;
                            }
                            else
                                continue;
                        }

                        swWrite.WriteLine(GetDateTimeFromOffset(Convert.ToInt32(strWriteLine[0])) + str.Substring(str.IndexOf(',')));
                    }
                }
                swWrite.Close();
                srWebData.Close();
                readStream.Close();
                streamRead.Close();
            }
            catch (WebException)
            {
            }



            if (rdoAmibroker.Checked)
            {
                //Controls to do backfill for that temporary file and append data to amibroker current quotations
                //It deletes the temporary file for tick data
                DataFeederCls objDataFeeder = new DataFeederCls();
                objDataFeeder.fnAddQuotationsforBackFillNew(strPathtoSaveFile, (int)backfillType);

                try
                {
                    if (File.Exists(strPathtoSaveFile))
                    {
                        File.Delete(strPathtoSaveFile);
                    }
                }
                catch (System.Exception)
                {
                }
            }

            Interlocked.Increment(ref _nBackfillCompleted);

            if (IsBackfillComplete())
            {
                BeginInvoke(new MethodInvoker(EnableAllControls));
            }
        }


        /// <summary>
        /// Converts the seconds counted from 1970-01-01 into local time
        /// & returns it as a comma separated date and time string
        /// </summary>
        /// <param name="secondsFromOffset"></param>
        /// <returns></returns>
        string GetDateTimeFromOffset(long secondsFromOffset)
        {
            DateTime dtOffset = _offset.AddMilliseconds((secondsFromOffset) * 1000);
            CultureInfo provider = new CultureInfo("");
            string temp = Convert.ToString(dtOffset.ToLocalTime(), provider);
            temp = temp.Replace(' ', ',');
            return temp;
        }

        /// <summary>
        /// to check whether backfill is complete or not
        /// </summary>
        /// <returns>bool value of whether bakfill is complete or not</returns>
        public bool IsBackfillComplete()
        {
            if (_nBackfillCompleted < _nTotalStocksForBackFill)
            {
                return false;
            }
            else
                return true;
        }

        public void ShowProgressBar(object stateInfo)
        {
            EnableAllControls();
        }

        public bool CheckAmiBrokerConnection()
        {
            if (!_bAmiBrokerConnected)
                MessageBox.Show("SORRY !!! AMIBROKER IS NOT CONNECTED TO DATA FEEDER \n\nFirst establish a proper connection to AmiBroker" +
                    "\nthen do any operation on it.",
                    "AmiBroker is NOT Connected",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            return _bAmiBrokerConnected;
        }

        /// <summary>
        /// Check Whether the process named , is open currently
        /// </summary>
        /// <param name="name">Name of the process that has to be checked </param>
        /// <returns></returns>
        public int IsProcessOpen(string name)
        {
            int nCount = 0;

            foreach (Process clsProcess in Process.GetProcesses())
            {
                if (clsProcess.ProcessName.Contains(name))
                {
                    nCount++;
                }
            }
            return nCount;
        }

        public void SetPropertiesofConnectionButton()
        {
            if (!_bAmiBrokerConnected)
            {
                btnConnectAmiBroker.Text = "AmiBroker is Not Connected\nClick here to Connect";
                btnConnectAmiBroker.BackColor = Color.Red;
            }
            else
            {
                btnConnectAmiBroker.Text = "AmiBroker is Connected";
                btnConnectAmiBroker.BackColor = Color.Green;
            }
        }

        private void btnDeleteAllData_Click(object sender, EventArgs e)
        {
            if (rdoAmibroker.Checked)
            {
                if (!CheckAmiBrokerConnection())
                    return;
            }

            if (!IsBackfillComplete())
                return;

            DialogResult DlgRes;
            if (rdoAmibroker.Checked)
            {
                DlgRes = MessageBox.Show("DELETE ALL will delete all data from AmiBroker current database and \nSynchronize the Symbol List with Data Feeder's stock list . \n\nDo you want to proceed ?",
                                          "Are you sure ?",
                                          MessageBoxButtons.YesNo,
                                          MessageBoxIcon.Exclamation);
            }
            else
            {
                DlgRes = MessageBox.Show("DELETE ALL will delete all data files from the data folders\n" + 
                                    "i.e. Data in ONEDAY,FIVEDAYS & EOD folders in C:\\GarnonorDF will be deleted. \n\nDo you want to proceed ?",
                                          "Are you sure ?",
                                          MessageBoxButtons.YesNo,
                                          MessageBoxIcon.Exclamation);
            }
            if (DlgRes == DialogResult.No)
                return;

            if (rdoAmibroker.Checked)
            {
                DataFeederCls objDataFeeder = new DataFeederCls();
                objDataFeeder.fnDeleteAllStocks();
            }
            else
            {
                //delete all data in ONEDAY folder
                string[] strOneDayFileNames = Directory.GetFiles("C:\\GarnonorDF\\ONEDAY");
                foreach (string delfilename in strOneDayFileNames)
                {
                    File.Delete(delfilename);
                }

                //delete all data in FIVEDAYS folder
                string[] strFiveDaysFileNames = Directory.GetFiles("C:\\GarnonorDF\\FIVEDAYS");
                foreach (string delfilename in strFiveDaysFileNames)
                {
                    File.Delete(delfilename);
                }

                //delete all data in EOD folder
                string[] strEODFileNames = Directory.GetFiles("C:\\GarnonorDF\\EOD");
                foreach (string delfilename in strEODFileNames)
                {
                    File.Delete(delfilename);
                }
            }

            //Also Do Synchronize Function
            btnSyncronize_Click(sender, e);
        }

        private void chkNifty_CheckedChanged(object sender, EventArgs e)
        {
            _bNifty = chkNifty.Checked;
        }

        private void chkSensex_CheckedChanged(object sender, EventArgs e)
        {
            _bSensex = chkSensex.Checked;
        }
        /// <summary>
        /// This method will be called by the timer for feeding real time data
        /// It will take all the updated symbols list with the parameter as depending on the FeedRate  
        /// </summary>
        /// <param name="source">Timer raising the event</param>
        /// <param name="e">Elapsed event argument</param>
        public void FeedLiveData(object source, ElapsedEventArgs e)
        {
            if (_bLiveDataThreadRunning)
                return;

            if (!IsThisMarketTime())
                return;

            _bLiveDataThreadRunning = true;

            string strReqData = "http://download.finance.yahoo.com/d/quotes.csv?s=";

            //if NIFTY checkbox is checked
            if (_bNifty)
                strReqData += "^NSEI,";

            string strStockName, strIndexName;


            foreach (string strSymbolName in _sStockList)
            {
                //Take the first letter of the string
                strIndexName = strSymbolName.Substring(0, 1);

                //if that string is a "^" Or have "=" character in it, that means, it is a symbol not a stock
                //So it is taken as it is, 
                //that means, just append the symbol name only to the request data string
                if ((strIndexName.CompareTo("^") == 0) || ( strSymbolName.IndexOf('=')>-1))
                    strReqData += strSymbolName + ",";
                else
                    strReqData += strSymbolName + ".NS" + ",";
            }

            //first letter "s" shows that symbol names are being passed now, next letter "l1" shows that
            //last price, and last letter "v" tells, volume, next argument will be symbol name only.
            strReqData += "&f=sl1v";


            _sLiveData.Clear();

            HttpWebRequest reqData;
            HttpWebResponse resData;
            Stream readStreamData;
            StreamReader srData;
            string str;

            try
            {
                //Read the live quotes into the string list
                reqData = _reqLiveDataCookie.CreateRequest(strReqData);
                reqData.Method = "GET";

                resData = (HttpWebResponse)reqData.GetResponse();
                readStreamData = resData.GetResponseStream();
                srData = new StreamReader(readStreamData);

                //To put all that live data from file into the list
                while ((str = srData.ReadLine()) != null)
                {
                    _sLiveData.Add(str);
                }
                srData.Close();

            }
            catch (System.Exception)
            {
                _bLiveDataThreadRunning = false;
                return;
            }
            if (_bSymbolPrevDataTaken)
            {
                _symPrevDataList.Clear();
                foreach (SymbolData aSymbol in _symCurrDataList)
                {
                    _symPrevDataList.Add(aSymbol);
                }
            }
            if (_symPrevDataList.Count == 0)
            {
                _bSymbolPrevDataTaken = false;
            }

            string[] strSplitParams;
            SymbolData symData = new SymbolData();

            int i = 0;

            strStockName = "";
            long lDiffVolume = 0;
            double dCurrPrice = 0;
            double dPrevPrice = 0;

            DateTime datetime = DateTime.Now;

            //Last=13:41:48,D=7/2/2008
            string strTimeStamp = datetime.ToString("d", DateTimeFormatInfo.InvariantInfo) + "," + datetime.ToString("T", DateTimeFormatInfo.InvariantInfo);

            string strWritePath = @"C:\GarnoNorDF\AmiBrokerDB\LiveData.txt";
            FileStream fsLiveData = null;
            StreamWriter swLiveData = null;
            try
            {
                fsLiveData = new FileStream(strWritePath, FileMode.Create, FileAccess.Write);
                swLiveData = new StreamWriter(fsLiveData);

                _symCurrDataList.Clear();
                foreach (string astr in _sLiveData)
                {
                    strReqData = "";
                    strSplitParams = astr.Split(',');

                    strStockName = strSplitParams[0];
                    strStockName = strStockName.Replace('"', ' ');
                    strStockName = strStockName.Replace(".NS", " ");
                    strStockName = strStockName.Trim();

                    //To Replace ^NSEI to NIFTY
                    if (strStockName.CompareTo("^NSEI") == 0)
                        strStockName = "NIFTY";			

                    if ((strSplitParams[1].CompareTo("N/A") != 0) && (strSplitParams[2].CompareTo("N/A") != 0))
                    {
                        if (_bSymbolPrevDataTaken)
                        {
                            dPrevPrice = Convert.ToDouble(_symPrevDataList[i].strPrevPrice);
                            dCurrPrice = Convert.ToDouble(strSplitParams[1]);
                            string strHighPrice;
                            string strLowPrice;
                            if (dPrevPrice > dCurrPrice)
                            {
                                strHighPrice = Convert.ToString(dPrevPrice);
                                strLowPrice = Convert.ToString(dCurrPrice);
                            }
                            else
                            {
                                strHighPrice = Convert.ToString(dCurrPrice);
                                strLowPrice = Convert.ToString(dPrevPrice);
                            }

                            strReqData = strStockName;
                            lDiffVolume = Convert.ToInt64(strSplitParams[2]) - _symPrevDataList[i].lPrevVolume;
                            strReqData = strReqData + "," + strTimeStamp + "," + strSplitParams[1] + "," + strHighPrice + "," + strLowPrice + "," + _symPrevDataList[i].strPrevPrice + "," + Convert.ToString(lDiffVolume);
                            swLiveData.WriteLine(strReqData);
                        }


                        //To put current live data into the _symCurrDataList 
                        symData.strIndexName = strStockName;
                        symData.strPrevPrice = strSplitParams[1];
                        symData.lPrevVolume = Convert.ToInt64(strSplitParams[2]);
                        _symCurrDataList.Add(symData);

                        i++;
                    }
                }
                swLiveData.Close();
                fsLiveData.Close();
                //feed the data to amibroker by DataFeeder dll references
                if (_bSymbolPrevDataTaken)
                {
                    DataFeeder.DataFeederCls objDataFeeder = new DataFeederCls();
                    objDataFeeder.fnAddLiveData();
                }
                _bSymbolPrevDataTaken = true;
                _bLiveDataThreadRunning = false;
                
            }
            catch (System.Exception)
            {
                _bLiveDataThreadRunning = false;
                return;
            }
            finally
            {
                if (swLiveData != null)
                {
                    swLiveData.Close();
                }
                if (fsLiveData != null)
                {
                    fsLiveData.Close();
                }
                _bLiveDataThreadRunning = false;
            }
            _bLiveDataThreadRunning = false; 
        }

        private void FeedSingleQuotation(object stateInfo)
        {
            string strQuotation = stateInfo.ToString();
			DataFeeder.DataFeederCls objDataFeeder = new DataFeeder.DataFeederCls();
			objDataFeeder.fnAddSingleQuotation(strQuotation);
        }

        private void cmbRefreshRate_SelectedIndexChanged(object sender, EventArgs e)
        {
            switch (cmbRefreshRate.SelectedIndex)
            {
                case 0 : //" 5 Sec "
                    _timer.Interval = 5000;
                    break;
                case 1 : //"10 Sec"
                    _timer.Interval = 10000;
                    break;
                case 2 : //"15 Sec"
                    _timer.Interval = 15000;
                    break;
                case 3 :	//"20 Sec "
                    _timer.Interval = 20000;
                    break;
            }
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            System.Diagnostics.Process.Start("DataFeederHelp.pdf", "");
        }

        public bool IsThisMarketTime()
        {
            DateTime dtNow = DateTime.Now;
            if ((dtNow.DayOfWeek == DayOfWeek.Saturday) || (dtNow.DayOfWeek == DayOfWeek.Sunday))
                return false ;

            DateTime dtMarketStart = new DateTime(dtNow.Year, dtNow.Month, dtNow.Day, 9, 14, 55);
            DateTime dtMarketEnd = new DateTime(dtNow.Year, dtNow.Month, dtNow.Day, 15, 30, 5);

            if ((dtNow < dtMarketStart) || (dtNow > dtMarketEnd))
            {
                return false;
            }
            return true;
        }

        private void btnRegister_Click(object sender, EventArgs e)
        {
            Registration registrationform = new Registration();
            registrationform.ShowDialog();
        }

        private void ReadWriteStream(Stream readStream, Stream writeStream, int nFileSize)
        {
            int Length = 256;
            Byte[] buffer = new Byte[Length];
            int bytesRead = readStream.Read(buffer, 0, Length);
            while (bytesRead > 0)
            {
                writeStream.Write(buffer, 0, bytesRead);
                bytesRead = readStream.Read(buffer, 0, Length);
            }
            readStream.Close();
            writeStream.Close();
        }

        private void btnTest_Click(object sender, EventArgs e)
        {
        }

        private void btnAddNewStocks_Click(object sender, EventArgs e)
        {
            if (!IsBackfillComplete())
                return;

            if (!_bFullVersion)
            {
                MessageBox.Show("SORRY !!! You can't add new Stocks as \nthis software is running in TRAIL mode.", "CAN'T ADD NEW STOCKS", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            //Pull up the DialogWindow
            _dlgAddNewStock = new AddNewStockDlg();
            _dlgAddNewStock.ShowDialog();

            if (_dlgAddNewStock.DialogResult == DialogResult.OK)
            {
                RefreshListView();
            }
        }

        private void OnRdoDownloadData(object sender, EventArgs e)
        {
            if (rdoAmibroker.Checked)
            {
                btnBackfill1min.Text = "Backfill-1M Data";
                btnBackfill5min.Text = "Backfill-5M Data";
                btnBackfillEOD.Text = "Backfill-EOD Data";
            }
            else
            {
                btnBackfill1min.Text = "Last 1 Day Data";
                btnBackfill5min.Text = "Last 5 Days Data";
                btnBackfillEOD.Text = "End-Of-Day Data";
            }
        }

        /// <summary>
        /// Converts the Full Version of Expiry date string to be compatible with DateTime object representation
        /// </summary>
        /// <param name="strCSVLine">Comma seperated data line in Single String</param>
        /// <returns>DateTime object for Expiry date</returns>
        public DateTime ExpiryDate(string strCSVLine)
        {
            //Split the CSV in data file by delimiter (comma)
            string[] strData = strCSVLine.Split(',');
            _strExpiryDate = strData[2];

            string[] strExpDates = _strExpiryDate.Split('/');
            DateTime dtExpiry = new DateTime(Convert.ToInt32(strExpDates[2]),
                                            Convert.ToInt32(strExpDates[0]),
                                            Convert.ToInt32(strExpDates[1]));
            return dtExpiry;
        }


        public int IsFullVersion(string strCSVLine)
        {
            string[] strData = strCSVLine.Split(',');
            return Convert.ToInt16(strData[3]);
        }

        /// <summary>
        /// Checks whether the serial code is listed in the license file
        /// and remembers the index of the registered user
        /// </summary>
        /// <param name="strSerialCode">Serial code of this machine</param>
        /// <returns>true if the serial code is registered</returns>
        public bool IsSerialCodeRegistered(string strSerialCode)
        {
            string[] strData;
            string strRegCode = "";
            int nIndex = 0;

            foreach (string strLine in _newLicList)
            {
                strData = strLine.Split(',');
                strRegCode = strData[1];

                if (strSerialCode.CompareTo(strRegCode) == 0)
                {
                    _nRegIndex = nIndex;
                    return true;
                }
                nIndex++;
            }
            return false;
        }

        /// <summary>
        /// Reads the license file from the license server into the license list
        /// and puts its first line to a string Array
        /// </summary>
        /// <returns></returns>
        public bool ReadSLDataFeederFile()
        {
            _newLicList.Clear();

            string strURLtoGetData = "http://www.quotara.example/SLDataFeeder/SLDataFeederLic.csv";

            string str = "";

            try
            {
                WebClient webReqDownload = new WebClient();
                Stream webReadStream = webReqDownload.OpenRead(strURLtoGetData);
                StreamReader srLine = new StreamReader(webReadStream);
                string strLine = "";
                while ((strLine = srLine.ReadLine()) != null)
                {
                    _newLicList.Add(strLine);
                }
                webReadStream.Close();
            }
            catch (WebException e)
            {
                _bFileRetrievalValid = false;
                return false;
            }

            str = _newLicList[0];

            _strDFData = str.Split(',');

            if (_strDFData == null)
                return false;
            else
                return true;
        }

        /// <summary>
        /// Check the license file to get valid extra message for Data Feeder, to show
        /// or no message at all
        /// </summary>
        /// <returns>valid flag to show message or not</returns>
        public int IsShowMessageBar()
        {
            return Convert.ToInt16(_strDFData[0]);
        }

        /// <summary>
        /// To get the current Available version for DataFeeder software, from the license file retrieved
        /// </summary>
        /// <returns>current available version in terms of 3 digit format, with no decimal point</returns>
        public int GetCurrVerAvailable()
        {
            return Convert.ToInt32(_strDFData[1]);
        }

        /// <summary>
        /// To get "Important message",from the license file retrieved
        /// </summary>
        /// <returns>The string value of Message from the license file</returns>
        public string GetMessage()
        {
            return _strDFData[2];
        }

        /// <summary>
        /// Checks the license of the specified CSV line is expired or not 
        /// </summary>
        /// <param name="strCSVLine">CSV line of the registered user that need to be checked is it expired or not </param>
        /// <returns>boolean response determines whether the software is available for current time or not</returns>
        public bool IsSoftwareExpired(string strCSVLine)
        {
            string strCurrDate = "";
            string strCurrLine = "";
            if (_bFileRetrievalValid)		//Check for an valid file retrieval
            {
                DateTime dtExpDate = ExpiryDate(strCSVLine);	//Get the Expiry Date from a CSV line


                //Get the quotes from Yahoo on current date
                string strURLtoGetData = "http://download.finance.yahoo.com/d/quotes.csv?s=^NSEI&f=d1";
                try
                {
                    WebClient webReqDownload = new WebClient();
                    Stream webReadStream = webReqDownload.OpenRead(strURLtoGetData);
                    StreamReader srLine = new StreamReader(webReadStream);
                    while ((strCurrLine = srLine.ReadLine()) != null)
                    {
                        strCurrDate += strCurrLine;
                    }
                    webReadStream.Close();
                    _bInternetConnectionDetected = true;
                }
                catch (WebException e)
                {
                    _bInternetConnectionDetected = false;
                    return true;
                }

                strCurrDate = strCurrDate.Replace('"', ' ');
                strCurrDate = strCurrDate.Trim();

                string[] strSplitDates = strCurrDate.Split('/');
                DateTime dtCurrDate = new DateTime(Convert.ToInt32(strSplitDates[2]),
                                    Convert.ToInt32(strSplitDates[0]),
                                    Convert.ToInt32(strSplitDates[1]));

                if (dtCurrDate >= dtExpDate)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            else
                return true;
        }
    }
}
