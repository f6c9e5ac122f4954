' Base form that, when constructed, records the desktop window's rectangle and the taskbar
' window's handle and rectangle through user32 calls. It then reports their sizes and asks shell32
' whether the taskbar auto-hides or stays on top. Because the rectangles are read once in the
' constructor, later taskbar moves or screen changes are not seen by the size getters.
Option Strict On
Option Explicit On 

Namespace Stockticker
Public Class frmTemplateForm
    Inherits System.Windows.Forms.Form
    Public Structure RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" _
        (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer
    Private Declare Function GetWindowRect Lib "user32" _
       (ByVal hWnd As Integer, _
       ByRef lpRect As RECT) As Integer
    Private Declare Function GetClientRect Lib "user32" _
       (ByVal hWnd As Integer, _
       ByRef lpRect As RECT) As Integer

    Private Structure APPBARDATA
        Public cbSize As Integer
        Public hwnd As Integer
        Public uCallbackMessage As Integer
        Public uEdge As Integer
        Public rc As RECT
        Public lParam As Integer
    End Structure

    Private Const ABS_AUTOHIDE As Long = &H1
    Private Const ABS_ONTOP As Long = &H2
    Private Const ABM_GETSTATE As Long = &H4
    Private Const ABM_GETTASKBARPOS As Long = &H5

    Private Declare Function SHAppBarMessage Lib "shell32" _
    (ByVal dwMessage As Integer, _
    ByRef pData As APPBARDATA) As Integer
    
    ''' <summary>
    ''' Handles are held as Long but passed to the API as Integer through CInt.
    ''' </summary>
    Private m_hDesktop As Long
    Private m_rctDeskTop As RECT

    Private m_hSystemTray As Long
    Private m_rctSystemTray As RECT

    Public Function GetDesktopHandle() As Integer
        Return CInt(m_hDesktop)
    End Function
    ''' <summary>
    ''' Uses bottom and right directly as height and width, which matches the size only while the
    ''' desktop rectangle starts at 0,0.
    ''' </summary>
    Public Function GetDesktopHeight() As Integer
        Return m_rctDeskTop.bottom
    End Function
    Public Function GetDesktopWidth() As Integer
        Return m_rctDeskTop.right
    End Function

    Public Function GetSystemTrayHandle() As Integer
        Return CInt(m_hSystemTray)
    End Function
    ''' <summary>
    ''' For example, a taskbar with top 1040 and bottom 1080 gives 40.
    ''' </summary>
    Public Function GetSystemTrayHeight() As Integer
        Return m_rctSystemTray.bottom - m_rctSystemTray.top
    End Function
    Public Function GetSystemTrayWidth() As Integer
        Return m_rctSystemTray.right - m_rctSystemTray.left
    End Function
    Public Function IsSystemTrayAutoHide() As Boolean
        'Returns TRUE if the system tray is set to AutoHide
        'Otherwise, FALSE is returned.
        Dim appBar As APPBARDATA
        Dim n As Integer

        appBar.hwnd = CInt(m_hSystemTray)
        ' The shell reads cbSize to learn the structure size, so it must be set before the call.
        appBar.cbSize = Len(appBar)
        ' ABM_GETSTATE returns a set of bit flags; masking with ABS_AUTOHIDE makes any nonzero
        ' result True.
        n = SHAppBarMessage(ABM_GETSTATE, appBar)
        Return CBool(n And ABS_AUTOHIDE)
    End Function

    Public Function IsSystemTrayOnTop() As Boolean
        'Returns TRUE if the system tray is set to On Top
        'Returns FALSE if the system tray is set to On Bottom
        Dim appBar As APPBARDATA
        Dim n As Integer

        appBar.hwnd = CInt(m_hSystemTray)
        appBar.cbSize = Len(appBar)
        n = SHAppBarMessage(ABM_GETSTATE, appBar)
        ' Tests a different bit of the same state value that IsSystemTrayAutoHide reads.
        Return CBool(n And ABS_ONTOP)
    End Function
    Public Sub New()
        InitializeComponent()
        ' The desktop and taskbar are measured after InitializeComponent, once for each form
        ' instance.
        m_hDesktop = GetDesktopWindow()
        GetWindowRect(CInt(m_hDesktop), m_rctDeskTop)

        'Find handle to Windows' Tray
        ' Looked up by window class. If no such window exists, the handle is 0.
        m_hSystemTray = FindWindow("Shell_traywnd", "")
        ' If the taskbar is not found and the handle is 0, GetWindowRect fails and the rectangle
        ' keeps its zero defaults, so both taskbar sizes read 0.
        GetWindowRect(CInt(m_hSystemTray), m_rctSystemTray)
    End Sub

End Class
End Namespace
