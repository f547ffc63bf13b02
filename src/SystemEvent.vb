''' <summary>
''' Hooks one kind of Windows window event through user32's SetWinEventHook and raises each one
''' it receives as SystemEvent.
''' </summary>
Public Class SystemEvent

    ''' <summary>A window object was created</summary>
    Public Const EVENT_OBJECT_CREATE As UInteger = &H8000UI
    ''' <summary>A window object was destroyed</summary>
    Public Const EVENT_OBJECT_DESTROY As UInteger = &H8001UI
    ''' <summary>The callback runs in this process, not inside the process that raised the event</summary>
    Private Const WINEVENT_OUTOFCONTEXT As UInteger = 0

    ''' <summary>Signaled for every window event of the hooked type</summary>
    Public Event SystemEvent(ByVal hWinEventHook As IntPtr, ByVal eventType As UInteger, ByVal hwnd As IntPtr, ByVal idObject As Integer, ByVal idChild As Integer, ByVal dwEventThread As UInteger, ByVal dwmsEventTime As UInteger)

    Private Delegate Sub WinEventProc(ByVal hWinEventHook As IntPtr, ByVal eventType As UInteger, ByVal hwnd As IntPtr, ByVal idObject As Integer, ByVal idChild As Integer, ByVal dwEventThread As UInteger, ByVal dwmsEventTime As UInteger)

    Private Declare Function SetWinEventHook Lib "user32.dll" (ByVal eventMin As UInteger, ByVal eventMax As UInteger, ByVal hmodWinEventProc As IntPtr, ByVal lpfnWinEventProc As WinEventProc, ByVal idProcess As UInteger, ByVal idThread As UInteger, ByVal dwFlags As UInteger) As IntPtr

    ''' <summary>Held so that the callback is not collected while Windows still calls it</summary>
    Private m_WinEventProc As WinEventProc

    ''' <summary>
    ''' Hooks the window events of one type, for every process and thread
    ''' </summary>
    Public Sub New(ByVal eventType As UInteger)
        m_WinEventProc = AddressOf OnWinEvent
        SetWinEventHook(eventType, eventType, IntPtr.Zero, m_WinEventProc, 0, 0, WINEVENT_OUTOFCONTEXT)
    End Sub

    Private Sub OnWinEvent(ByVal hWinEventHook As IntPtr, ByVal eventType As UInteger, ByVal hwnd As IntPtr, ByVal idObject As Integer, ByVal idChild As Integer, ByVal dwEventThread As UInteger, ByVal dwmsEventTime As UInteger)
        RaiseEvent SystemEvent(hWinEventHook, eventType, hwnd, idObject, idChild, dwEventThread, dwmsEventTime)
    End Sub

End Class
