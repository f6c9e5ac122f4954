' Shared definitions for the stock ticker: three scroll speed constants, a top or bottom placement
' choice, a Stock record and a Stocks collection. Stocks.Add creates a Stock that has only its
' symbol set, so the issue name, price, change text and every length and position field must be
' filled in by callers afterwards. Entries are found by position through CollectionBase or by
' symbol through a linear scan. The ticker-layout fields StartPos, EndPos, SymbLen and TotSymbLen
' are Friend, so only code in this assembly can set them.
Option Strict On
Option Explicit On

Namespace Stockticker
Module GlobalModule
    Public Const ScrollSpeed_Slow As Integer = 75
    Public Const ScrollSpeed_Medium As Integer = 40
    Public Const ScrollSpeed_Fast As Integer = 20

    Public Enum PlacementType
        PlacementTop
        PlacementBottom
    End Enum
    ''' <summary>
    ''' Holds one quote's display strings beside separately stored lengths; no setter here derives a
    ''' length from its string, so the two can disagree unless the caller keeps them in step.
    ''' </summary>
    Public Class Stock
        Private m_sStockSymbol As String
        Private m_sIssueName As String
        Private m_sLastSalePrice As String
        Private m_sNetChangePct As String
        Private m_nStartPos As Integer
        Private m_nEndPos As Integer
        Private m_nLen As Integer
        Private m_nStockSymbolLen As Integer
        Private m_nIssueNameLen As Integer
        Private m_nLastSalePriceLen As Integer
        Private m_nNetChangePctLen As Integer
        Enum NetChangeType
            Unchanged = 0
            Negitive = 1
            Positive = 2
        End Enum
        Public Property StockSymbol() As String
            Get
                Return m_sStockSymbol
            End Get
            Set(ByVal value As String)
                m_sStockSymbol = value
            End Set
        End Property
        Public Property StockSymbolLen() As Integer
            Get
                Return m_nStockSymbolLen
            End Get
            Set(ByVal Value As Integer)
                m_nStockSymbolLen = Value
            End Set
        End Property

        Public Property IssueName() As String
            Get
                Return m_sIssueName
            End Get
            Set(ByVal Value As String)
                m_sIssueName = Value
            End Set
        End Property

        Public Property IssueNameLen() As Integer
            Get
                Return m_nIssueNameLen
            End Get
            Set(ByVal Value As Integer)
                m_nIssueNameLen = Value
            End Set
        End Property
        Public Property LastSalePrice() As String
            Get
                Return m_sLastSalePrice
            End Get
            Set(ByVal Value As String)
                m_sLastSalePrice = Value
            End Set
        End Property

        Public Property LastSalePriceLen() As Integer
            Get
                Return m_nLastSalePriceLen
            End Get
            Set(ByVal Value As Integer)
                m_nLastSalePriceLen = Value
            End Set
        End Property

        Public Property NetChangePct() As String
            Get
                Return m_sNetChangePct
            End Get
            Set(ByVal Value As String)
                m_sNetChangePct = Value
            End Set
        End Property

        ''' <summary>
        ''' The length is kept as an Integer but exposed as a String, so the getter returns "0"
        ''' before any set and the setter runs CInt, which turns "12" into 12 and throws
        ''' InvalidCastException on non-numeric text such as "abc".
        ''' </summary>
        Public Property NetChangePctLen() As String
            Get
                Return CStr(m_nNetChangePctLen)
            End Get
            Set(ByVal Value As String)
                m_nNetChangePctLen = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' Derived from the first characters of NetChangePct, with Positive as the fallback:
        ''' "-1.25" gives Negitive, "+0.40" gives Positive, "unch" gives Unchanged, and an empty or
        ''' Nothing string or unsigned text such as "0.40" stays Positive.
        ''' </summary>
        Public ReadOnly Property NetChange() As NetChangeType
            Get
                Dim type As NetChangeType = NetChangeType.Positive
                If Len(NetChangePct) > 0 Then
                    If Mid(m_sNetChangePct, 1, 1) = "-" Then
                        type = NetChangeType.Negitive
                    ElseIf Mid(m_sNetChangePct, 1, 1) = "+" Then
                        type = NetChangeType.Positive
                    ElseIf Mid(m_sNetChangePct, 1, 4) = "unch" Then
                        type = NetChangeType.Unchanged
                    End If
                End If
                Return type
            End Get
        End Property
        ''' <summary>
        ''' StartPos, EndPos and SymbLen are only stored and returned here; nothing in this class
        ''' computes them.
        ''' </summary>
        Friend Property StartPos() As Integer
            Get
                Return m_nStartPos
            End Get
            Set(ByVal Value As Integer)
                m_nStartPos = Value
            End Set
        End Property

        Friend Property EndPos() As Integer
            Get
                Return m_nEndPos
            End Get
            Set(ByVal Value As Integer)
                m_nEndPos = Value
            End Set
        End Property

        Friend Property SymbLen() As Integer
            Get
                Return m_nLen
            End Get
            Set(ByVal Value As Integer)
                m_nLen = Value
            End Set
        End Property

    End Class
    Public Class Stocks
        Inherits System.Collections.CollectionBase
        Private m_nTotLen As Integer
        ''' <summary>
        ''' Duplicates are not rejected, so adding the same symbol twice gives two separate entries.
        ''' </summary>
        Public Sub Add(ByVal Symbol As String)
            Dim st As New Stock()
            st.StockSymbol = Symbol
            List.Add(st)
        End Sub
        Public Sub ClearALL()
            List.Clear()
        End Sub
        ''' <summary>
        ''' RemoveAt shifts every later entry down one place, so indexes held from before the call
        ''' then point one entry too far.
        ''' </summary>
        Public Sub Remove(ByVal idx As Integer)
            List.RemoveAt(idx)
        End Sub
        Default Public ReadOnly Property Item(ByVal idx As Integer) As Stock
            Get
                Return CType(List.Item(idx), Stock)
            End Get
        End Property
        ''' <summary>
        ''' Scans from the front and returns the first Stock whose symbol matches exactly, so with
        ''' duplicates the earliest added one wins; when there is no match it returns Nothing rather
        ''' than throwing, unlike the integer indexer.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal idx As String) As Stock
            Get
                Dim s As Object
                For Each s In List
                    If CType(s, Stock).StockSymbol = idx Then
                        Return CType(s, Stock)
                    End If
                Next
                Return Nothing
            End Get
        End Property
        Public Function IndexOf(ByVal st As Stock) As Integer
            Return List.IndexOf(st)
        End Function
        ''' <summary>
        ''' A collection-wide total that is stored only; Add and Remove leave it unchanged.
        ''' </summary>
        Friend Property TotSymbLen() As Integer
            Get
                Return m_nTotLen
            End Get
            Set(ByVal Value As Integer)
                m_nTotLen = Value
            End Set
        End Property
    End Class
End Module
End Namespace
