' Each test runs a DataFeederCls function against the AmiBroker stand-in (stubs/AmiBroker) and
' looks at what it holds. The stand-in keeps one database per process, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class DataFeederClsTests
    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so df is not shared between tests.
    ''' </summary>
    ReadOnly df As New DataFeederCls()
    ''' <summary>
    ''' Folder that the Import-based functions read their format files and LiveData.txt from, so
    ''' test input files must be written here.
    ''' </summary>
    Const Db = "C:\GarnoNorDF\AmiBrokerDB\"

    ' Empties AmiBroker's database, then adds the given symbols.
    Shared Sub Fresh(ParamArray tickers() As String)
        Dim s = CreateObject("Broker.Application").Stocks
        ' Always removes index 0, because each removal shifts the remaining stocks down.
        Do While s.Count > 0 : s.Remove(0) : Loop
        For Each t In tickers : s.Add(t) : Next
    End Sub

    Shared Function Tickers() As String
        Dim s = CreateObject("Broker.Application").Stocks, r = ""
        ' Joins tickers with spaces in collection order, and Trim drops the leading space, so an
        ' empty collection gives "".
        For i = 0 To s.Count - 1 : r &= " " & s(i).Ticker : Next
        Return r.Trim()
    End Function

    Shared Function Quotes(ticker As String) As Object
        Dim s = CreateObject("Broker.Application").Stocks
        For i = 0 To s.Count - 1
            ' Returns Nothing when no ticker matches.
            If s(i).Ticker = ticker Then Return s(i).Quotations
        Next
        Return Nothing
    End Function

    ' "date time open high low close volume"
    Shared Function Row(q As Object) As String
        ' InvariantCulture keeps "." as the decimal point, so strings such as 98.5 compare the
        ' same under any locale.
        Return String.Format(CultureInfo.InvariantCulture, "{0:yyyy-MM-dd HH:mm:ss} {1} {2} {3} {4} {5}",
                             q.Date, q.Open, q.High, q.Low, q.Close, q.Volume)
    End Function

    <Fact> Sub AddStocks()
        Fresh("TCS.NS", "acc")
        ' "TCS" matches the stored "TCS.NS", "ACC" matches "acc" regardless of case, and " INFY"
        ' is trimmed, so INFY is the only ticker added.
        df.fnAddStocks("TCS,ACC, INFY")
        Assert.Equal("acc INFY TCS.NS", Tickers())
    End Sub

    <Fact> Sub DeleteStocksForSync()
        Fresh("A", "B.NS", "C", "D")
        ' "c" keeps C and "B" keeps B.NS; D is not listed and is removed, while X is not stored
        ' and changes nothing.
        df.fnDeleteStocksForSync("c,A,B,X")
        Assert.Equal("A B.NS C", Tickers())
    End Sub

    <Fact> Sub DeleteAllStocks()
        Fresh("A", "B", "C")
        df.fnDeleteAllStocks()
        Assert.Equal("", Tickers())
    End Sub

    <Fact> Sub ParseCsv()
        Assert.Equal({"A", "B C", "D"}, df.parseCsv("  A, B C,""D"" "))
        Assert.Empty(df.parseCsv(" "))
    End Sub

    <Fact> Sub AddQuotationsforDataDownload()
        Fresh("INFY.NS", "TCS")
        ' Dates are read month first, and the records arrive newest first, yet q(0) is the older
        ' day.
        df.fnAddQuotationsforDataDownload("INFY", "07/02/2008,100,102,99,101.5,5000*07/01/2008,98,99,97,98.5,4000")
        Dim q = Quotes("INFY.NS")
        Assert.Equal(2, q.Count)
        Assert.Equal("2008-07-01 00:00:00 98 99 97 98.5 4000", Row(q(0)))
        Assert.Equal("2008-07-02 00:00:00 100 102 99 101.5 5000", Row(q(1)))
        Assert.Equal(0, Quotes("TCS").Count)
    End Sub

    <Fact> Sub AddQuotationsforBackFill()
        Fresh("NIFTY.NS")
        ' 1215000000 plus 19800 s is 2008-07-02 17:30:00; the record after the last "*" is never
        ' read, so Count is 1.
        df.fnAddQuotationsforBackFill("nifty", "1215000000,101.5,102,100,100.5,700*1215000060,1,1,1,1,1")
        Dim q = Quotes("NIFTY.NS")
        Assert.Equal(1, q.Count)
        Assert.Equal("2008-07-02 17:30:00 100.5 102 100 101.5 700", Row(q(0)))
    End Sub

    <Theory>
    <InlineData(0, "07/02/2008,09:15:00,4000.5,4010,3990,3995,1200", "2008-07-02 09:15:00 3995 4010 3990 4000.5 1200")>
    <InlineData(2, "16:00:00,2008/07/02,700,710,690,705,9000,705", "2008-07-02 16:00:00 700 710 690 705 9000")>
    Sub AddQuotationsforBackFillNew(type As Integer, line As String, expected As String)
        Fresh()
        File.WriteAllText(Db & "NIFTY.txt", line & vbLf)
        ' The expected rows show that type 0 reads close before open, and type 2 reads time before
        ' date.
        Assert.Equal(0, df.fnAddQuotationsforBackFillNew(Db & "NIFTY.txt", type))
        Assert.Equal(expected, Row(Quotes("NIFTY")(0)))
        Assert.NotEqual(0, df.fnAddQuotationsforBackFillNew(Db & "NoSuchFile.txt", type))
    End Sub

    <Fact> Sub AddLiveData()
        Fresh("ACC")
        File.WriteAllText(Db & "LiveData.txt", "ACC,07/02/2008,10:01:00,705,706,704,704.5,300" & vbLf &
                                               "NEW,07/02/2008,10:01:00,10,11,9,9.5,20" & vbLf)
        Assert.Equal(0, df.fnAddLiveData())
        Assert.Equal("2008-07-02 10:01:00 704.5 706 704 705 300", Row(Quotes("ACC")(0)))
        ' The import also creates NEW, which was not stored before.
        Assert.Equal("ACC NEW", Tickers())
    End Sub

    <Fact> Sub AddQuotations()
        Fresh("ACC.NS", "TCS")
        df.fnAddQuotations("acc,101,99,500*TCS,50,52.5,60*XYZ,1,2,3")
        ' Open 101 is at least close 99, so high is 101 and low is 99; XYZ is not stored and is
        ' neither filled nor added.
        Assert.EndsWith(" 101 101 99 99 500", Row(Quotes("ACC.NS")(0)))
        Assert.EndsWith(" 50 52.5 50 52.5 60", Row(Quotes("TCS")(0)))
        Assert.Equal("ACC.NS TCS", Tickers())
    End Sub

    <Fact> Sub AddSingleQuotation()
        Fresh("INFY.NS")
        df.fnAddSingleQuotation("infy,1500.5,1510,42")
        ' Open 1500.5 is below close 1510, so high takes the close and low takes the open.
        Assert.EndsWith(" 1500.5 1510 1500.5 1510 42", Row(Quotes("INFY.NS")(0)))
    End Sub
End Class
