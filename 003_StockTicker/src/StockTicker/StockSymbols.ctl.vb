' A scrolling stock ticker user control. A worker thread fetches quotes for the symbol list over
' HTTP as CSV, and the UI thread measures the quotes and paints them as a strip that moves one
' pixel left on each repaint. Load reads the symbols from the per-user settings store, creates the
' events, and starts the worker and the timers. Timer1, FailedConnectTimer, the symbol dialog and
' CheckStockSymbols wake the worker through m_ChkStock. OnHandleDestroyed stops the worker through
' m_StopChkStock before it saves. The symbol list, the flags and the events are Shared, and the
' list is guarded by locking on the control's Name string.
Option Strict On
Namespace Stockticker
Public Class StockSymbols

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_StockThread As System.Threading.Thread
    ''' <summary>
    ''' Shared by every instance of the control; the worker reads it and the UI thread paints it.
    ''' </summary>
    Private Shared m_Stocks As New Stocks
    Private Shared m_bStockUpdated As Boolean = False
    Private Shared m_bStockEdit As Boolean = False
    Private Const NOT_CONNECTED As String = "...No Internet Connection..."
    ''' <summary>
    ''' Cleared when a request fails, which makes Paint show NOT_CONNECTED and run
    ''' FailedConnectTimer. It starts True, so nothing is shown as disconnected before the first
    ''' fetch.
    ''' </summary>
    Private Shared m_bFeedConnected As Boolean = True

    ''' <summary>
    ''' Writes SymbolCount plus Symbol_1 to Symbol_n, numbered in list order from 1, under the
    ''' assembly name and section Settings, which is the layout LoadControlSettings reads back. Keys
    ''' above the new count, left from a longer earlier list, stay in the store but are never read.
    ''' </summary>
    Private Sub SaveControlSettings()
        Dim i As Integer = 1
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                  "Settings", _
                  "SymbolCount", _
                  CStr(m_Stocks.Count))
        For Each s As Stock In m_Stocks
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                       "Settings", _
                       "Symbol_" & CStr(i), _
                       s.StockSymbol)
            i += 1
        Next

    End Sub

    ''' <summary>
    ''' Reads SymbolCount, which is 0 when absent so nothing is added, then reads Symbol_1 through
    ''' Symbol_n in order and appends each one to the shared list. A missing symbol key is read as
    ''' an empty string and still added. A stored count that is not a number makes CInt throw.
    ''' </summary>
    Private Sub LoadControlSettings()

        Dim s As String
        Dim nSymbolCount As Integer = 0
        Dim i As Integer = 1

        nSymbolCount = CInt(GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                                      "Settings", _
                                      "SymbolCount", "0"))
        Do Until i > nSymbolCount
            s = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                             "Settings", _
                             "Symbol_" & CStr(i), "")
            m_Stocks.Add(s)
            i += 1
        Loop

    End Sub

    ''' <summary>
    ''' m_ChkStock requests a fetch, m_StopChkStock asks the worker to exit, and the worker sets
    ''' m_ChkStockStopped once it has left its loop. Each is manual-reset, so it stays signaled
    ''' until it is reset.
    ''' </summary>
    Private Shared m_ChkStock As System.Threading.ManualResetEvent
    Private Shared m_StopChkStock As System.Threading.ManualResetEvent
    Private Shared m_ChkStockStopped As System.Threading.ManualResetEvent


    Private Shared m_evts(1) As System.Threading.ManualResetEvent   'All the events that the worker thread waits on

    ''' <summary>
    ''' WaitAny returns the index of a signaled event, so the loop runs a pass for index 0 and ends
    ''' for index 1. If both are set, WaitAny returns the lower index. One more pass then runs, and
    ''' because m_ChkStock is reset at the end of each pass, the stop is seen on the next wait.
    ''' </summary>
    Private Sub StockThread()

        Dim s() As String
        Dim objReq As System.Net.HttpWebRequest
        Dim objResp As System.Net.HttpWebResponse
        Dim lineIn As String
        Dim io As System.IO.StreamReader
        Dim URL As String
        Dim stock As Stock
        Dim count As Short

        Do While System.Threading.WaitHandle.WaitAny(m_evts) = 0
            If m_bStockEdit = False Then
                Try
                    ' Paint locks the same Me.Name object around its FailedConnectTimer start and
                    ' stop, and OpenStockSymbolsWindow around its rebuild of the list. The lock is
                    ' held while the list is read, not while the request waits, so Paint never
                    ' waits for the feed.
                    SyncLock Me.Name
                        ' With symbols QQQQ and SPY the final query is
                        ' s=QQQQ&s=SPY&f=sl1c1n&e=.csv. count records whether the list had any
                        ' symbols, so an empty list sends no request.
                        URL = "http://finance.yahoo.com/d/quotes.csv?s="
                        count = 0
                        For Each stock In m_Stocks
                            If count > 0 Then
                                URL = URL & "&s="
                            End If
                            URL = URL & stock.StockSymbol
                            count = CShort(count + 1)
                        Next
                    End SyncLock

                    URL = URL & "&f=sl1c1n&e=.csv"
                    If count > 0 Then
                        ' Set before the request, so a success after earlier failures clears the
                        ' disconnected state. With an empty list the flag keeps its old value.
                        m_bFeedConnected = True
                        Try
                            objReq = CType(System.Net.HttpWebRequest.Create(URL), System.Net.HttpWebRequest)
                            objResp = CType(objReq.GetResponse(), System.Net.HttpWebResponse)
                            ' Response and reader are closed on every path, a failed line's too.
                            Using objResp
                                objResp.GetResponseStream()
                                io = New System.IO.StreamReader(objResp.GetResponseStream())
                                Using io
                                    ' ReadLine waits for data still on its way; Peek would see
                                    ' -1 at the end of each received part.
                                    lineIn = io.ReadLine()
                                    Do While lineIn IsNot Nothing
                                        ' Field 0 is the quoted symbol used to look up the list
                                        ' item, field 1 the last price, field 2 the change and
                                        ' field 3 the quoted issue name. Quotes are stripped from
                                        ' fields 0 and 3.
                                        s = Split(lineIn, ",")
                                        SyncLock Me.Name
                                            stock = m_Stocks.Item(Replace(s(0), """", ""))
                                            stock.IssueName = Replace(s(3), """", "")
                                            stock.LastSalePrice = s(1)
                                            stock.NetChangePct = s(2)
                                        End SyncLock
                                        lineIn = io.ReadLine()
                                    Loop
                                End Using
                            End Using
                        Catch ex As Exception
                            ' A failure in the request or in parsing switches Paint to the
                            ' disconnected message and starts FailedConnectTimer.
                            m_bFeedConnected = False
                        End Try
                    End If
                    m_bStockUpdated = True
                    ' Queues a repaint so new prices show without waiting for Timer2.
                    Invalidate()
                Catch

                End Try
            End If

            ' The UI thread measures, as it paints: libgdiplus' text layout is not safe on two
            ' threads. The worker does not wait for it, since OnHandleDestroyed waits for the worker.
            Me.BeginInvoke(New MethodInvoker(AddressOf MeasureStocks))

            'Control it loop until event is signaled again
            m_ChkStock.Reset()
        Loop
        ' Releases OnHandleDestroyed, which blocks on this event.
        m_ChkStockStopped.Set()
    End Sub

    ''' <summary>
    ''' Stores the drawn width of each field using the same fonts Paint uses, so Paint can lay the
    ''' fields end to end. For widths 40, 30 and 20, a stock's SymbLen is 90. TotSymbLen sums
    ''' SymbLen over the list and is used for the scroll wrap test.
    ''' </summary>
    Private Sub MeasureStocks()
        Dim stock As Stock
        Dim graphs As System.Drawing.Graphics
        graphs = Me.CreateGraphics()
        m_Stocks.TotSymbLen = 0
        For Each stock In m_Stocks
            With stock
                .StockSymbolLen = CInt(graphs.MeasureString(.StockSymbol, fntSymbol).Width)
                .SymbLen = .StockSymbolLen
                .LastSalePriceLen = CInt(graphs.MeasureString(.LastSalePrice, fntLastSalePrice).Width)
                stock.SymbLen += .LastSalePriceLen
                ' The percent width is kept as a string and converted back with CDbl wherever it
                ' is added.
                .NetChangePctLen = CStr(graphs.MeasureString(.NetChangePct, fntPercentChg).Width)
                stock.SymbLen = CInt(stock.SymbLen + CDbl(.NetChangePctLen))
                m_Stocks.TotSymbLen += .SymbLen
            End With
        Next
        graphs.Dispose()
    End Sub

    ''' <summary>
    ''' Asks the worker for a fetch every Timer1 interval, skipped while the hosting form is
    ''' minimized.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If m_frm.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        m_ChkStock.Set()
    End Sub

    ''' <summary>
    ''' Signals the stop event and blocks until the worker confirms, so no fetch is in progress when
    ''' the list is saved. Design mode returns early because Load skips its setup there.
    ''' </summary>
    Protected Overrides Sub OnHandleDestroyed(ByVal e As System.EventArgs)
        If Me.DesignMode = True Then Exit Sub

        m_StopChkStock.Set()
        m_ChkStockStopped.WaitOne()

        If Me.m_bSaveControlSettings = True Then
            SaveControlSettings()
        End If
        MyBase.OnHandleDestroyed(e)

    End Sub

    ''' <summary>
    ''' Requests an immediate fetch. m_ChkStock is created in Load, so this works only after Load
    ''' has run.
    ''' </summary>
    Public Sub CheckStockSymbols()
        m_ChkStock.Set()
    End Sub

    ''' <summary>
    ''' Hit-tests the click X against the StartPos and EndPos that the last repaint recorded for
    ''' each stock. It opens the quote page for each match through the shell's URL handler, with the
    ''' symbol escaped for the query string.
    ''' </summary>
    Private Sub StockSymbols_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        Dim stock As Stock
        If e.Button = MouseButtons.Left Then
            For Each stock In m_Stocks
                If e.X >= stock.StartPos And e.X <= stock.EndPos Then
                    Shell("rundll32.exe url.dll,FileProtocolHandler http://moneycentral.msn.com/scripts/webquote.dll?iPage=qd&Symbol=" & Uri.EscapeDataString(stock.StockSymbol), AppWinStyle.NormalFocus)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Restarts the strip at the right edge after a size change.
    ''' </summary>
    Private Sub StockSymbols_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        m_XPos = Me.Width
    End Sub

    Private m_XPos As Single = 0
    Private fntSymbol As New Font("Arial", 12, System.Drawing.FontStyle.Bold)
    Private fntLastSalePrice As New Font("Arial", 10)
    Private fntPercentChg As New Font("Arial", 8)
    Private brNormal As New SolidBrush(Color.White)
    Private brNegitive As New SolidBrush(Color.Red)
    Private brPositive As New SolidBrush(Color.LightGreen)

    ''' <summary>
    ''' Returns the magnitude of a Single by negating values below zero.
    ''' </summary>
    Private Function Abs(ByVal x As Single) As Single
        Abs = x
        If x < 0 Then
            Abs = x * -1
        End If

    End Function

    ''' <summary>
    ''' Each repaint draws the strip starting at m_XPos and then moves it one pixel left, so the
    ''' scroll speed equals the repaint rate. The fields are placed end to end using the widths from
    ''' MeasureStocks.
    ''' </summary>
    Private Sub StockSymbols_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Static yPos2 As Integer = 0
        Dim brStock As SolidBrush
        Static index As Integer = 0
        Dim stock As Stock
        Dim XPos As Single = 0
        Dim YPos As Single = 0
        Static nTotalLen As Single = 0
        Dim nDisconnectLen As Integer = 0
        Dim i As Integer = 0
        Dim sz As SizeF

        If Me.DesignMode = True Then Exit Sub

        'Start drawing the stock prices
        XPos = m_XPos
        If Me.m_bFeedConnected = True Then
            'Draw stock symbols
            For Each stock In m_Stocks
                stock.StartPos = CInt(XPos)
                'Determine the color of the stock symbol
                Select Case stock.NetChange
                    Case GlobalModule.Stock.NetChangeType.Unchanged
                        brStock = Me.brNormal
                    Case GlobalModule.Stock.NetChangeType.Negitive
                        brStock = Me.brNegitive
                    Case GlobalModule.Stock.NetChangeType.Positive
                        brStock = Me.brPositive
                    Case Else
                        brStock = Me.brNormal
                End Select
                e.Graphics.DrawString(stock.StockSymbol, Me.fntSymbol, brStock, XPos, YPos + 4)
                XPos = XPos + stock.StockSymbolLen

                e.Graphics.DrawString(stock.LastSalePrice, Me.fntLastSalePrice, brStock, XPos, YPos + 4)
                XPos = XPos + stock.LastSalePriceLen

                ' The smaller percent text sits 4 pixels higher than the symbol and the price.
                e.Graphics.DrawString(stock.NetChangePct, Me.fntPercentChg, brStock, XPos, YPos)
                XPos = CSng(XPos + CDbl(stock.NetChangePctLen))

                ' StartPos and EndPos are kept for the double-click hit test.
                stock.EndPos = CInt(XPos)
            Next

            'Scroll x position
            m_XPos = m_XPos - 1

            'Start x position over from the beginning
            If m_XPos + m_Stocks.TotSymbLen < 0 Then
                m_XPos = Me.Width
            End If
        Else
            'Connection to the feed is down. Need to show text message...
            e.Graphics.DrawString(Me.NOT_CONNECTED, Me.fntSymbol, brNegitive, XPos, YPos + 2)
            sz = e.Graphics.MeasureString(Me.NOT_CONNECTED, Me.fntSymbol)
            nDisconnectLen = CInt(sz.Width)
            'Scroll x position
            m_XPos = m_XPos - 1

            'Start x position over from the beginning
            If m_XPos + nDisconnectLen < 0 Then
                m_XPos = Me.Width
            End If
        End If

        ' FailedConnectTimer runs only while the feed is down, so retries happen at that timer's
        ' rate until a fetch succeeds.
        SyncLock Me.Name
            If Me.m_bFeedConnected = False And FailedConnectTimer.Enabled = False Then
                FailedConnectTimer.Start()
            ElseIf Me.m_bFeedConnected = True And FailedConnectTimer.Enabled = True Then
                FailedConnectTimer.Stop()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Each tick repaints, which moves the strip one pixel. The scrolling pauses while the form is
    ''' minimized.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If m_frm.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' Shows the symbol dialog filled with the current list. On OK, the list is replaced by the
    ''' dialog's items in their order, a fetch is requested so the new symbols get prices and
    ''' widths, and the strip restarts at the right edge. Cancel leaves the list as it was.
    ''' </summary>
    Public Sub OpenStockSymbolsWindow()
        Dim osw As New frmAddSymbols
        Dim item As Object
        Dim i As Integer = 0
        Dim stock As Stock
        For Each stock In m_Stocks
            osw.lstSymbols.Items.Add(stock.StockSymbol)
        Next

        If osw.ShowDialog() = DialogResult.OK Then
            ' While this flag is set the worker skips the fetch, so the list can be rebuilt. A
            ' fetch already under way holds the lock while it reads the list.
            m_bStockEdit = True
            SyncLock Me.Name
                m_Stocks.Clear()
                For Each item In osw.lstSymbols.Items
                    m_Stocks.Add(CType(item, String))

                Next
            End SyncLock
            Me.m_bStockEdit = False
            m_ChkStock.Set()
            Me.m_XPos = Me.Width
        End If

        osw.Dispose()

    End Sub
    ''' <summary>
    ''' True by default, so OnHandleDestroyed writes the list unless the host turns this off.
    ''' </summary>
    Private m_bSaveControlSettings As Boolean = True
    ' Determines if the user control saves its current settings during
    ' the unload process.
    Public Property SaveSettings() As Boolean
        Get
            Return Me.m_bSaveControlSettings
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bSaveControlSettings = Value
        End Set
    End Property

    Private Sub StockSymbols_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Me.DesignMode = True Then Exit Sub

        ' The control's parent's parent is taken as the hosting form; the timers read its
        ' WindowState.
        m_frm = CType(Me.Parent.Parent, Form)

        m_XPos = Me.Width

        LoadControlSettings()
        ' An empty store, as on first run, falls back to two symbols.
        If m_Stocks.Count = 0 Then
            'Set some default stock symbols
            m_Stocks.Add("QQQQ")
            m_Stocks.Add("SPY")
        End If
        ' The events must exist and be placed in m_evts before the worker starts, because it waits
        ' on that array. Index 0 must be m_ChkStock, since the worker treats a return of 0 as a
        ' fetch request.
        m_ChkStock = New System.Threading.ManualResetEvent(False)
        m_StopChkStock = New System.Threading.ManualResetEvent(False)
        m_ChkStockStopped = New System.Threading.ManualResetEvent(False)
        m_evts(0) = m_ChkStock
        m_evts(1) = m_StopChkStock

        m_StockThread = New System.Threading.Thread(AddressOf Me.StockThread)
        m_StockThread.Start()

        Timer1.Start()
        Timer2.Start()
        ' Requests the first fetch at once rather than after a full Timer1 interval.
        m_ChkStock.Set()

    End Sub
    ''' <summary>
    ''' Milliseconds between repaints, each moving the strip one pixel. The setter applies the value
    ''' to Timer2, and values above Integer.MaxValue make CInt throw.
    ''' </summary>
    Private m_nScrollSpeedInterval As Long = 1500
    Public Property ScrollSpeedInterval() As Long
        Get
            Return m_nScrollSpeedInterval
        End Get
        Set(ByVal Value As Long)
            m_nScrollSpeedInterval = Value
            Timer2.Interval = CInt(m_nScrollSpeedInterval)
        End Set
    End Property

    ''' <summary>
    ''' Milliseconds between fetches; 1200000 is 20 minutes. The setter applies the value to Timer1.
    ''' </summary>
    Private m_nUpdateFreqInterval As Long = 1200000
    Public Property UpdateFreqInterval() As Long
        Get
            Return m_nUpdateFreqInterval
        End Get
        Set(ByVal Value As Long)
            m_nUpdateFreqInterval = Value
            Timer1.Interval = CInt(m_nUpdateFreqInterval)
        End Set
    End Property

    ''' <summary>
    ''' Drag-to-scroll state: whether the button is held, and a count of MouseMove events since the
    ''' last MouseUp.
    ''' </summary>
    Private m_bMoveDown As Boolean = False
    Private m_nMouseTimer As Integer = 0

    Private Sub StockSymbols_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        m_bMoveDown = True
    End Sub
    Private Sub StockSymbols_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        m_bMoveDown = False
        m_nMouseTimer = 0
    End Sub
    ''' <summary>
    ''' After more than 30 move events with the button held, the strip's start follows the cursor X
    ''' and repaints at once. The count also grows while the button is up and is cleared only on
    ''' MouseUp, so after enough hovering a drag takes effect at once.
    ''' </summary>
    Private Sub StockSymbols_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        If m_bMoveDown = True And m_nMouseTimer > 30 Then
            m_XPos = e.X
            Refresh()
        Else
            m_nMouseTimer = m_nMouseTimer + 1

        End If
    End Sub

    Dim m_frm As System.Windows.Forms.Form
    ''' <summary>
    ''' While Paint keeps this timer running during an outage, each tick asks for another fetch.
    ''' </summary>
    Private Sub FailedConnectTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FailedConnectTimer.Tick

        If m_frm.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        m_ChkStock.Set()

    End Sub
End Class
End Namespace
