Imports System.IO
Imports Xunit

Public Class MainFormTests

    <Fact>
    Public Sub ListsComeBackAsTheyWereLeft()
        Dim first As New MainForm
        first.Show()
        first.clbNames.Items.Clear()
        ' The blank entry trims to nothing and is skipped, and the second "notepad" is already
        ' listed, so only "notepad" and "calc" are added, each ticked.
        For Each typed As String In {"notepad", " ", "notepad", "calc"}
            first.cbNames.Text = typed
            first.btnAddName.PerformClick()
        Next
        ' Index 1 is "calc", so once it is unticked the saved file reads "1,notepad" then
        ' "0,calc".
        first.clbNames.SetItemChecked(1, False)
        first.cbTitles.Text = "Untitled"
        first.btnAddTitle.PerformClick()
        first.Close()
        Dim folder As String = Path.GetDirectoryName(GetType(Persist).Assembly.Location)
        Assert.Equal({"1,notepad", "0,calc"}, File.ReadAllLines(Path.Combine(folder, "ProcessNames.ini")))

        Dim second As New MainForm
        second.Show()
        Assert.Equal({"notepad", "calc"}, second.clbNames.Items.Cast(Of String))
        Assert.Equal({"notepad"}, second.clbNames.CheckedItems.Cast(Of String))
        ' Contains rather than Equal, because the titles list is not cleared first and may still
        ' hold entries saved earlier.
        Assert.Contains("Untitled", second.clbTitles.CheckedItems.Cast(Of String))
        second.Close()
    End Sub

End Class
