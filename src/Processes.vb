Imports System.Diagnostics
Imports System.ComponentModel

''' <summary>
''' Fires events when processes are opened or closed, gives names of all processes running, 
''' and gives access to currently running processes at a given index.
''' </summary>
Public Class Processes

    ''' <summary>Background worker that waits between polls until it is cancelled</summary>
    Private WithEvents bwCheckProcesses As BackgroundWorker

    ''' <summary>
    ''' Interval in seconds, shared by every instance. It is both the minimum gap between scans in
    ''' CheckProcesses and the worker's sleep, for example 5 * 1000 = 5000 ms.
    ''' </summary>
    Private Shared SecondPollTimeToDetectProcessClosingsAndOpenings As Integer = 5

    ''' <summary>Signals when a window object is created; handled by OnObjectCreated</summary>
    Public WithEvents ObjectCreated As SystemEvent
    ''' <summary>Signals when a window object is destroyed; handled by OnObjectDestroyed</summary>
    Public WithEvents ObjectDestroyed As SystemEvent

    ''' <summary>Signaled by OnProcessChange when a process is closed</summary>
    Public Event ProcessClosedEvent(ByVal processId As Integer)
    ''' <summary>Signaled by OnProcessChange when a process is opened</summary>
    Public Event ProcessOpenedEvent(ByVal processId As Integer)
    ''' <summary>Signaled by OnProcessChange when a new process name is detected</summary>
    Public Event ProcessListChangedNames(ByVal names() As String)
    ''' <summary>Signaled by OnProcessChange when a new process title is detected</summary>
    Public Event ProcessListChangedTitles(ByVal titles() As String)

    ''' <summary>Current list of processes which have been requested to watch, by id</summary>
    Dim ProcessList As SortedList
    ''' <summary>Process names requested to watch</summary>
    Dim ProcessNames As ArrayList
    ''' <summary>Process titles requested to watch</summary>
    Dim ProcessTitles As ArrayList
    ''' <summary>All running processes including temporary processes, by handle</summary>
    Dim ProcessListAll As Hashtable
    ''' <summary>All process names</summary>
    Dim ProcessNamesAll As ArrayList
    ''' <summary>All window titles</summary>
    Dim ProcessTitlesAll As ArrayList
    ''' <summary>The comma separated ProcessNamesAll list from the last time CheckProcesses ran</summary>
    Dim ProcessNamesPrev As String
    ''' <summary>The comma separated ProcessTitlesAll list from the last time CheckProcesses ran</summary>
    Dim ProcessTitlesPrev As String

    ''' <summary>The time CheckProcesses was last run</summary>
    Dim LastChecked As Date
    ''' <summary>Whether CheckProcesses was last prevented from running due to SecondPollTimeToDetectProcessClosingsAndOpenings</summary>
    Dim LastCheckDenied As Boolean

    ''' <summary>The window handle of the process passed to CheckProcesses last</summary>
    Dim LastCheckedHwnd As String
    ''' <summary>The last window handle attempted to be processed by CheckProcesses</summary>
    Dim LastCheckedHwndAttempted As String

    ''' <summary>
    ''' Makes the lists, hooks window creation and destruction, and starts the background worker.
    ''' </summary>
    Public Sub New()
        ProcessList = New SortedList
        ProcessNames = New ArrayList
        ProcessTitles = New ArrayList
        ProcessListAll = New Hashtable
        ProcessNamesAll = New ArrayList
        ProcessTitlesAll = New ArrayList
        ObjectCreated = New SystemEvent(SystemEvent.EVENT_OBJECT_CREATE)
        ObjectDestroyed = New SystemEvent(SystemEvent.EVENT_OBJECT_DESTROY)
        bwCheckProcesses = New BackgroundWorker With {.WorkerSupportsCancellation = True}
        bwCheckProcesses.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' A transient process has closed or opened, and the processlist should begin polling to detect process changes until everything settles.
    ''' </summary>
    Public Sub OnObjectCreated(ByVal hWinEventHook As IntPtr, ByVal eventType As UInteger, ByVal hwnd As IntPtr, ByVal idObject As Integer, ByVal idChild As Integer, ByVal dwEventThread As UInteger, ByVal dwmsEventTime As UInteger) Handles ObjectCreated.SystemEvent
        ' Only the creation of a window itself, whose idChild is zero, leads to a check. The handle
        ' becomes 16 hex digits, for example 0x1A2B gives "0000000000001A2B".
        If idChild = 0 Then CheckProcesses(hwnd.ToString("X16"))
    End Sub

    ''' <summary>
    ''' A transient process has closed or opened, and the processlist should begin polling to detect process changes until everything settles.
    ''' </summary>
    Public Sub OnObjectDestroyed(ByVal hWinEventHook As IntPtr, ByVal eventType As UInteger, ByVal hwnd As IntPtr, ByVal idObject As Integer, ByVal idChild As Integer, ByVal dwEventThread As UInteger, ByVal dwmsEventTime As UInteger) Handles ObjectDestroyed.SystemEvent
        ' Only destroyed windows whose handle was a main window in the last scan lead to a check.
        ' ProcessListAll is keyed by IntPtr, which compares by value.
        If ProcessListAll.Contains(hwnd) Then CheckProcesses("FFFFFFFFFFFFFFFF")
    End Sub

    ''' <summary>
    ''' Compares the current processlist to the running processes on every poll 
    ''' and handles the addition (startups) and removal (closures) of processes.
    ''' </summary>
    Private Sub CheckProcesses(Optional ByVal Hwnd As String = "FFFFFFFFFFFFFFFF")
        ' LastChecked starts at the default Date, so the first call always passes this gate.
        Dim TimeDiff As TimeSpan = New TimeSpan(Microsoft.VisualBasic.Now.Ticks - LastChecked.Ticks)
        ' Calls within the interval are dropped. They only record their handle, so only the latest
        ' dropped handle is kept.
        If TimeDiff.TotalSeconds < SecondPollTimeToDetectProcessClosingsAndOpenings Then
            LastCheckDenied = True
            LastCheckedHwndAttempted = Hwnd
            Exit Sub
        End If
        ' The stamp is taken before the handle test, so a call that exits below still restarts the
        ' interval.
        LastChecked = Microsoft.VisualBasic.Now
        LastCheckDenied = False
        ' A scan is skipped only when this handle is the one last scanned and no call with another
        ' handle was dropped since. After a scan both are set equal.
        If Hwnd = LastCheckedHwnd AndAlso LastCheckedHwndAttempted = LastCheckedHwnd Then Exit Sub
        LastCheckedHwnd = Hwnd
        LastCheckedHwndAttempted = Hwnd

        Dim ProcessNamesCSV As String, ProcessTitlesCSV As String

        Try
            ' Only this table is cleared each scan. ProcessNamesAll and ProcessTitlesAll are not
            ' cleared here, so entries of exited processes stay and the change events reflect
            ' additions only.
            ProcessListAll.Clear()
            ' Each process has a Try of its own, so one that exits mid-scan and throws is skipped
            ' and the rest of the enumeration goes on.
            Dim allProcesses() As Process = System.Diagnostics.Process.GetProcesses
            For i As Integer = 0 To allProcesses.Length - 1
                Try
                    ' Processes without a main window have a zero handle. The Contains test avoids the
                    ' exception Hashtable.Add throws on a duplicate key.
                    If allProcesses(i).MainWindowHandle <> IntPtr.Zero AndAlso Not ProcessListAll.Contains(allProcesses(i).MainWindowHandle) Then
                        ProcessListAll.Add(allProcesses(i).MainWindowHandle, Nothing)
                    End If
                    Dim processname As String = allProcesses(i).ProcessName.Trim
                    If processname IsNot Nothing AndAlso processname.Length > 0 AndAlso Not ProcessNamesAll.Contains(processname) Then
                        ProcessNamesAll.Add(processname)
                    End If
                    ProcessNamesAll.Sort()
                    Dim Title As String = Trim(allProcesses(i).MainWindowTitle)
                    If Title IsNot Nothing AndAlso Title.Length > 0 AndAlso Not ProcessTitlesAll.Contains(Title) Then
                        ProcessTitlesAll.Add(Title)
                    End If
                    ProcessTitlesAll.Sort()
                Catch ex As Exception
                    Debug.WriteLine(ex.ToString)
                End Try
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try

        Try
            Dim ListOfProcessList As New SortedList
            ' With no watched names the upper bound is -1, giving an empty array and no matches.
            Dim ArrayOfProcesslist(ProcessNames.Count - 1)() As Process
            For i As Integer = 0 To ProcessNames.Count - 1
                Dim processname As String = ProcessNames(i)
                ArrayOfProcesslist(i) = System.Diagnostics.Process.GetProcessesByName(processname)
                For x As Integer = 0 To ArrayOfProcesslist(i).Length - 1
                    ' Both rules apply: the name must match and the untrimmed MainWindowTitle must
                    ' equal a watched title exactly. A process found again under a name that differs
                    ' only in case is added once, and one that exits mid-scan and throws is skipped.
                    Try
                        If ProcessTitles.Contains(ArrayOfProcesslist(i)(x).MainWindowTitle) AndAlso Not ListOfProcessList.ContainsKey(ArrayOfProcesslist(i)(x).Id) Then
                            ListOfProcessList.Add(ArrayOfProcesslist(i)(x).Id, ArrayOfProcesslist(i)(x))
                        End If
                    Catch ex As Exception
                        Debug.WriteLine(ex.ToString)
                    End Try
                Next
            Next

            ' SortedList keys are ascending, so open events are raised in ascending process id
            ' order.
            For Each pId As Integer In ListOfProcessList.Keys
                If Not ProcessList.ContainsKey(pId) Then
                    ProcessList.Add(pId, ListOfProcessList(pId))
                    OnProcessChange(1, pId)
                End If
            Next

            ' Keys are copied because removing from ProcessList while enumerating its Keys would
            ' invalidate the enumerator.
            Dim arrProcessKeys(ProcessList.Count - 1) As Integer
            ProcessList.Keys.CopyTo(arrProcessKeys, 0)
            For i As Integer = 0 To arrProcessKeys.Length - 1
                If Not ListOfProcessList.ContainsKey(arrProcessKeys(i)) Then
                    ProcessList.Item(arrProcessKeys(i)) = Nothing
                    ProcessList.Remove(arrProcessKeys(i))
                    OnProcessChange(0, arrProcessKeys(i))
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try

        ' Sorting makes the CSV comparison independent of enumeration order.
        ProcessNamesAll.Sort()
        ProcessTitlesAll.Sort()

        ' For example, {"explorer", "notepad"} gives "explorer,notepad". OnProcessChange splits on
        ' commas, so a name or title containing a comma reaches handlers as separate entries.
        ProcessNamesCSV = Join(ProcessNamesAll.ToArray, ",")
        ProcessTitlesCSV = Join(ProcessTitlesAll.ToArray, ",")

        ' VB treats a Nothing string as empty, so an empty list on the first scan raises no event.
        If ProcessNamesPrev <> ProcessNamesCSV Then
            ProcessNamesPrev = ProcessNamesCSV
            OnProcessChange(2, ProcessNamesCSV)
        End If

        If ProcessTitlesPrev <> ProcessTitlesCSV Then
            ProcessTitlesPrev = ProcessTitlesCSV
            OnProcessChange(3, ProcessTitlesCSV)
        End If

    End Sub

    ''' <summary>
    ''' Signals object events, bubbling events to handlers.
    ''' </summary>
    ''' <param name="progress">0 = remove; 1 = add; 2 = processname list changed; 3 = process title list changed</param>
    ''' <param name="e">Integer = processid; String = comma separated names; String = comma separated titles</param>
    Public Sub OnProcessChange(ByVal progress As Integer, ByVal e As Object)
        ' Codes other than 0 to 3 are ignored.
        If progress = 0 Then
            If ProcessClosedEventEvent IsNot Nothing AndAlso ProcessClosedEventEvent.GetInvocationList.Length > 0 Then
                RaiseEvent ProcessClosedEvent(e)
            End If
        ElseIf progress = 1 Then
            If ProcessOpenedEventEvent IsNot Nothing AndAlso ProcessOpenedEventEvent.GetInvocationList.Length > 0 Then
                RaiseEvent ProcessOpenedEvent(e)
            End If
        ElseIf progress = 2 Then
            If ProcessListChangedNamesEvent IsNot Nothing AndAlso ProcessListChangedNamesEvent.GetInvocationList.Length > 0 Then
                RaiseEvent ProcessListChangedNames(CType(e, String).Split(","c))
            End If
        ElseIf progress = 3 Then
            If ProcessListChangedTitlesEvent IsNot Nothing AndAlso ProcessListChangedTitlesEvent.GetInvocationList.Length > 0 Then
                RaiseEvent ProcessListChangedTitles(CType(e, String).Split(","c))
            End If
        End If
    End Sub

    ''' <summary>
    ''' BackgroundWorker: Sleeps SecondPollTimeToDetectProcessClosingsAndOpenings seconds at a time until cancelled
    ''' </summary>
    Private Sub bwCheckProcesses_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCheckProcesses.DoWork
        ' This loop performs no scan. It only sleeps, so a cancel request can take up to one full
        ' interval to be seen.
        While True
            If bwCheckProcesses.CancellationPending Then
                ' Setting Cancel marks the worker's completion as cancelled.
                e.Cancel = True
                Exit Sub
            End If
            Threading.Thread.Sleep(SecondPollTimeToDetectProcessClosingsAndOpenings * 1000)
        End While
    End Sub

    ''' <summary>
    ''' Adds a process name to the list being watched
    ''' </summary>
    Public Sub AddProcessName(ByVal name As String)
        ' Contains is case-sensitive, so names differing only in case are both kept.
        If Not ProcessNames.Contains(name) Then ProcessNames.Add(name)
    End Sub

    ''' <summary>
    ''' Removes a process name from the list being watched
    ''' </summary>
    Public Sub RemoveProcessName(ByVal name As String)
        If ProcessNames.Contains(name) Then ProcessNames.Remove(name)
    End Sub

    ''' <summary>
    ''' Adds a process title to the list being watched
    ''' </summary>
    Public Sub AddProcessTitle(ByVal title As String)
        ' Titles are compared without trimming, so they must equal the window title exactly.
        If Not ProcessTitles.Contains(title) Then ProcessTitles.Add(title)
    End Sub

    ''' <summary>
    ''' Removes a process title from the list being watched
    ''' </summary>
    Public Sub RemoveProcessTitle(ByVal title As String)
        If ProcessTitles.Contains(title) Then ProcessTitles.Remove(title)
    End Sub

    ''' <summary>
    ''' Accesses the process at an index
    ''' </summary>
    Default Public ReadOnly Property process(ByVal index As Integer) As Process
        Get
            Dim res As Process = Nothing
            ' An out-of-range index returns Nothing instead of throwing. Indexes follow ascending
            ' process id.
            If index >= 0 AndAlso index < ProcessList.Count Then
                Try
                    res = ProcessList.GetByIndex(index)
                Catch ex As Exception
                    Debug.WriteLine(ex.ToString)
                End Try
            End If
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Accesses the number of processes
    ''' </summary>
    Public ReadOnly Property length() As Integer
        Get
            ' This is the count of matched processes as of the last completed scan.
            Return ProcessList.Count
        End Get
    End Property

End Class
