Imports System.Reflection
Imports Stockticker
Imports Stockticker.GlobalModule

Public Class MarqueeTests

    <Fact>
    Public Sub NetChangeFollowsTheFirstCharactersOfThePercentText()
        ' Each assignment to NetChangePct is read back at once through NetChange, so one Stock
        ' instance can run through every case in turn.
        Dim st As New Stock()
        st.NetChangePct = "-1.25"
        Assert.Equal(Stock.NetChangeType.Negitive, st.NetChange)
        st.NetChangePct = "+0.50"
        Assert.Equal(Stock.NetChangeType.Positive, st.NetChange)
        st.NetChangePct = "unch"
        Assert.Equal(Stock.NetChangeType.Unchanged, st.NetChange)
        st.NetChangePct = "N/A"
        ' Text that starts with neither a minus sign nor "unch", such as "N/A", is still expected
        ' to read as Positive, and so is Nothing on the next step.
        Assert.Equal(Stock.NetChangeType.Positive, st.NetChange)
        st.NetChangePct = Nothing
        Assert.Equal(Stock.NetChangeType.Positive, st.NetChange)
    End Sub

    <Fact>
    Public Sub StocksLookUpTheFirstExactSymbolOrNothing()
        Dim list As New Stocks()
        list.Add("MSFT")
        list.Add("IBM")
        ' The second "MSFT" is accepted, so the list holds three entries and the lookups below
        ' must decide which one to return.
        list.Add("MSFT")
        ' Lookup by symbol returns the earliest match, index 0, not the later duplicate at index
        ' 2.
        Assert.Same(list(0), list("MSFT"))
        Assert.Same(list(1), list("IBM"))
        ' Symbol matching is case-sensitive, so lower-case text finds nothing rather than the
        ' "MSFT" entry.
        Assert.Null(list("msft"))
        Assert.Null(list("XYZ"))
    End Sub

    <Fact>
    Public Sub SymbolDialogIgnoresEmptyTextDuplicatesAndRemoveWithoutSelection()
        Using dialog As New frmAddSymbols()
            ' The dialog is shown before its controls are driven.
            dialog.Show()
            dialog.txtStockSymbol.Text = ""
            dialog.btnAdd.PerformClick()
            Assert.Equal(0, dialog.lstSymbols.Items.Count)
            dialog.txtStockSymbol.Text = "MSFT"
            dialog.btnAdd.PerformClick()
            ' A second click with the same text must not add "MSFT" again, which the two-item
            ' check below confirms.
            dialog.btnAdd.PerformClick()
            dialog.txtStockSymbol.Text = "IBM"
            dialog.btnAdd.PerformClick()
            Assert.Equal(New Object() {"MSFT", "IBM"}, dialog.lstSymbols.Items.Cast(Of Object)().ToArray())
            ' With no selection, Remove is expected to leave both items in place rather than fail
            ' or drop one.
            dialog.lstSymbols.SelectedIndex = -1
            dialog.btnRemove.PerformClick()
            Assert.Equal(2, dialog.lstSymbols.Items.Count)
            dialog.lstSymbols.SelectedIndex = 0
            dialog.btnRemove.PerformClick()
            Assert.Equal(New Object() {"IBM"}, dialog.lstSymbols.Items.Cast(Of Object)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SponsoredStripMenuRunsTheBarsCommands()
        Dim form As New frmStockTicker()
        form.Show()
        Try
            ' A command from the sponsored strip's own menu must reach the form, which checks its
            ' Slow item and sets both strips' interval to 75.
            form.SponsorStockSymbols1.mnuSlow.PerformClick()
            Assert.True(form.mnuSS_ScrollSpeed_Slow.Checked)
            Assert.Equal(75L, form.StockSymbols1.ScrollSpeedInterval)
            Assert.Equal(75L, form.SponsorStockSymbols1.ScrollSpeedInterval)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SponsoredStripKeepsItsSymbolsWhenTheFeedCannotBeReachedAndBothStripsSignalTheirEnd()
        ' The tests reach no feed, so the strip starts with its fallback symbols.
        Dim form As New frmStockTicker()
        form.Show()
        Dim ended As Integer = 0
        ' Each strip's handle should be destroyed exactly once when the form closes, giving the
        ' total of 2 checked at the end.
        AddHandler form.StockSymbols1.HandleDestroyed, Sub() ended += 1
        AddHandler form.SponsorStockSymbols1.HandleDestroyed, Sub() ended += 1
        Try
            ' The symbol list is a private shared field, so it is read by reflection with a
            ' Nothing target.
            Dim stocks = CType(GetType(SponsorStockSymbols).GetField("m_Stocks", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Stocks)
            ' The private tick handler is invoked directly to force an update now, instead of
            ' waiting for the timer.
            GetType(SponsorStockSymbols).GetMethod("Timer1_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.SponsorStockSymbols1, New Object() {Nothing, EventArgs.Empty})
            Assert.Equal(New String() {"QQQQ", "SPY"}, stocks.Cast(Of Stock)().Select(Function(s) s.StockSymbol).ToArray())
        Finally
            form.Close()
        End Try
        ' Checked after Close, once the Finally block has torn down both strips.
        Assert.Equal(2, ended)
    End Sub

    <Fact>
    Public Sub FirstStartPointsTheStartupEntryAtTheProgram()
        ' Storing an empty LaunchAtStartup value makes the next start behave as a first start.
        SaveSetting(GetType(frmStockTicker).Assembly.GetName().Name, "Settings", "LaunchAtStartup", "")
        ' Started from another folder, as a shortcut or the shell may do.
        Dim folder As String = Environment.CurrentDirectory
        ' Moving the working folder shows whether the stored startup path depends on it.
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        Try
            Dim form As New frmStockTicker()
            form.Show()
            form.Close()
        Finally
            ' Restored so that later tests run from the original folder.
            Environment.CurrentDirectory = folder
        End Try
        Using run = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\MICROSOFT\WINDOWS\CURRENTVERSION\RUN")
            ' The Run entry must hold the assembly's full location, whatever folder the program
            ' started from.
            Assert.Equal(GetType(frmStockTicker).Assembly.Location, run.GetValue("StockTicker"))
        End Using
    End Sub

    <Fact>
    Public Sub StartRestoresTheStoredSettings()
        Dim app As String = GetType(frmStockTicker).Assembly.GetName().Name
        SaveSetting(app, "Settings", "UpdateFrequency", "300000")
        SaveSetting(app, "Settings", "ScrollSpeed", "Fast")
        SaveSetting(app, "Settings", "Placement", "Bottom")
        SaveSetting(app, "Settings", "AlwaysOnTop", "Yes")
        SaveSetting(app, "Settings", "LaunchAtStartup", "No")
        ' Symbols are stored as a count plus Symbol_1 to Symbol_n entries.
        SaveSetting(app, "Settings", "SymbolCount", "2")
        SaveSetting(app, "Settings", "Symbol_1", "AAA")
        SaveSetting(app, "Settings", "Symbol_2", "BBB")
        ' The list is shared by every strip of the process, so other tests' forms leave theirs in it.
        Dim stocks = CType(GetType(StockSymbols).GetField("m_Stocks", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Stocks)
        ' Cleared so that only the two stored symbols can appear in it.
        stocks.Clear()

        Dim form As New frmStockTicker()
        form.Show()
        Try
            Assert.True(form.mnuSS_ScrollSpeed_Fast.Checked)
            Assert.False(form.mnuSS_ScrollSpeed_Medium.Checked)
            ' The stored "Fast" speed maps to an interval of 20.
            Assert.Equal(20L, form.StockSymbols1.ScrollSpeedInterval)
            Assert.Equal(300000L, form.SponsorStockSymbols1.UpdateFreqInterval)
            Assert.True(form.mnuSS_Placement_Bottom.Checked)
            Assert.False(form.mnuSS_Placement_Top.Checked)
            ' Bottom placement puts the form's top at the desktop height minus the panel's height,
            ' so the strip sits at the bottom edge.
            Assert.Equal(form.GetDesktopHeight() - form.TableLayoutPanel1.Height, form.Top)
            Assert.True(form.TopMost)
            Assert.False(form.mnuSS_LaunchAtStartup.Checked)
            Assert.Equal(New String() {"AAA", "BBB"}, stocks.Cast(Of Stock)().Select(Function(s) s.StockSymbol).ToArray())
        Finally
            form.Close()
        End Try
    End Sub
End Class
