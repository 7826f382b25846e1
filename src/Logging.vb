' Logger keeps an in-memory list of LogEntry records and notifies listeners as each one is added.
' Both Add overloads build an entry stamped with the local time, append it to Items through
' DoAddEntry, then raise LogChanged carrying that entry.
Option Explicit On
Option Strict On

Public Class Logger
    Public Class LogChangedEventArgs
        Inherits EventArgs
        Public Property NewLogEntry As LogEntry
    End Class

    Public Delegate Sub LogChangedDelegateEventHandler(sender As Object, e As LogChangedEventArgs)

    Public Event LogChanged As LogChangedDelegateEventHandler

    Public Items As New List(Of LogEntry)

    Private lastEntry As LogEntry

    ''' <summary>
    ''' Holds the current level filter
    ''' </summary>
    Private _LevelView As LogLevel

    Public Property LevelView As LogLevel
        Get
            Return _LevelView
        End Get
        Set(value As LogLevel)
            _LevelView = value
        End Set
    End Property

    Public Sub Add(ByVal Message As String)
        Dim newEntry As New LogEntry(Message)
        DoAddEntry(newEntry)
    End Sub

    Public Sub Add(ByVal Message As String, LogLevel As LogLevel)
        Dim newEntry As New LogEntry(Message, LogLevel)
        DoAddEntry(newEntry)
    End Sub

    ''' <summary>
    ''' Items is appended to before the event is raised, so a handler that reads Items already sees
    ''' the new entry. Handlers run synchronously on the thread that called Add.
    ''' </summary>
    Private Sub DoAddEntry(newEntry As LogEntry)
        Items.Add(newEntry)
        Dim args = New LogChangedEventArgs With {.NewLogEntry = newEntry}
        RaiseEvent LogChanged(Me, args)
    End Sub
End Class

Public Class LogEntry
    Public Time As DateTime

    Public Level As LogLevel

    Public Message As String

    ''' <summary>
    ''' Entries created without a level are recorded as Information.
    ''' </summary>
    Public Sub New(ByVal msg As String)
        Time = Now
        Message = msg
        Level = LogLevel.Information
    End Sub

    Public Sub New(ByVal msg As String, lvl As LogLevel)
        Time = Now
        Message = msg
        Level = lvl
    End Sub
End Class
