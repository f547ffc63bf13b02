Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class PersistTests

    ''' <summary>
    ''' The tests read each saved key back from "&lt;key&gt;.ini" in the folder of the assembly that
    ''' holds Persist.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(Persist).Assembly.Location)

    <Fact>
    Public Sub CheckedListBoxKeepsItemsAndTicks()
        Dim saved As New CheckedListBox
        saved.Items.Add("a", True)
        saved.Items.Add("b", False)
        Persist.Save("TestChecked", saved)
        ' Each line is the tick state, 1 or 0, a comma, then the item text, in list order.
        Assert.Equal({"1,a", "0,b"}, File.ReadAllLines(Path.Combine(Folder, "TestChecked.ini")))

        Dim loaded As New CheckedListBox
        Persist.Load("TestChecked", loaded)
        Assert.Equal({"a", "b"}, loaded.Items.Cast(Of String))
        ' Only index 0, "a", comes back ticked, because its line began with 1.
        Assert.Equal({0}, loaded.CheckedIndices.Cast(Of Integer))
    End Sub

    <Fact>
    Public Sub ListBoxRoundTrips()
        Dim saved As New ListBox
        saved.Items.AddRange({"x", "y"})
        Persist.Save("TestList", saved)

        Dim loaded As New ListBox
        Persist.Load("TestList", loaded)
        Assert.Equal({"x", "y"}, loaded.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub SerializableObjectRoundTrips()
        Persist.Save("TestObject", New List(Of String) From {"one", "two"})

        ' Typed As Object so that Load receives a general object rather than a list control.
        Dim loaded As Object = New List(Of String)
        Persist.Load("TestObject", loaded)
        Assert.Equal({"one", "two"}, loaded)
    End Sub

    <Fact>
    Public Sub MissingOrEmptyFileLeavesObjectAsItWas()
        Dim kept As Object = New List(Of String) From {"kept"}
        ' No test writes "TestMissing.ini", so Load finds no file and must leave both the object
        ' and the ListBox as they were.
        Persist.Load("TestMissing", kept)
        Assert.Equal({"kept"}, kept)

        Dim list As New ListBox
        Persist.Load("TestMissing", list)
        Assert.Empty(list.Items)
        ' An empty ListBox is saved and loaded again, and still has no items.
        Persist.Save("TestEmpty", list)
        Persist.Load("TestEmpty", list)
        Assert.Empty(list.Items)
    End Sub

End Class
