' Runs a desktop-wide ticker bar with two scrolling strips, StockSymbols1 and
' SponsorStockSymbols1, whose scroll speed, update interval, placement, topmost state and
' launch-at-startup flag are set from menus and kept in per-user settings. On load the form sizes
' itself to the desktop, routes the sponsored strip's own menu items to the same handlers, and
' then LoadControlSettings replays the saved choices by calling those handlers directly. On close
' SaveControlSettings treats the menu check states as the record of what was chosen, so each
' handler must leave its group's checks consistent. The Windows Run key is touched only when the
' startup choice differs from the stored flag.
Imports Microsoft.Win32
Imports System.IO
Namespace Stockticker
Public Class frmStockTicker
    Inherits frmTemplateForm

    Private Sub frmStockTicker_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Settings are read from the menu check states, so they are saved before anything is torn
        ' down; the tray icon is disposed only afterwards.
        Call SaveControlSettings()
        ' Taken away here, on the UI thread: Mono's tray removal from the finalizer never returns.
        NotifyIcon1.Dispose()
    End Sub

    Private Sub frmStockTicker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = StockSymbols1.BackColor
        ' The bar's height comes from the layout panel, which ChangePlacement also uses, so a
        ' bottom-placed bar ends exactly at the edge it is aligned to.
        Me.Height = TableLayoutPanel1.Height
        Me.Width = GetDesktopWidth()

        ' The sponsored strip's menu runs the same commands as the bar's menu.
        With SponsorStockSymbols1
            AddHandler .mnuStockSymbols.Click, AddressOf mnuSS_StockSymbols_Click
            AddHandler .mnuSlow.Click, AddressOf mnuSS_ScrollSpeed_Slow_Click
            AddHandler .mnuMedium.Click, AddressOf mnuSS_ScrollSpeed_Medium_Click
            AddHandler .mnuFast.Click, AddressOf mnuSS_ScrollSpeed_Fast_Click
            AddHandler .mnuUpdateFrequency.Click, AddressOf mnuUpdateFrequency_Click
            AddHandler .mnuTop.Click, AddressOf mnuSS_Placement_Top_Click
            AddHandler .mnuBottom.Click, AddressOf mnuSS_Placement_Bottom_Click
            AddHandler .mnuAlwaysOnTop.Click, AddressOf mnuSS_AlwaysOnTop_Click
            AddHandler .mnuRefresh.Click, AddressOf mnuRefresh_Click
            AddHandler .mnuAbout.Click, AddressOf mnuSS_About_Click
            AddHandler .mnuExit.Click, AddressOf mnuSSExit_Click
        End With

        ' Runs last, so the handlers it replays find the form already sized and the sponsored
        ' strip's menu already wired.
        LoadControlSettings()
    End Sub

    ''' <summary>
    ''' Top always means y = 0; bottom subtracts the bar height and, unless the tray auto-hides, the
    ''' tray height too. With a desktop height of 1080, a tray of 40 and a bar of 30, the bar goes
    ''' to y = 1010, or to y = 1050 when the tray auto-hides.
    ''' </summary>
    Private Sub ChangePlacement(ByVal sender As Object, ByVal Placement As GlobalModule.PlacementType)
        If Placement = GlobalModule.PlacementType.PlacementTop Then
            Me.Location = New Point(0, 0)
        Else
            If IsSystemTrayAutoHide() Then
                Me.Location = New Point(0, GetDesktopHeight() - TableLayoutPanel1.Height)
            Else
                Me.Location = New Point(0, GetDesktopHeight() - GetSystemTrayHeight() - TableLayoutPanel1.Height)
            End If
        End If
    End Sub

#Region "Menu Items"

#Region "Scroll Speed"
    ''' <summary>
    ''' Fast uses the smallest interval (see GlobalModule). The checks stay exclusive so
    ''' SaveControlSettings finds exactly one.
    ''' </summary>
    Private Sub mnuSS_ScrollSpeed_Slow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_ScrollSpeed_Slow.Click
        StockSymbols1.ScrollSpeedInterval = GlobalModule.ScrollSpeed_Slow
        ' Both strips always get the same interval, so the sponsored strip scrolls in step with
        ' the main one.
        SponsorStockSymbols1.ScrollSpeedInterval = GlobalModule.ScrollSpeed_Slow
        mnuSS_ScrollSpeed_Slow.Checked = True
        If mnuSS_ScrollSpeed_Medium.Checked Then mnuSS_ScrollSpeed_Medium.Checked = False
        If mnuSS_ScrollSpeed_Fast.Checked Then mnuSS_ScrollSpeed_Fast.Checked = False
    End Sub

    Private Sub mnuSS_ScrollSpeed_Medium_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_ScrollSpeed_Medium.Click
        StockSymbols1.ScrollSpeedInterval = GlobalModule.ScrollSpeed_Medium
        SponsorStockSymbols1.ScrollSpeedInterval = GlobalModule.ScrollSpeed_Medium
        mnuSS_ScrollSpeed_Medium.Checked = True
        If mnuSS_ScrollSpeed_Slow.Checked Then mnuSS_ScrollSpeed_Slow.Checked = False
        If mnuSS_ScrollSpeed_Fast.Checked Then mnuSS_ScrollSpeed_Fast.Checked = False
    End Sub

    Private Sub mnuSS_ScrollSpeed_Fast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_ScrollSpeed_Fast.Click
        StockSymbols1.ScrollSpeedInterval = GlobalModule.ScrollSpeed_Fast
        SponsorStockSymbols1.ScrollSpeedInterval = GlobalModule.ScrollSpeed_Fast
        mnuSS_ScrollSpeed_Fast.Checked = True
        If mnuSS_ScrollSpeed_Slow.Checked Then mnuSS_ScrollSpeed_Slow.Checked = False
        If mnuSS_ScrollSpeed_Medium.Checked Then mnuSS_ScrollSpeed_Medium.Checked = False
    End Sub
#End Region

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_Refresh.Click
        ' Both strips re-check their symbols at once, in the same order as in the other handlers:
        ' main strip first, then sponsored.
        StockSymbols1.CheckStockSymbols()
        SponsorStockSymbols1.CheckStockSymbols()
    End Sub

    Private Sub mnuUpdateFrequency_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_UpdateFrequency.Click
        Dim Dialog As New frmUpdateFreq
        Dim UpdateFreqInMinutes As Long

        ' The interval is stored in milliseconds, so the default of 1200000 shows as 20 minutes.
        ' The division yields a Double that VB rounds to the nearest even whole number when
        ' assigning it to a Long, so 90000 ms would show as 2.
        UpdateFreqInMinutes = StockSymbols1.UpdateFreqInterval / 60000
        Dialog.NumericUpDown1.Value = UpdateFreqInMinutes

        If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            UpdateFreqInMinutes = Convert.ToInt64(Dialog.NumericUpDown1.Value)
            ' A value of zero leaves both intervals as they were rather than setting a zero
            ' interval.
            If UpdateFreqInMinutes > 0 Then
                StockSymbols1.UpdateFreqInterval = UpdateFreqInMinutes * 60000
                SponsorStockSymbols1.UpdateFreqInterval = UpdateFreqInMinutes * 60000
            End If
        End If

        ' A new dialog is created on every click, so it is disposed here whether or not the user
        ' pressed OK.
        Dialog.Dispose()
    End Sub

    Private Sub mnuSS_StockSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_StockSymbols.Click
        StockSymbols1.OpenStockSymbolsWindow()
    End Sub

    Private Sub mnuSSExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_Exit.Click
        Me.Close()
    End Sub

    Private Sub mnuSS_Placement_Top_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_Placement_Top.Click
        ' Top and Bottom act as a radio pair; clicking an item that is already checked still
        ' re-applies the placement.
        If mnuSS_Placement_Top.Checked = False Then
            mnuSS_Placement_Top.Checked = True
            mnuSS_Placement_Bottom.Checked = False
        End If

        Call ChangePlacement(Me, GlobalModule.PlacementType.PlacementTop)
    End Sub

    Private Sub mnuSS_Placement_Bottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_Placement_Bottom.Click
        If mnuSS_Placement_Bottom.Checked = False Then
            mnuSS_Placement_Bottom.Checked = True
            mnuSS_Placement_Top.Checked = False
        End If

        Call ChangePlacement(Me, GlobalModule.PlacementType.PlacementBottom)
    End Sub

    Private Sub mnuSS_AlwaysOnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_AlwaysOnTop.Click
        ' This handler flips the state rather than setting it, so callers that want it on must
        ' call it only while it is off.
        If mnuSS_AlwaysOnTop.Checked = True Then
            mnuSS_AlwaysOnTop.Checked = False
            Me.TopMost = False
        Else
            mnuSS_AlwaysOnTop.Checked = True
            Me.TopMost = True
        End If
    End Sub

    Private Sub SaveControlSettings()
        ' SaveSetting stores under the current user's VB program settings, keyed by the assembly
        ' name. The interval is saved in milliseconds, the unit LoadControlSettings expects.
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "UpdateFrequency", StockSymbols1.UpdateFreqInterval)

        ' The first checked item wins; if none is checked, nothing is written and the previous
        ' saved value stays.
        If mnuSS_ScrollSpeed_Slow.Checked = True Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "ScrollSpeed", "Slow")
        ElseIf mnuSS_ScrollSpeed_Medium.Checked = True Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "ScrollSpeed", "Medium")
        ElseIf mnuSS_ScrollSpeed_Fast.Checked = True Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "ScrollSpeed", "Fast")
        End If

        If mnuSS_Placement_Top.Checked = True Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Placement", "Top")
        ElseIf mnuSS_Placement_Bottom.Checked = True Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Placement", "Bottom")
        End If

        If mnuSS_AlwaysOnTop.Checked = True Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "AlwaysOnTop", "Yes")
        Else
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "AlwaysOnTop", "No")
        End If

        Dim strLaunchAtStartup As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "LaunchAtStartup", "Yes")
        ' The stored flag defaults to Yes here, so with no flag saved the Run key changes only
        ' when the item is unchecked.
        If mnuSS_LaunchAtStartup.Checked <> IIf(strLaunchAtStartup = "Yes", True, False) Then
            Dim oRegKey As Microsoft.Win32.RegistryKey

            oRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\MICROSOFT\WINDOWS\CURRENTVERSION\RUN", True)
            If mnuSS_LaunchAtStartup.Checked Then
                Dim sProgramPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
                ' The value is the path of the running assembly, so the registered command follows
                ' wherever the program was started from.
                oRegKey.SetValue("StockTicker", sProgramPath)
                oRegKey.Close()
            Else
                oRegKey.DeleteValue("StockTicker")

                oRegKey.Close()
            End If
        End If
        ' The flag is rewritten on every close, even when the Run key was left alone, keeping it
        ' in step with the menu.
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "LaunchAtStartup", IIf(mnuSS_LaunchAtStartup.Checked = True, "Yes", "No"))

    End Sub

    Private Sub mnuSS_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_About.Click
        frmAboutBox.ShowDialog()

    End Sub

    Private Sub mnuSS_Hide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_Hide.Click
        ' The tray item's caption changes so that its next click shows the bar again.
        Me.Hide()
        ShowToolStripMenuItem.Text = "Show"
    End Sub

    Private Sub LoadControlSettings()
        Dim lUpdateFrequency As Long

        ' The stored string is converted to Long implicitly; a value that is not a number throws
        ' InvalidCastException here.
        lUpdateFrequency = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "UpdateFrequency", "1200000")
        StockSymbols1.UpdateFreqInterval = lUpdateFrequency
        SponsorStockSymbols1.UpdateFreqInterval = lUpdateFrequency

        Dim strScrollSpeed As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "ScrollSpeed", "Medium")
        ' An unrecognised stored value matches no case, so no speed is applied and no item is
        ' checked.
        Select Case strScrollSpeed
            Case "Slow"
                mnuSS_ScrollSpeed_Slow_Click(mnuSS_ScrollSpeed_Slow, New System.EventArgs)
            Case "Medium"
                mnuSS_ScrollSpeed_Medium_Click(mnuSS_ScrollSpeed_Medium, New System.EventArgs)
            Case "Fast"
                mnuSS_ScrollSpeed_Fast_Click(mnuSS_ScrollSpeed_Fast, New System.EventArgs)
        End Select

        Dim strPlacement As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Placement", "Top")
        Select Case strPlacement
            Case "Top"
                mnuSS_Placement_Top_Click(mnuSS_Placement_Top, New System.EventArgs)
            Case "Bottom"
                mnuSS_Placement_Bottom_Click(mnuSS_Placement_Bottom, New System.EventArgs)
        End Select

        Dim strAlwaysOnTop As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "AlwaysOnTop", "No")
        ' Because the handler toggles, calling it once from the unchecked state turns TopMost on;
        ' No or any other value leaves it off.
        If strAlwaysOnTop = "Yes" Then
            mnuSS_AlwaysOnTop_Click(mnuSS_AlwaysOnTop, New System.EventArgs)
        End If

        Dim strLaunchAtStartup As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "LaunchAtStartup", "")
        ' An empty flag means no choice has been saved yet. In that case the program registers
        ' itself in the Run key before any choice is made.
        If strLaunchAtStartup = "" Then
            Dim oRegKey As Microsoft.Win32.RegistryKey

            oRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\MICROSOFT\WINDOWS\CURRENTVERSION\RUN", True)
            ' OpenSubKey returns Nothing when the key is missing, so the key is created and then
            ' reopened writable.
            If oRegKey Is Nothing Then
                Registry.CurrentUser.CreateSubKey("SOFTWARE\MICROSOFT\WINDOWS\CURRENTVERSION\RUN")
                oRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\MICROSOFT\WINDOWS\CURRENTVERSION\RUN", True)
            End If
            Dim sProgramPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            oRegKey.SetValue("StockTicker", sProgramPath)
            oRegKey.Close()
            ' The flag saved here comes from the menu item's current check state, so it can read
            ' No even though the Run key was just written.
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "LaunchAtStartup", IIf(mnuSS_LaunchAtStartup.Checked = True, "Yes", "No"))
        End If
        ' The flag is read again so that the first-run branch and a normal start both end by
        ' setting the check from the stored value.
        strLaunchAtStartup = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "LaunchAtStartup", "")
        mnuSS_LaunchAtStartup.Checked = IIf(strLaunchAtStartup = "Yes", True, False)


    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        frmAboutBox.ShowDialog()
    End Sub

    Private Sub ShowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowToolStripMenuItem.Click
        ' One tray item toggles visibility, and its caption always names the action its next click
        ' will take.
        If Me.Visible = True Then
            Me.Hide()
            ShowToolStripMenuItem.Text = "Show"
        Else
            Me.Show()
            ShowToolStripMenuItem.Text = "Hide"
        End If

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub


    Private Sub lblSponsorStockSymbols_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblSponsorStockSymbols.LinkClicked
        ' rundll32's FileProtocolHandler hands the web address to the shell's default handler;
        ' Shell returns without waiting for it to open.
        Shell("rundll32.exe url.dll,FileProtocolHandler http://www.ticker-vendor.example/stocksponsor.asp", AppWinStyle.NormalFocus)
    End Sub

    Private Sub mnuSS_BecomeSponsor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_BecomeSponsor.Click
        Shell("rundll32.exe url.dll,FileProtocolHandler http://www.ticker-vendor.example/stocksponsor.asp", AppWinStyle.NormalFocus)

    End Sub

    Private Sub picLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLogo.Click
        Shell("rundll32.exe url.dll,FileProtocolHandler http://www.ticker-vendor.example", AppWinStyle.NormalFocus)

    End Sub

    Private Sub mnuSS_LaunchAtStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSS_LaunchAtStartup.Click

    End Sub
#End Region

End Class
End Namespace
