' Holds one tab's caption, key, position, size and selection. It reports caption changes,
' selection changes and ensure-visible requests to the BTabs stored in CB_Tabs, calling its
' Notify_Renamed with the tab's Index and a notification name. CB_Tabs must be set before Selected
' or Caption is changed or EnsureVisible is called, otherwise those calls raise a null reference
' error.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("BTab_NET.BTab")> Public Class BTab

    Public Event Notify(ByVal Index As Short, ByRef sNotify As String)

    Private mvarCaption As String
	Private mvarHeight As Integer
	Private mvarKey As String
	Private mvarIndex As Integer
    Private mvarLeft As Integer
    Private mvarTag As Object
	Private mvarToolTipText As String
    Private mvarWidth As Integer
	Private mvarSelected As Boolean

	Private mLevel As Integer
	Private mvarCB_Tabs As BTabs

    Friend Property CB_Tabs() As BTabs
		Get
            CB_Tabs = mvarCB_Tabs
        End Get
        Set(ByVal Value As BTabs)
            mvarCB_Tabs = Value
        End Set
    End Property

    Friend Property Level() As Integer
        Get
            Level = mLevel
        End Get
        Set(ByVal Value As Integer)
            mLevel = Value
        End Set
    End Property

    Property Selected() As Boolean
        Get
            Selected = mvarSelected
        End Get
        Set(ByVal Value As Boolean)
            ' Xor is true only when the new value differs, so assigning the current value again
            ' sends no notification.
            If mvarSelected Xor Value Then
                mvarSelected = Value
                CB_Tabs.Notify_Renamed(Index, "ntfySelected")
            End If
        End Set
    End Property

	''' <summary>
	''' Sets the selection without calling CB_Tabs, unlike Selected, so no notification is sent.
	''' </summary>
	Friend WriteOnly Property fSelected() As Boolean
        Set(ByVal Value As Boolean)
            mvarSelected = Value
        End Set
    End Property

    Property Left_Renamed() As Integer
        Get
            Left_Renamed = mvarLeft
        End Get
        Set(ByVal Value As Integer)
            mvarLeft = Value
        End Set
    End Property

    Property Width() As Integer
        Get
            Width = mvarWidth
        End Get
        Set(ByVal Value As Integer)
            mvarWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Tabs report a fixed top of 0; only the left edge, width and height are stored.
    ''' </summary>
    ReadOnly Property Top() As Integer
        Get
            Top = 0
        End Get
    End Property

    Property Height() As Integer
        Get
            Height = mvarHeight
        End Get
        Set(ByVal Value As Integer)
            mvarHeight = Value
        End Set
    End Property

    Property ToolTipText() As String
        Get
            ToolTipText = mvarToolTipText
        End Get
        Set(ByVal Value As String)
            mvarToolTipText = Value
        End Set
    End Property

    Property Tag() As Object
        Get
            Tag = mvarTag
        End Get
        Set(ByVal Value As Object)
            mvarTag = Value
        End Set
    End Property

    Property Index() As Integer
        Get
            Index = mvarIndex
        End Get
        Set(ByVal Value As Integer)
            mvarIndex = Value
        End Set
    End Property

    Property Key() As String
        Get
            Key = mvarKey
        End Get
        Set(ByVal Value As String)
            mvarKey = Value
        End Set
    End Property

    Property Caption() As String
        Get
            Caption = mvarCaption
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and the empty string as equal, so assigning ""
            ' to a tab with no caption yet sends no notification.
            If mvarCaption <> Value Then
                mvarCaption = Value
                CB_Tabs.Notify_Renamed(Index, "ntfyCaption")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True regardless of what the notification leads to.
    ''' </summary>
    Function EnsureVisible() As Boolean
		CB_Tabs.Notify_Renamed(Index, "ntfyEnsureVisible")
		EnsureVisible = True
	End Function

	Private Sub Class_Terminate_Renamed()
		mvarCB_Tabs = Nothing
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub


End Class
