Imports System.Threading
Imports Xunit

Public Class ProcessesTests

    ''' <summary>
    ''' Signals a top-level window creation as the hook does, with a zero child id.
    ''' </summary>
    Private Shared Sub Scan(ByVal watcher As Processes, ByVal hwnd As Integer)
        watcher.OnObjectCreated(IntPtr.Zero, SystemEvent.EVENT_OBJECT_CREATE, New IntPtr(hwnd), 0, 0, 0, 0)
    End Sub

    <Fact>
    Public Sub WatchedProcessOpensAndCloses()
        ' The worker Processes starts never completes, and xunit's context would wait for it.
        SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim current As Process = Process.GetCurrentProcess
        Dim watcher As New Processes
        Dim opened As New List(Of Integer), closed As New List(Of Integer)
        Dim names() As String = Nothing
        AddHandler watcher.ProcessOpenedEvent, Sub(id) opened.Add(id)
        AddHandler watcher.ProcessClosedEvent, Sub(id) closed.Add(id)
        AddHandler watcher.ProcessListChangedNames, Sub(n) names = n
        watcher.AddProcessName(current.ProcessName)
        watcher.AddProcessTitle(current.MainWindowTitle)

        Scan(watcher, 1)
        Assert.Equal({current.Id}, opened)
        Assert.Equal(1, watcher.length)
        Assert.Equal(current.Id, watcher(0).Id)
        Assert.Contains(current.ProcessName, names)

        watcher.RemoveProcessName(current.ProcessName)
        ' Calls within the 5-second interval are dropped.
        Thread.Sleep(5100)
        Scan(watcher, 2)
        Assert.Equal({current.Id}, closed)
        Assert.Equal(0, watcher.length)
    End Sub

End Class
