' Holds the saved layout of a database window: its position, size, window state, splitter position
' and the column widths of three lists. Every value is a plain field read and written through a
' property, with no check on range or sign.
Namespace Database
Public Class ImpostazioniFinestraDatabase

#Region "Members"
    Private mLeft As Integer
    Private mTop As Integer
    Private mWidth As Integer
    Private mHeight As Integer
    ''' <summary>
    ''' Starts as Normal, while the bounds and the splitter position start at zero until a caller
    ''' sets them.
    ''' </summary>
    Private mWindowState As FormWindowState = FormWindowState.Normal
    Private mPosSplitter As Integer

    ''' <summary>
    ''' The three width lists are created once and never replaced, and the read-only properties hand
    ''' out these same instances, so callers fill, clear or reorder the widths in place rather than
    ''' assigning a new list.
    ''' </summary>
    Private ReadOnly mConnColumnsWidths As New List(Of Integer)
    Private ReadOnly mDispColumnsWidths As New List(Of Integer)
    Private ReadOnly mVarColumnsWidths As New List(Of Integer)

#End Region

#Region "Properties"
    Public Property Left() As Integer
        Get
            Return mLeft
        End Get
        Set(ByVal Value As Integer)
            mLeft = Value
        End Set
    End Property
    Public Property Top() As Integer
        Get
            Return mTop
        End Get
        Set(ByVal Value As Integer)
            mTop = Value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return mWidth
        End Get
        Set(ByVal Value As Integer)
            mWidth = Value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return mHeight
        End Get
        Set(ByVal Value As Integer)
            mHeight = Value
        End Set
    End Property
    Public Property WindowState() As FormWindowState
        Get
            Return mWindowState
        End Get
        Set(ByVal Value As FormWindowState)
            mWindowState = Value
        End Set
    End Property

    Public Property PosSplitter() As Integer
        Get
            Return mPosSplitter
        End Get
        Set(ByVal value As Integer)
            mPosSplitter = value
        End Set
    End Property

    Public ReadOnly Property ConnColumnsWidths() As List(Of Integer)
        Get
            Return mConnColumnsWidths
        End Get
    End Property

    Public ReadOnly Property DispColumnsWidths() As List(Of Integer)
        Get
            Return mDispColumnsWidths
        End Get
    End Property

    Public ReadOnly Property VarColumnsWidths() As List(Of Integer)
        Get
            Return mVarColumnsWidths
        End Get
    End Property
#End Region

End Class
End Namespace
