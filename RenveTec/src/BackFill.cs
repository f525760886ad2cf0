using System;
using System.Collections;
using System.Net;
using System.IO;
using System.Runtime.Serialization.Json;
using System.Threading;
using DataFeeder;
using System.Globalization;


namespace RenveTec
{
    /// <summary>
    /// Downloads one stock's bars per call and writes them to a text file, or to a temporary file
    /// handed to DataFeederCls. Meant to run once per stock on worker threads, all sharing one
    /// instance count.
    /// </summary>
    public class BackFill
    {
        // Used to manage the amount of thread active
        private ManualResetEvent _doneEvent;

        // Used to cookie for the HTTP Requests
        private static RequestWithCookie _reqCookie = new RequestWithCookie("http://chartapi.finance.yahoo.com");

        // Class variable used in several methods
        private static readonly DateTime _offset = new DateTime(1970, 1, 1);

        // Used to know if have to write in Amibroker DB or in Notepad
        private Boolean _bAmibroker;

        // Used to count the threads not yet completed
        private static int _numberOfThreadsNotYetCompleted = 0;

        //Constructor
        public BackFill(ManualResetEvent doneEvent, int maxThread, Boolean bAmibroker)
        {
            // The pending-thread count is static, so every new BackFill resets it for all threads.
            // Only one batch can be in flight, and maxThread must equal the number of BackfillData
            // calls queued.
            BackFill._numberOfThreadsNotYetCompleted = maxThread;
            _doneEvent = doneEvent;
            _bAmibroker = bAmibroker;
        }

        // Main method called in the Threads
        public void BackfillData(object stateInfo)
        {

            // stateInfo must be a ThreadBackfillData; the cast throws on anything else.
            ThreadBackfillData tbfd = (ThreadBackfillData)stateInfo;
            String strStockName = tbfd.strStockName;
            String strIndexName = tbfd.strIndexName;
            BackfillDataType bfDataType = tbfd.bfDataType;

            String strBaseUrl = "";
            int intOffset = 0;

            // Default path to historical data of Intraday and One Day
            String OutputPath = "C:\\GarnoNorDF\\";


            // In AmiBroker mode every data type shares one folder, so the file name depends only
            // on the stock.
            if (_bAmibroker == true)
            {
                // If the data have to be sent to Amibroker
                // It's a temporary file
                OutputPath = OutputPath + "AmiBrokerDB\\";
            }

            // Each feed gets its own URL, header size and, for text output, its own subfolder.
            switch (bfDataType)
            {
                case BackfillDataType.ONEMIN:
                    strBaseUrl = "http://chartapi.finance.yahoo.com/instrument/1.0/" + strIndexName + "/chartdata;type=quote;range=1d/csv/";
                    intOffset = 17;
                    if (_bAmibroker == false)
                    {
                        OutputPath = OutputPath + "ONEDAY\\";
                    }
                    break;
                case BackfillDataType.FIVEMIN:
                    strBaseUrl = "http://chartapi.finance.yahoo.com/instrument/1.0/" + strIndexName + "/chartdata;type=quote;range=5d/csv/";
                    intOffset = 22;
                    if (_bAmibroker == false)
                    {
                        OutputPath = OutputPath + "FIVEDAYS\\";
                    }
                    break;
                case BackfillDataType.EOD:
                    strBaseUrl = @"http://ichart.finance.yahoo.com/table.csv?s=" + strIndexName + "&d=" + Convert.ToString(tbfd.endDate.Month) + "&e=" + Convert.ToString(tbfd.endDate.Day) + "&f=" + Convert.ToString(tbfd.endDate.Year) + "&g=d&a=" + Convert.ToString(tbfd.startDate.Month) + "&b=" + Convert.ToString(tbfd.startDate.Day) + "&c=" + Convert.ToString(tbfd.startDate.Year) + "&ignore=.csv";
                    intOffset = 1;
                    if (_bAmibroker == false)
                    {
                        OutputPath = OutputPath + "EOD\\";
                    }
                    break;
            }

            // One file per stock, so threads for different stocks never touch the same file.
            OutputPath = OutputPath + strStockName + ".txt";

            try
            {

                // Create the request, with cookie
                HttpWebRequest req = _reqCookie.CreateRequest(strBaseUrl);
                // Set the Method property to 'GET' to request data from the URI.
                req.Method = "GET";

                // Get the response.
                HttpWebResponse httpResponse = (HttpWebResponse)req.GetResponse();

                // Get the stream containing content returned by the server.
                Stream dataStream = httpResponse.GetResponseStream();

                Boolean bNewFile = false;

                // Delete if the file exists 
                if (System.IO.File.Exists(OutputPath) == true)
                {
                    // Any previous file is removed, so the append below always starts an empty
                    // file.
                    System.IO.File.Delete(OutputPath);
                }

                // String used to specify the non-US format of the 
                // DateTime
                IFormatProvider provider = new System.Globalization.CultureInfo("en-US", true);

                // Default DateTime to know the last line in the Intraday files
                String strDate = "1/1/2000 00:00:00";
                // Parse the DateTime
                DateTime LastDateTime = System.DateTime.Parse(strDate, provider, DateTimeStyles.NoCurrentDateDefault);



                // Set once the first row newer than the last DateTime is found
                Boolean bStepOneStart = false;

                if (bfDataType != BackfillDataType.EOD)
                {
                    if (bNewFile == true)
                    {

                        TextReader OldFile = new StreamReader(OutputPath);

                        ArrayList alLines = new ArrayList();
                        String strLine;

                        while ((strLine = OldFile.ReadLine()) != null)
                        {
                            alLines.Add(strLine);
                        }

                        if (alLines.Count < 1)
                        {
                            return;
                        }

                        String strLastLine = (String)(alLines[alLines.Count - 1]);

                        // Parse the last line of the old file
                        String[] strSubstring = strLastLine.Split(new Char[] { ',' });

                        // Format the string with the exactly Format
                        String DateTimeToConvert = strSubstring[0] + " " + strSubstring[1];
                        // Parse the string 
                        LastDateTime = System.DateTime.Parse(DateTimeToConvert, provider, DateTimeStyles.NoCurrentDateDefault);

                        OldFile.Close();
                    }
                }
                // Open the Intraday data file, for append
                FileStream fsCreateData;

                // Append on a just-deleted path creates the file fresh.
                fsCreateData = new FileStream(OutputPath, System.IO.FileMode.Append, System.IO.FileAccess.Write);
                // File reader to retrieve the data received
                TextReader twFileReaderFromWeb = new StreamReader(dataStream);
                // File writter to write the data in the data file
                StreamWriter swFileWriterDataFile = new StreamWriter(fsCreateData);

                String strReadLine;

                int intReadLines = 0;
                // Read the data until the EOF
                // Do not take the Yahoo Header
                while (intReadLines < intOffset && (strReadLine = twFileReaderFromWeb.ReadLine()) != null)
                {
                    intReadLines++;
                }

                if (bfDataType == BackfillDataType.EOD)
                {
                    // For EOD just dump all the data
                    while ((strReadLine = twFileReaderFromWeb.ReadLine()) != null)
                    {
                        // Dashes in the date become slashes, and a fixed 16:00:00 time is put in
                        // front of each daily row.
                        strReadLine = strReadLine.Replace('-', '/');
                        strReadLine = "16:00:00," + strReadLine;
                        swFileWriterDataFile.WriteLine(strReadLine);
                    }
                }
                else
                {
                    // For Intraday convert the unix time to DateTime
                    while ((strReadLine = twFileReaderFromWeb.ReadLine()) != null)
                    {

                        // Split the string with the offset like the first string
                        // and the full timestamp in unix
                        String[] strValuesSplit = strReadLine.Split(new Char[] { ',' });

                        // If it's a partial update only push the delta (values newest than
                        // last DateTime
                        if (bNewFile == true)
                        {
                            if (bStepOneStart == false)
                            {
                                // Format the string exactly as needed

                                String DateTimeToConvert = GetDateTimeFromOffset(Convert.ToInt32(strValuesSplit[0]));
                                // Parse the string 
                                DateTime ThisDateTime = System.DateTime.Parse(DateTimeToConvert, provider, DateTimeStyles.NoCurrentDateDefault);

                                if (ThisDateTime > LastDateTime)
                                {
                                    bStepOneStart = true;
                                }
                                else
                                {
                                    continue;
                                }
                            }
                        }

                        // Write the data in the data file
                        swFileWriterDataFile.WriteLine(GetDateTimeFromOffset(Convert.ToInt32(strValuesSplit[0])) + strReadLine.Substring(strReadLine.IndexOf(',')));
                    }
                }

                // And close everything
                swFileWriterDataFile.Close();
                twFileReaderFromWeb.Close();
                dataStream.Close();
                fsCreateData.Close();

            }
            catch (WebException)
            {
                // No Data available do not do anything
            }

            // Runs even after a failed download, and the temporary file is removed once the
            // quotations are loaded.
            if (_bAmibroker == true)
            {
                DataFeederCls DFCls = new DataFeederCls();
                DFCls.fnAddQuotationsforBackFillNew(OutputPath, (int)bfDataType);

                // A failed delete is ignored, so the thread still reaches the count below.
                try
                {
                    if (System.IO.File.Exists(OutputPath) == true)
                    {
                        System.IO.File.Delete(OutputPath);
                    }
                }
                catch(Exception)
                {}
            }

            // Interlocked keeps the shared count exact across threads. Only the thread that brings
            // it to zero sets the event.
            if (Interlocked.Decrement(ref _numberOfThreadsNotYetCompleted) == 0)
            {
                _doneEvent.Set();
            }
        }

        // Format the String of DateTime in the culture format
        private String GetDateTimeFromOffset(Int64 secondsFromOffset)
        {
            // Seconds scaled to milliseconds in 64-bit, so any Int32 input fits.
            DateTime converted = _offset.AddMilliseconds(secondsFromOffset * 1000);

            // The invariant culture gives "MM/dd/yyyy HH:mm:ss". Replacing the space makes the
            // date and time two CSV fields.
            System.Globalization.CultureInfo oCI = new System.Globalization.CultureInfo("");
            // _offset is unspecified in kind, so ToLocalTime treats it as UTC and shifts it to the
            // machine's zone.
            String convertedTime = Convert.ToString(converted.ToLocalTime(), oCI);
 
            convertedTime = convertedTime.Replace(' ', ',');
            return convertedTime;
        }
    }
}
