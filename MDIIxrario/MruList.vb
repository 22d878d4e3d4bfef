''' <summary>
''' The recent-files entries of a menu: at most mMaxEntries, newest first, above the menu's last item
''' (Beenden) and followed by a separator. They are kept under the application name, section "MRU",
''' with the VB registry functions. Clicking an entry raises OpenFile.
''' </summary>
Public Class MruList
    Public Event OpenFile(ByVal file_name As String)

    Private mAppName As String
    Private mMenu As ToolStripMenuItem
    Private mMaxEntries As Integer
    Private mFiles As New List(Of String)
    Private mItems As New List(Of ToolStripItem)

    Public Sub New(ByVal aAppName As String, ByVal aMenu As ToolStripMenuItem, ByVal aMaxEntries As Integer)
        mAppName = aAppName
        mMenu = aMenu
        mMaxEntries = aMaxEntries
        ' Reads keys File1 to File{mMaxEntries} in order and skips blank or missing ones, so gaps
        ' close up and newest-first order is kept.
        For i As Integer = 1 To mMaxEntries
            Dim aFile As String = GetSetting(mAppName, "MRU", "File" & i, "")
            If aFile <> "" Then mFiles.Add(aFile)
        Next
        showFiles()
    End Sub

    Public Sub Add(ByVal aFile As String)
        ' Drops any earlier copy, compared ordinally without case, so adding a file again moves it
        ' to the top instead of duplicating it.
        mFiles.RemoveAll(Function(f) String.Equals(f, aFile, StringComparison.OrdinalIgnoreCase))
        mFiles.Insert(0, aFile)
        If mFiles.Count > mMaxEntries Then mFiles.RemoveRange(mMaxEntries, mFiles.Count - mMaxEntries)
        saveFiles()
    End Sub

    Public Sub Remove(ByVal aFile As String)
        mFiles.RemoveAll(Function(f) String.Equals(f, aFile, StringComparison.OrdinalIgnoreCase))
        saveFiles()
    End Sub

    Private Sub saveFiles()
        For i As Integer = 1 To mMaxEntries
            ' Slots past the list's end are written empty, so after a Remove the key that held the
            ' last entry is cleared.
            SaveSetting(mAppName, "MRU", "File" & i, If(i <= mFiles.Count, mFiles(i - 1), ""))
        Next
        showFiles()
    End Sub

    Private Sub showFiles()
        ' Only items this object inserted are taken out; the menu's own items stay.
        For Each aItem As ToolStripItem In mItems
            mMenu.DropDownItems.Remove(aItem)
        Next
        mItems.Clear()
        ' With no files, neither entries nor the separator appear.
        If mFiles.Count = 0 Then Exit Sub
        For i As Integer = 0 To mFiles.Count - 1
            Dim aItem As New ToolStripMenuItem("&" & (i + 1) & " " & mFiles(i))
            aItem.Tag = mFiles(i)
            AddHandler aItem.Click, Sub(sender As Object, e As EventArgs) RaiseEvent OpenFile(CStr(CType(sender, ToolStripItem).Tag))
            mItems.Add(aItem)
        Next
        mItems.Add(New ToolStripSeparator)
        ' Entries start just before the last item, so three existing items give index 2; an empty
        ' menu gives 0.
        Dim aPos As Integer = Math.Max(mMenu.DropDownItems.Count - 1, 0)
        For Each aItem As ToolStripItem In mItems
            mMenu.DropDownItems.Insert(aPos, aItem)
            aPos += 1
        Next
    End Sub
End Class
