' Scrolls a row of stock quotes across the control, colouring each by its direction of change.
' LoadControlSettings fills the shared symbol list from an XML feed. A worker thread woken through
' m_ChkStock requests quotes for every listed symbol, writes the replies onto the Stock objects,
' then asks the UI thread to measure them. Paint draws from m_XPos, moving it one pixel left per
' paint and wrapping once the whole row has gone. Timer1 and FailedConnectTimer reload and wake
' the worker, Timer2 drives the scroll, and OnHandleDestroyed stops the worker before the handle
' goes.
Imports System.Threading
Imports GlobalModule
Imports System.Net
Imports System.IO

Namespace Stockticker
Public Class SponsorStockSymbols

    Private m_StockThread As Thread
    Private Const NOT_CONNECTED As String = "...No Internet Connection..."
    ''' <summary>
    ''' Shared, so every instance shows and refreshes one list; the worker writes quotes into its
    ''' Stock objects while Paint and MeasureStocks read them.
    ''' </summary>
    Private Shared m_Stocks As New GlobalModule.Stocks
    Private Shared m_bStockUpdated As Boolean = False
    Private Shared m_bStockEdit As Boolean = False
    ''' <summary>
    ''' m_ChkStock wakes the worker for one pass and is reset by it afterwards; m_StopChkStock ends
    ''' its loop; m_ChkStockStopped is set by the worker on exit so OnHandleDestroyed can wait for
    ''' it.
    ''' </summary>
    Private Shared m_ChkStock As ManualResetEvent
    Private Shared m_StopChkStock As ManualResetEvent
    Private Shared m_ChkStockStopped As ManualResetEvent
    ''' <summary>
    ''' False after a failed quote request; Paint then shows NOT_CONNECTED and starts
    ''' FailedConnectTimer for retries.
    ''' </summary>
    Private Shared m_bFeedConnected As Boolean = True

    Private m_XPos As Single = 0
    Dim fntSymbol As New Font("Courier New", 12, FontStyle.Bold)
    Dim fntLastSalePrice As New Font("Arial", 10)
    Dim fntPercentChg As New Font("Arial", 8)
    Dim brNormal As New System.Drawing.SolidBrush(Color.White)
    Dim brNegitive As New System.Drawing.SolidBrush(Color.Red)
    Dim brPositive As New System.Drawing.SolidBrush(Color.LightGreen)
    Private m_bSaveControlSettings As Boolean = True
    ''' <summary>
    ''' Wait set for WaitAny: index 0 is m_ChkStock, index 1 is m_StopChkStock, so 0 means refresh
    ''' and 1 ends the worker.
    ''' </summary>
    Private Shared m_evts(1) As ManualResetEvent
    ''' <summary>
    ''' Milliseconds between Timer2 ticks, passed to Timer2 by the ScrollSpeedInterval setter; 40
    ''' gives 25 one-pixel steps a second.
    ''' </summary>
    Private m_nScrollSpeedInterval As Long = 40
    ''' <summary>
    ''' Milliseconds between Timer1 reloads, passed on by UpdateFreqInterval; 1200000 is 20 minutes.
    ''' </summary>
    Private m_nUpdateFreqInterval As Long = 1200000
    ''' <summary>
    ''' Drag state: while the button is down, MouseMove counts moves and only shifts the row after
    ''' more than 30, so a click does not make it jump.
    ''' </summary>
    Private m_bMoveDown As Boolean = False
    Private m_nMouseTimer As Integer = 0
    Private m_frm As Form

    ''' <summary>
    ''' Replaces the symbol list with the text of each start element read from the feed, after two
    ''' Reads past the document's opening nodes. Any failure is swallowed; Load only checks the
    ''' resulting count.
    ''' </summary>
    Private Sub LoadControlSettings()
        Dim i As Integer = 0
        Dim row As Integer = 1

        Try
            ' The reader is closed however the reading ends.
            Using xmlReader As New System.Xml.XmlTextReader("http://feed.example/sstockxml.xml")
                Dim strValue As String
                xmlReader.WhitespaceHandling = Xml.WhitespaceHandling.None
                xmlReader.DtdProcessing = Xml.DtdProcessing.Ignore
                xmlReader.Read()
                xmlReader.Read()
                ' The list is cleared once the feed has answered, so a feed that can't be
                ' reached keeps the symbols there are. An error further on, which is swallowed
                ' below, leaves it partly filled.
                m_Stocks.ClearALL()
                While (Not xmlReader.EOF)
                    xmlReader.Read()
                    If (xmlReader.IsStartElement) Then
                        strValue = xmlReader.ReadString()
                        m_Stocks.Add(strValue)
                    End If
                End While
            End Using

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Each pass runs when m_ChkStock is signalled and, unless an edit is under way, fetches quotes
    ''' for every symbol, requests a repaint and queues a re-measure, then sleeps until the next
    ''' Set.
    ''' </summary>
    Private Sub StockThread()

        While (WaitHandle.WaitAny(m_evts) = 0)
            If Not m_bStockEdit Then
                Try
                    ' Paint takes the same lock; it is held while the list is read, not while the
                    ' request waits, so Paint never waits for the feed.
                    Dim str As String = "http://finance.yahoo.com/d/quotes.csv?s="
                    Dim i As Int16 = 0
                    SyncLock Me.Name
                        For Each stk As Stock In m_Stocks
                            If (i > 0) Then
                                str = str + "&s="
                            End If
                            str = str + stk.StockSymbol
                            i = i + 1
                        Next
                    End SyncLock
                    ' With symbols QQQQ and SPY the address ends in ?s=QQQQ&s=SPY&f=sl1c1n&e=.csv.
                    str = str + "&f=sl1c1n&e=.csv"
                    ' With an empty list no request is made and m_bFeedConnected keeps its value.
                    If (i > 0) Then
                        m_bFeedConnected = True
                        Try
                            Dim httpRequest As HttpWebRequest = CType(WebRequest.Create(str), HttpWebRequest)
                            ' Response and reader are closed on every path, a failed line's too.
                            Using httpResponse As HttpWebResponse = CType(httpRequest.GetResponse(), HttpWebResponse)
                                Dim httpResponseStream As Stream = httpResponse.GetResponseStream()
                                Using sr As New StreamReader(httpResponse.GetResponseStream)
                                    Dim stkReply As String
                                    Dim stks() As String
                                    ' ReadLine waits for data still on its way; Peek would see -1
                                    ' at the end of each received part.
                                    stkReply = sr.ReadLine
                                    While stkReply IsNot Nothing
                                        ' Field 0 is the quoted symbol used to find the Stock,
                                        ' field 3 the quoted name; quotes are stripped from both,
                                        ' while price and change are stored as sent. A line with
                                        ' fewer than four fields throws, which ends the read and
                                        ' is caught as a lost feed.
                                        stks = Split(stkReply, ",")
                                        Dim stk As Stock
                                        stk = m_Stocks.Item(Replace(stks(0), """", ""))
                                        stk.IssueName = Replace(stks(3), """", "")
                                        stk.LastSalePrice = stks(1)
                                        stk.NetChangePct = stks(2)
                                        stkReply = sr.ReadLine
                                    End While
                                End Using
                            End Using
                        Catch ex As Exception
                            m_bFeedConnected = False
                        End Try
                    End If
                    m_bStockUpdated = True
                    Me.Invalidate()
                Catch ex As Exception
                End Try
            End If
            ' The UI thread measures, as it paints: libgdiplus' text layout is not safe on two
            ' threads. The worker does not wait for it, since OnHandleDestroyed waits for the worker.
            Me.BeginInvoke(New MethodInvoker(AddressOf MeasureStocks))

            ' Reset after the pass, so a Set that arrived during it is cleared rather than causing
            ' a second pass.
            m_ChkStock.Reset()
        End While
        ' Reached only when WaitAny returns 1, meaning m_StopChkStock was signalled;
        ' OnHandleDestroyed stays blocked until this.
        m_ChkStockStopped.Set()
    End Sub

    ''' <summary>
    ''' Stores each stock's part widths, which Paint adds to x, and sums them into TotSymbLen, which
    ''' Paint uses to tell when the row has left the left edge. Widths 40, 50 and 30 give SymbLen
    ''' 120.
    ''' </summary>
    Private Sub MeasureStocks()
        Using gr As Graphics = Me.CreateGraphics
            m_Stocks.TotSymbLen = 0
            ' Calclate the length taken to display all the stocks
            For Each s As Stock In m_Stocks
                s.StockSymbolLen = gr.MeasureString(s.StockSymbol, fntSymbol).Width
                s.SymbLen = s.StockSymbolLen
                s.LastSalePriceLen = gr.MeasureString(s.LastSalePrice, fntLastSalePrice).Width
                s.SymbLen = s.SymbLen + s.LastSalePriceLen
                s.NetChangePctLen = gr.MeasureString(s.NetChangePct, fntPercentChg).Width
                s.SymbLen = s.SymbLen + s.NetChangePctLen
                m_Stocks.TotSymbLen = m_Stocks.TotSymbLen + s.SymbLen
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Nothing happens while the parent form is minimized; otherwise the list is reloaded on the UI
    ''' thread before the worker is woken.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If m_frm.WindowState = FormWindowState.Minimized Then Exit Sub

        'Reload the Stock & Settings incase the user changes the info
        LoadControlSettings()

        m_ChkStock.Set()
    End Sub

    ''' <summary>
    ''' Signals stop, then blocks the UI thread until the worker leaves its loop, and only then
    ''' releases the handle; a pass already running, request included, finishes first.
    ''' </summary>
    Protected Overrides Sub OnHandleDestroyed(ByVal e As System.EventArgs)
        If (Me.DesignMode) Then Exit Sub
        m_StopChkStock.Set()
        m_ChkStockStopped.WaitOne()
        MyBase.OnHandleDestroyed(e)
    End Sub

    Private Sub StockSymbols_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        If Not e.Button = MouseButtons.Left Then Exit Sub

        For Each stk As Stock In m_Stocks
            ' StartPos and EndPos come from the last Paint, so the hit test matches what was
            ' drawn; the symbol is URL-encoded into the quote page address, which is opened
            ' through the shell's default handler.
            If (e.X >= stk.StartPos And e.X <= stk.EndPos) Then
                Shell("rundll32.exe url.dll,FileProtocolHandler " + "http://moneycentral.msn.com/scripts/webquote.dll?iPage=qd&Symbol=" + WebUtility.UrlEncode(stk.StockSymbol), AppWinStyle.NormalFocus)
            End If
        Next

    End Sub

    Private Sub StockSymbols_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Restarts the scroll from the right edge after every resize.
        m_XPos = Me.Width
    End Sub

    Private Function Abs(ByVal x As Single) As Single
        Dim ret As Single = x
        If x < 0 Then
            ret = x * -1
        End If
        Return ret

    End Function

    Private Sub StockSymbols_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Static i As Integer = 0

        Dim br As System.Drawing.SolidBrush
        Dim TotLen As Integer
        Static Cnt As Integer = 0
        Dim x As Single = 0
        Dim y As Single = 0
        Static LastPrice As Single = 0
        Dim NetChangePctStr As Integer = 0

        TotLen = 0

        ' Exit during design time, so you can see the control on the design time.
        If Me.DesignMode Then Exit Sub

        ' Pieces are drawn left to right from m_XPos, each placed after the previous one's
        ' measured width; symbol and price sit 4 pixels lower than the smaller percentage text.
        x = m_XPos

        If (m_bFeedConnected) Then
            For Each stk As Stock In m_Stocks
                stk.StartPos = x
                ' Unchanged and any other value draw white, falling prices red and rising ones
                ' light green.
                Select Case stk.NetChange
                    Case Stock.NetChangeType.Unchanged
                        br = brNormal
                    Case Stock.NetChangeType.Negitive
                        br = brNegitive
                    Case Stock.NetChangeType.Positive
                        br = brPositive
                    Case Else
                        br = brNormal
                End Select

                e.Graphics.DrawString(stk.StockSymbol, fntSymbol, br, x, y + 4)
                x = x + stk.StockSymbolLen
                e.Graphics.DrawString(stk.LastSalePrice, fntLastSalePrice, br, x, y + 4)
                x = x + stk.LastSalePriceLen
                e.Graphics.DrawString(stk.NetChangePct, fntPercentChg, br, x, y)
                x = x + stk.NetChangePctLen
                stk.EndPos = x
            Next
            ' Once the row's right end, m_XPos + TotSymbLen, passes 0 it restarts at the right
            ' edge: with TotSymbLen 500 that happens when m_XPos drops below -500.
            m_XPos = m_XPos - 1.0
            If (m_XPos + m_Stocks.TotSymbLen < 0) Then m_XPos = Me.Width
        Else
            ' The message scrolls the same way, using its own measured width in place of
            ' TotSymbLen.
            e.Graphics.DrawString(NOT_CONNECTED, fntSymbol, brNegitive, x, y + 2)
            Dim sz As SizeF
            sz = e.Graphics.MeasureString(NOT_CONNECTED, fntSymbol)
            NetChangePctStr = sz.Width
            m_XPos = m_XPos - 1.0
            If (m_XPos + NetChangePctStr < 0) Then m_XPos = Me.Width
        End If

        SyncLock Me.Name
            ' Retries start while the feed is down and stop once a later pass succeeds; the
            ' Enabled checks keep a running timer from being restarted.
            If Not m_bFeedConnected And Not FailedConnectTimer.Enabled Then
                FailedConnectTimer.Start()
            ElseIf m_bFeedConnected And FailedConnectTimer.Enabled Then
                FailedConnectTimer.Stop()
            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Each tick forces one paint, so the row moves one pixel per Timer2 interval; it stays still
    ''' while minimized.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If m_frm.WindowState = FormWindowState.Minimized Then Exit Sub

        Me.Invalidate()
    End Sub

    Public Property SaveSettings() As Boolean
        Get
            Return m_bSaveControlSettings
        End Get

        Set(ByVal Value As Boolean)
            m_bSaveControlSettings = Value
        End Set
    End Property

    ''' <summary>
    ''' The list is loaded, falling back to QQQQ and SPY when the feed gives none, and the events
    ''' exist before the worker that waits on them starts. The last Set asks for a first quote pass
    ''' at once rather than after Timer1's interval. m_frm takes the control's grandparent as the
    ''' Form.
    ''' </summary>
    Private Sub StockSymbols_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (Me.DesignMode) Then Exit Sub

        m_XPos = Me.Width

        m_frm = CType(Me.Parent.Parent, Form)

        LoadControlSettings()
        If (m_Stocks.Count = 0) Then
            m_Stocks.Add("QQQQ")
            m_Stocks.Add("SPY")
        End If

        m_ChkStock = New ManualResetEvent(False)
        m_StopChkStock = New ManualResetEvent(False)
        m_ChkStockStopped = New ManualResetEvent(False)
        m_evts(0) = m_ChkStock
        m_evts(1) = m_StopChkStock

        m_StockThread = New Thread(AddressOf StockThread)
        m_StockThread.Start()
        Timer1.Start()
        Timer2.Start()
        m_ChkStock.Set()
    End Sub

    ''' <summary>
    ''' Asks the worker for a pass now; valid only after Load has created m_ChkStock.
    ''' </summary>
    Public Sub CheckStockSymbols()
        m_ChkStock.Set()
    End Sub
    Public Property ScrollSpeedInterval() As Long
        Get
            Return m_nScrollSpeedInterval
        End Get

        Set(ByVal Value As Long)
            m_nScrollSpeedInterval = Value
            ' The value goes straight to Timer2, which rejects zero or negative intervals.
            Timer2.Interval = m_nScrollSpeedInterval
        End Set

    End Property

    Public Property UpdateFreqInterval() As Long
        Get
            Return m_nUpdateFreqInterval
        End Get

        Set(ByVal Value As Long)
            m_nUpdateFreqInterval = Value
            ' The value goes straight to Timer1, which rejects zero or negative intervals.
            Timer1.Interval = m_nUpdateFreqInterval
        End Set
    End Property

    Private Sub SponsorStockSymbols_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        m_bMoveDown = True
    End Sub

    Private Sub SponsorStockSymbols_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        m_bMoveDown = False
        m_nMouseTimer = 0
    End Sub

    Private Sub SponsorStockSymbols_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Once more than 30 moves are counted during a drag, the row's start follows the pointer
        ' and Refresh paints at once rather than waiting for Timer2.
        If (m_bMoveDown And m_nMouseTimer > 30) Then
            m_XPos = e.X
            Me.Refresh()
            Exit Sub
        End If

        ' The count grows on every move, pressed or not, and only MouseUp zeroes it.
        m_nMouseTimer = m_nMouseTimer + 1
    End Sub

    ''' <summary>
    ''' Retry path while the feed is down: the same reload and wake as Timer1 at this timer's own
    ''' interval, stopped by Paint once a pass succeeds.
    ''' </summary>
    Private Sub FailedConnectTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FailedConnectTimer.Tick
        If m_frm.WindowState = FormWindowState.Minimized Then Exit Sub

        'Reload the Stock & Settings incase the user changes the info
        LoadControlSettings()

        m_ChkStock.Set()
    End Sub
End Class
End Namespace
