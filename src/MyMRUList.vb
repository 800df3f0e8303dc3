Option Explicit On
Option Strict On
Imports System.IO
Imports WMPLib

''' <summary>
''' Keeps an ordered list of recent file paths in three places: the m_FileNames collection, the
''' RecentFileList setting, and the drop-down items under the given menu. No path appears twice,
''' ignoring case. The constructor reads the setting and builds the items. Add, Remove and ClearList
''' first change m_FileNames, then rebuild the items with DisplayMruList and write the setting back
''' with SaveMruList. Choosing an item raises mru_click with the full path at that item's position.
''' </summary>
Public Class MyMRUList

    ' holds the top most drop-down menu item. EG: &File, &Project, &Tools
    Private m_FileMenu As ToolStripMenuItem
    ' how many MRU entries do we want to remember ?
    Private m_NumEntries As Integer
    ' used to keep track of the current filenames in the MRU list
    Private m_FileNames As Collection
    ' keeps track of the actual menu items located in the MRU list
    Private m_MenuItems As Collection

    ' contructor, pass it the menu item you want the MRU list appended to
    ' and the desired number of entries
    Public Sub New(ByVal file_menu As ToolStripMenuItem, ByVal num_entries As Integer)
        m_FileMenu = file_menu
        m_NumEntries = num_entries
        m_FileNames = New Collection
        m_MenuItems = New Collection

        ' load up the names of recently used files
        LoadMruList()
        ' create the drop down menu entries
        DisplayMruList()
    End Sub

    ' gets or sets the number of entries in the MRU list
    Public Property MruListLength() As Integer
        Get
            Return m_NumEntries
        End Get
        ' pass it the desired number of mru entries.
        Set(ByVal value As Integer)
            m_NumEntries = value
            ' Reloading applies the new limit to m_FileNames only; the menu shows it once
            ' DisplayMruList runs again.
            LoadMruList()
        End Set
    End Property

    ' retrieves the list of recently used filenames from the settings
    Private Sub LoadMruList()
        ' clear the current list
        If m_FileNames.Count > 0 Then
            m_FileNames.Clear()
        End If

        ' The setting may hold more names than the limit, so only the first m_NumEntries are read;
        ' blank entries are skipped, so the list can end up shorter.
        Dim numRetrieve As Integer = Math.Min(m_NumEntries, My.Settings.RecentFileList.Count)
        Dim fileName As String
        For index As Integer = 0 To numRetrieve - 1
            fileName = My.Settings.RecentFileList(index)
            If fileName <> String.Empty Then
                ' Keying by path lets Add insert before an existing item, and the Collection
                ' refuses a second item with the same key.
                m_FileNames.Add(Item:=fileName, Key:=fileName)
            End If
        Next
    End Sub

    ' saves the list of recently used filenames to the settings
    Private Sub SaveMruList()
        My.Settings.RecentFileList.Clear()
        ' Collection positions start at 1, so names are written most recent first, replacing
        ' whatever the setting held.
        For i As Integer = 1 To m_FileNames.Count
            My.Settings.RecentFileList.Add(m_FileNames(i).ToString)
        Next
    End Sub

    ' display the filenames in the MRU list
    Public Sub DisplayMruList()
        Dim mi As ToolStripMenuItem
        Dim new_mi As ToolStripMenuItem
        Dim i As Integer

        ' remove any old entries
        For Each mi In m_MenuItems
            m_FileMenu.DropDownItems.Remove(mi)
        Next mi
        m_MenuItems = New Collection

        If m_FileNames.Count > 0 Then
            ' there are recently used files; let the user choose one
            m_FileMenu.Enabled = True

            ' display them
            For i = 1 To m_FileNames.Count
                ' The "&" before the position gives each entry an access key, so "&2 C:\a.txt"
                ' shows as "2 C:\a.txt" with the 2 underlined.
                new_mi = New ToolStripMenuItem("&" & i.ToString & " " & DisplayUrl(m_FileNames.Item(i).ToString), Nothing, AddressOf MruItem_Click)
                m_MenuItems.Add(new_mi)
                m_FileMenu.DropDownItems.Add(new_mi)
            Next
        Else
            ' there are no recently used files
            m_FileMenu.Enabled = False
        End If
    End Sub

    ' a shorter version of the Url
    Private Function shortUrl(ByVal mruValue As String) As String
        Dim maxLengthDesired As Integer = 35
        Dim beginningChars As Integer = CInt(Math.Round(maxLengthDesired * 0.25, 0))
        Dim endingChars As Integer = CInt(Math.Round(maxLengthDesired * 0.75, 0))
        Dim exceeds As Integer = mruValue.Length - endingChars
        Dim theEnd As String
        Dim begin As String
        If exceeds > 0 Then
            theEnd = mruValue.Substring(mruValue.Length - endingChars)
            begin = mruValue.Substring(0, beginningChars)
            Return begin & " .. " & theEnd
        Else
            Return mruValue
        End If
    End Function

    ' condense URLs like this  C:\..\abc.x
    Private Function DisplayUrl(ByVal mruValue As String) As String

        Dim maxLengthDesired As Integer = 40
        Dim beginningChars As Integer = CInt(Math.Round(maxLengthDesired * 0.25, 0))
        Dim endingChars As Integer = CInt(Math.Round(maxLengthDesired * 0.75, 0))
        Dim exceeds As Integer = mruValue.Length - maxLengthDesired
        ' Paths of 40 characters or fewer are shown whole. For
        ' "C:\Users\Public\Documents\Projects\Report\notes.txt" (51 characters), withoutDrive is
        ' "...\notes.txt" (13), leaving 27 leading characters, so the result is
        ' "C:\Users\Public\Documents\P...\notes.txt".
        If exceeds > 0 Then
            Dim fileName As String = System.IO.Path.GetFileName(mruValue)
            Dim drive As String = mruValue.Substring(0, 1)
            ' A file name longer than the limit is shown as only its drive letter and name.
            If fileName.Length > maxLengthDesired Then
                Return String.Format("{0}:\...\{1}", drive, fileName)
            Else
                Dim withoutDrive As String = "...\" & mruValue.Substring(mruValue.Length - fileName.Length)
                If maxLengthDesired - withoutDrive.Length > 3 Then
                    Dim remnants As String = mruValue.Substring(0, maxLengthDesired - withoutDrive.Length)
                    Return String.Format("{0}{1}", remnants, withoutDrive)
                Else
                    ' File names of 33 to 40 characters end up here, because they would leave a
                    ' prefix of 3 characters or fewer.
                    Return String.Format("{0}:\...\{1}", drive, fileName)
                End If
            End If
        Else
            Return mruValue
        End If
    End Function

    ' user wants to open a specific file
    Public Event mru_click(ByVal mruPath As String)
    Private Sub MruItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer
        Dim mi As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        For i = 1 To m_FileNames.Count
            ' Positions in m_MenuItems match m_FileNames, because DisplayMruList rebuilds the
            ' items in the same order after every change.
            If m_MenuItems.Item(i) Is mi Then
                RaiseEvent mru_click(m_FileNames(i).ToString)
                Exit For
            End If
        Next i
    End Sub

    ' add a new file name
    Public Sub Add(ByVal file_name As String)
        Dim pos As Integer = FileNameIndex(file_name)

        ' FileNameIndex ignores case, so "C:\A.txt" and "c:\a.txt" count as one file. Removing the
        ' old copy first moves it to the top and keeps the key unique.
        If pos > 0 Then
            ' the file is already in the MRU list
            m_FileNames.Remove(pos)
        End If
        ' add the file to the collection
        If m_FileNames.Count > 0 Then
            ' insert the file name at the top of the list
            m_FileNames.Add(Item:=file_name, Key:=file_name, Before:=m_FileNames.Item(1))
        Else
            m_FileNames.Add(Item:=file_name, Key:=file_name)
        End If

        ' Here Count can exceed the limit by at most one, so removing position m_NumEntries + 1
        ' drops the oldest name.
        If m_FileNames.Count > m_NumEntries Then
            ' remove the last element
            m_FileNames.Remove(m_NumEntries + 1)
        End If

        ' add the new item
        DisplayMruList()
        ' store in settings for next time
        SaveMruList()
    End Sub

    ' find the position of a given filename
    Private Function FileNameIndex(ByVal file_name As String) As Integer
        Dim i As Integer
        For i = 1 To m_FileNames.Count
            If String.Equals(m_FileNames.Item(i).ToString, file_name, StringComparison.OrdinalIgnoreCase) Then Return i
        Next i
        ' 0 means not found, since valid positions start at 1.
        Return 0
    End Function

    ' remove a given filename
    Public Sub Remove(ByVal file_name As String)
        Dim pos As Integer

        pos = FileNameIndex(file_name)
        ' An unknown name leaves the menu and the setting unchanged.
        If pos > 0 Then
            m_FileNames.Remove(pos)
            DisplayMruList()
            SaveMruList()
        End If
    End Sub

    Public Sub ClearList()
        ' DisplayMruList then disables the menu, and SaveMruList empties the stored setting.
        m_FileNames.Clear()
        DisplayMruList()
        SaveMruList()
    End Sub

End Class
