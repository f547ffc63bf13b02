Public Class MainForm

    ''' <summary>Watches the ticked process names and window titles</summary>
    Private WithEvents m_Processes As New Processes

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text &= " - " & MachineID.ID
        ' Loading ticks the saved entries, and each tick reaches Processes through ItemCheck.
        Persist.Load("ProcessNames", clbNames)
        Persist.Load("ProcessTitles", clbTitles)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Persist.Save("ProcessNames", clbNames)
        Persist.Save("ProcessTitles", clbTitles)
    End Sub

    ''' <summary>
    ''' A ticked entry is watched, an unticked one is not.
    ''' </summary>
    Private Sub List_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles clbNames.ItemCheck, clbTitles.ItemCheck
        Dim entry As String = CStr(CType(sender, CheckedListBox).Items(e.Index))
        Dim watch As Boolean = (e.NewValue = CheckState.Checked)
        If sender Is clbNames Then
            If watch Then m_Processes.AddProcessName(entry) Else m_Processes.RemoveProcessName(entry)
        Else
            If watch Then m_Processes.AddProcessTitle(entry) Else m_Processes.RemoveProcessTitle(entry)
        End If
    End Sub

    ''' <summary>
    ''' Adds the typed or picked entry, ticked, unless it is blank or already listed.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddName.Click, btnAddTitle.Click
        Dim list As CheckedListBox = If(sender Is btnAddName, clbNames, clbTitles)
        Dim box As ComboBox = If(sender Is btnAddName, cbNames, cbTitles)
        Dim entry As String = box.Text.Trim
        If entry.Length > 0 AndAlso Not list.Items.Contains(entry) Then list.SetItemChecked(list.Items.Add(entry), True)
        box.Text = ""
    End Sub

    ''' <summary>
    ''' Unticks the selected entry, so that it is no longer watched, and removes it.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveName.Click, btnRemoveTitle.Click
        Dim list As CheckedListBox = If(sender Is btnRemoveName, clbNames, clbTitles)
        If list.SelectedIndex < 0 Then Exit Sub
        list.SetItemChecked(list.SelectedIndex, False)
        list.Items.RemoveAt(list.SelectedIndex)
    End Sub

    Private Sub m_Processes_ProcessListChangedNames(ByVal names() As String) Handles m_Processes.ProcessListChangedNames
        cbNames.Items.Clear()
        cbNames.Items.AddRange(names)
    End Sub

    Private Sub m_Processes_ProcessListChangedTitles(ByVal titles() As String) Handles m_Processes.ProcessListChangedTitles
        cbTitles.Items.Clear()
        cbTitles.Items.AddRange(titles)
    End Sub

    ''' <summary>
    ''' Lists the watched processes that are running.
    ''' </summary>
    Private Sub m_Processes_ProcessChanged(ByVal processId As Integer) Handles m_Processes.ProcessOpenedEvent, m_Processes.ProcessClosedEvent
        lbRunning.Items.Clear()
        For i As Integer = 0 To m_Processes.length - 1
            lbRunning.Items.Add(m_Processes(i).Id & " " & m_Processes(i).ProcessName & " " & m_Processes(i).MainWindowTitle)
        Next
    End Sub

End Class
