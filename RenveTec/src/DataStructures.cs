using System;
using System.Data.OleDb;

namespace RenveTec
{
    // Kind of bars a backfill downloads; fnAddQuotationsforBackFillNew takes EOD's format for 2
    public enum BackfillDataType
    {
        ONEMIN,
        FIVEMIN,
        EOD
    }

    // One row of the stock list
    public struct StockData
    {
        public string strStockName;
        public string strIndexName;
        public bool bChecked;

        public StockData(string strStockName, string strIndexName, bool bChecked)
        {
            this.strStockName = strStockName;
            this.strIndexName = strIndexName;
            this.bChecked = bChecked;
        }
    }

    // Last price and volume of a symbol in the live feed
    public struct SymbolData
    {
        public string strIndexName;
        public string strPrevPrice;
        public long lPrevVolume;
    }

    // What a thread needs to store a ticked or unticked stock
    public struct ThreadData
    {
        public OleDbConnection DBConnection;
        public StockData stkData;
    }

    // What a backfill thread needs to download one symbol
    public struct ThreadBackfillData
    {
        public string strStockName;
        public string strIndexName;
        public BackfillDataType bfDataType;
        public DateTime startDate;
        public DateTime endDate;
    }
}
