''' <summary>
''' Drives a stock database through the Broker.Application automation object. Each function except
''' parseCsv creates its own instance and calls RefreshAll after changing stocks or quotation bars,
''' so no state is kept between calls. Ticker lists arrive as comma-separated text split by
''' parseCsv, and quotation data arrives as records separated by "*" with comma-separated fields.
''' Every ticker lookup matches case-insensitively, either as given or with ".NS" appended, so a
''' stored "TCS.NS" answers to "TCS". The import functions instead hand a data file and a format
''' file to the application's Import method and return its result.
''' </summary>
Public Class DataFeederCls

Function fnDeleteAllStocks() As Integer
    Dim aap, aps
    Dim i As Integer
    Dim Count
    
    aap = CreateObject("Broker.Application")   ' Open AmiBroker 
    aps = aap.Stocks                           ' Get stock collection
    
    Count = aps.Count
    ' Removing index 0 Count times empties the collection, because each removal shifts the
    ' remaining stocks down; Count is read once before the loop.
    For i = 0 To Count - 1
        aps.Remove(0)
    Next
    
    aap.RefreshAll
    fnDeleteAllStocks = 0
End Function


Function fnDeleteStocksForSync(strTicker As String) As Integer
    Dim aap, aps, ast
    Dim FoundFlag As Boolean
    Dim tickers() As String
    
    aap = CreateObject("Broker.Application")   ' Open AmiBroker 
    aps = aap.Stocks                           ' Get stock collection
    ' An empty ticker string gives an empty array whose UBound is -1, so the inner loop never runs
    ' and every stock is removed.
    tickers = parseCsv(strTicker)
    Dim iApsCnt
    Dim index, i, j As Integer
    iApsCnt = aps.Count

    index = 0
    ' The loop runs once per original stock, and index advances only past kept stocks, because
    ' removing at index moves the next stock into that slot. Example: stocks A, B, C with list
    ' "A,C" keep A (index becomes 1), remove B, then C sits at index 1 and is kept.
    For i = 0 To iApsCnt - 1
        FoundFlag = False
        ast = aps(index)
        For j = 0 To UBound(tickers)
            Dim tempTicker As String
            tempTicker = tickers(j)
            ' A stock is kept if it is stored as listed or with ".NS" appended, as fnAddStocks
            ' counts it. For example, "TCS" keeps a stored "TCS.NS".
            If StrComp(tempTicker, ast.Ticker, vbTextCompare) = 0 Then
                FoundFlag = True
            ElseIf StrComp(tempTicker & ".NS", ast.Ticker, vbTextCompare) = 0 Then
                FoundFlag = True
            End If
            If FoundFlag Then
                index = index + 1
                Exit For
            End If
        Next
        If Not FoundFlag Then
            aps.Remove(index)
        End If
    Next
    
    
    aap.RefreshAll
    aap.RefreshAll
    
    
    fnDeleteStocksForSync = 0
End Function

Function fnAddStocks(strTicker As String) As Integer
    Dim aap, aps, ast
    Dim FoundFlag As Boolean
    Dim tickers() As String
    
    aap = CreateObject("Broker.Application")   ' Open AmiBroker 
    aps = aap.Stocks                           ' Get stock collection
    tickers = parseCsv(strTicker)
    Dim i, j As Integer
    For i = 0 To UBound(tickers)
        Dim tempTicker As String
        Dim tempTickerNS As String
        tempTicker = tickers(i)
        tempTickerNS = tempTicker & ".NS"
        FoundFlag = False
        ' aps.Count is read each time this inner loop starts, so a ticker added for an earlier
        ' list entry is found again and a ticker repeated in the list is added once.
        For j = 0 To aps.Count - 1
            ast = aps(j)
            If StrComp(tempTicker, ast.Ticker, vbTextCompare) = 0 Then
                FoundFlag = True
            ElseIf StrComp(tempTickerNS, ast.Ticker, vbTextCompare) = 0 Then
                FoundFlag = True
            End If
            If FoundFlag Then
                Exit For
            End If
        Next
        If Not FoundFlag Then
            ' The ticker is added exactly as listed, without the ".NS" suffix.
            aps.Add(tickers(i))
        End If
    Next
    
    aap.RefreshAll
    fnAddStocks = 0
End Function



''' <summary>
''' Splits one line on commas and trims each field. A field starting with a quote takes the text up
''' to the next quote. Blank input never enters the loop and returns an empty array.
''' </summary>
Function parseCsv(ByVal lineIn As String) As String()

Dim retVal(-1) As String, strIn As String
Dim j As Integer, iCounter As Integer
   
    iCounter = 0

    strIn = Trim$(lineIn)

    Do While Len(strIn)  ''Parse Each line one by one till end of first line
    
        ReDim Preserve retVal(iCounter)     ''expand array by 1
        
        ' A field opening with a quote takes the text between that quote and the next one.
        If Mid$(strIn, 1, 1) = """" Then
            retVal(iCounter) = Mid$(strIn, 2, InStr(2, strIn, """") - 2)
        ElseIf InStr(strIn, ",") Then
            retVal(iCounter) = Mid$(strIn, 1, InStr(strIn, ",") - 1)
        Else
            retVal(iCounter) = strIn
        End If
        ' Or 1 keeps the start position at least 1 when the field is empty. Example: "AB,CD" gives
        ' field "AB" of length 2, 2 Or 1 is 3, the comma is found at 3 and the rest becomes "CD".
        j = InStr(Len(retVal(iCounter)) Or 1, strIn, ",")
        
        If j Then
            strIn = Trim$(Mid$(strIn, j + 1))
        Else
            strIn = ""
        End If
        iCounter = iCounter + 1
        
    Loop
    
       
    parseCsv = retVal
            
End Function

Function fnAddQuotationsforDataDownload(strStockName As String, strCSVData As String) As Integer

    Dim aap, ast, aps, aq, qt
    Dim strRecord() As String, strField() As String, Recmax As Long
    Dim i, j As Integer
    Dim iStockIndex As Integer
    Dim bFoundFlag As Boolean
    Dim strStockNameNS As String
    
    
    bFoundFlag = False
    aap = CreateObject("Broker.Application")   ' Open AmiBroker
    aps = aap.Stocks     ''add extra .NS for yahoo stocks
    ' If no stock matches, bFoundFlag stays False and the record loop below adds nothing.
    For i = 0 To aps.Count - 1
        ast = aps(i)
        strStockNameNS = strStockName & ".NS"
        If StrComp(strStockName, ast.Ticker, vbTextCompare) = 0 Then
            iStockIndex = i
            bFoundFlag = True
            Exit For
        ElseIf StrComp(strStockNameNS, ast.Ticker, vbTextCompare) = 0 Then
            iStockIndex = i
            bFoundFlag = True
            Exit For
        End If
    Next
    
    strRecord = Split(strCSVData, "*")                      ' parse records
    Recmax = UBound(strRecord)
    For j = 0 To Recmax
        ' Fields are read as date, open, high, low, close, volume; Val turns unreadable text into
        ' 0.
        strField = Split(strRecord(j), ",")                 ' parse fields
        If bFoundFlag = True Then
            aq = aps(iStockIndex)
            qt = aq.Quotations.Add(strField(0))
            qt.Open = Val(strField(1))
            qt.Close = Val(strField(4))
            qt.High = Val(strField(2))
            qt.Low = Val(strField(3))
            qt.Volume = Val(strField(5))
        End If
        ' RefreshAll runs once per record, even when the stock was not found.
        aap.RefreshAll
    Next

    fnAddQuotationsforDataDownload = 0
End Function

Function fnAddQuotationsforBackFill(strStockName As String, strCSVData As String) As Integer

    Dim aap, ast, aps, aq, qt
    Dim strRecord() As String, strField() As String, Recmax As Long
    Dim i, j As Integer
    Dim iStockIndex As Integer
    Dim bFoundFlag As Boolean
    Dim Recordtime As Long
    Dim RecordDate As Date
    Dim strStockNameNS As String
    
    aap = CreateObject("Broker.Application")
    aps = aap.Stocks        ''add extra .NS for yahoo stocks
    bFoundFlag = False
    For i = 0 To aps.Count - 1
        ast = aps(i)
        strStockNameNS = strStockName & ".NS"
        If StrComp(strStockName, ast.Ticker, vbTextCompare) = 0 Then
            iStockIndex = i
            bFoundFlag = True
            Exit For
        ElseIf StrComp(strStockNameNS, ast.Ticker, vbTextCompare) = 0 Then
            iStockIndex = i
            bFoundFlag = True
            Exit For
        End If
    Next
    
    strRecord = Split(strCSVData, "*")                      ' parse records
    Recmax = UBound(strRecord)
    ' The last "*"-separated piece is not read; for example "r1*r2*" splits into three pieces and
    ' only r1 and r2 are stored.
    For j = 0 To Recmax - 1
        strField = Split(strRecord(j), ",")
        ' 19800 seconds is five hours thirty minutes, so an epoch value of 0 becomes 05:30 on the
        ' base day passed to DateAdd.
        Recordtime = CLng(strField(0)) + 19800  ''add 19800 seconds as epochime is of this value less than indian time.
        RecordDate = DateAdd("s", Recordtime, "01/01/1970")
        If bFoundFlag = True Then
            aq = aps(iStockIndex)
            qt = aq.Quotations.Add(RecordDate)
            ' This record layout is time, close, high, low, open, volume, unlike the download
            ' layout, where open comes second.
            qt.Open = Val(strField(4))
            qt.Close = Val(strField(1))
            qt.High = Val(strField(2))
            qt.Low = Val(strField(3))
            qt.Volume = Val(strField(5))
        End If
        aap.RefreshAll
    Next


    fnAddQuotationsforBackFill = 0
End Function


Function fnAddQuotationsforBackFillNew(strFileName As String, nBackfillType As Integer) As Integer

    Dim aap As Object

    aap = CreateObject("Broker.Application")
                      ' Open AmiBroker
    If nBackfillType = 2 Then
        fnAddQuotationsforBackFillNew = aap.Import(0, strFileName, "C:\GarnoNorDF\AmiBrokerDB\EODData.format")
    Else
        fnAddQuotationsforBackFillNew = aap.Import(0, strFileName, "C:\GarnoNorDF\AmiBrokerDB\DataFeeder.format")
    End If
   
    aap.RefreshAll
        
End Function


Function fnAddLiveData() As Integer

    Dim aap As Object

    aap = CreateObject("Broker.Application")
                      ' Open AmiBroker
    fnAddLiveData = aap.Import(0, "C:\GarnoNorDF\AmiBrokerDB\LiveData.txt", "C:\GarnoNorDF\AmiBrokerDB\DFLiveData.format")
   
    aap.RefreshAll
        
End Function

Function fnAddQuotations(strCSVData As String) 

    Dim aap, ast, aps, aq, qt
    Dim bFoundFlag As Boolean
    Dim iStockIndex As Integer
    Dim tempData() As String
    Dim strRecord() As String
    Dim RecMax As Long
    Dim i, j As Integer
    Dim tempStock As String
    Dim tempStockNS As String
    
    
    bFoundFlag = False
    aap = CreateObject("Broker.Application")   ' Open AmiBroker 
    aps = aap.Stocks        ''add extra .NS for yahoo stocks
    
    tempData = Split(strCSVData, "*")                      ' parse records
    RecMax = UBound(tempData)
    For i = 0 To RecMax
        ' The flag is reset per record so a stock index from an earlier record is never reused.
        bFoundFlag = False
        strRecord = Split(tempData(i), ",")
        For j = 0 To aps.Count - 1
            ast = aps(j)
            tempStock = strRecord(0)
            tempStockNS = tempStock & ".NS"
            If StrComp(tempStock, ast.Ticker, vbTextCompare) = 0 Then
                iStockIndex = j
                bFoundFlag = True
                Exit For
            ElseIf StrComp(tempStockNS, ast.Ticker, vbTextCompare) = 0 Then
                iStockIndex = j
                bFoundFlag = True
                Exit For
            End If
        Next
        If bFoundFlag = True Then
            aq = aps(iStockIndex)
            ' Each bar is stamped with the current time, and since a record carries no range, High
            ' and Low come from open and close. Example: open 100, close 95 gives High 100, Low
            ' 95.
            qt = aq.Quotations.Add(Now)
            qt.Open = Val(strRecord(1))     ''Assume that open, close and volume will always be present
            qt.Close = Val(strRecord(2))
            If qt.Open >= qt.Close Then
                qt.High = qt.Open
                qt.Low = qt.Close
            Else
                qt.High = qt.Close
                qt.Low = qt.Open
            End If
            qt.Volume = Val(strRecord(3))
        End If
    Next
    ' One refresh covers all records, unlike the download and backfill functions, which refresh
    ' per record.
    aap.RefreshAll
        
    fnAddQuotations = 0
End Function


Function fnAddSingleQuotation(strCSVData As String) 
    Dim aap, ast, aps, aq, qt
    Dim bFoundFlag As Boolean
    Dim iStockIndex As Integer
    Dim strRecord() As String
    Dim j As Integer
    Dim tempStock As String
    Dim tempStockNS As String
    
    
    bFoundFlag = False
    aap = CreateObject("Broker.Application")   ' Open AmiBroker 
    aps = aap.Stocks        ''add extra .NS for yahoo stocks
    
    ' The whole string is one record (ticker, open, close, volume); no "*" splitting is done.
    strRecord = Split(strCSVData, ",")  
    For j = 0 To aps.Count - 1
        ast = aps(j)
        tempStock = strRecord(0)
        tempStockNS = tempStock & ".NS"
        If StrComp(tempStock, ast.Ticker, vbTextCompare) = 0 Then
            iStockIndex = j
            bFoundFlag = True
            Exit For
        ElseIf StrComp(tempStockNS, ast.Ticker, vbTextCompare) = 0 Then
            iStockIndex = j
            bFoundFlag = True
            Exit For
        End If
    Next
    If bFoundFlag = True Then
        aq = aps(iStockIndex)
        qt = aq.Quotations.Add(Now)
        qt.Open = Val(strRecord(1))     ''Assume that open, close and volume will always be present
        qt.Close = Val(strRecord(2))
        If qt.Open >= qt.Close Then
            qt.High = qt.Open
            qt.Low = qt.Close
        Else
            qt.High = qt.Close
            qt.Low = qt.Open
        End If
        qt.Volume = Val(strRecord(3))
    End If

    aap.RefreshAll
        
    fnAddSingleQuotation = 0
End Function

End Class
