' A small stand-in for the outside ExpTreeLib shell folder-tree library, written for this project
' over the file system (no shell, no PIDLs). It holds only the members frmImport18 uses: the folder
' tree ExpTree, the item CShItem, SystemImageListManager.GetIconIndex and
' CProcDataObject.MakeShellIDArray.
Imports System.Collections
Imports System.IO
Imports System.Windows.Forms

Namespace ExpTreeLib

    ''' <summary>
    ''' A folder tree. The root is the desktop folder; under it come My Computer, whose children are
    ''' the file system roots, and the desktop's subfolders. A node's children are read when it is
    ''' first expanded; until then a dummy child (Tag Nothing) shows the plus sign.
    ''' </summary>
    Public Class ExpTree
        Inherits UserControl

        Public Enum StartDir
            Desktop = 0
        End Enum

        Public Shared bShowShortCutOverLay As Boolean = False

        ''' <summary>Raised when a node is selected, with the item's Path.</summary>
        Public Event ExpTreeNodeSelected(ByVal pathName As String, ByVal CSI As CShItem)

        Private WithEvents tv As New TreeView
        Private m_StartDir As StartDir = StartDir.Desktop

        Public Sub New()
            tv.Dock = DockStyle.Fill
            tv.HideSelection = False
            Controls.Add(tv)
            Dim root As TreeNode = MakeNode(CShItem.GetDesktop())
            tv.Nodes.Add(root)
            FillNode(root)
            root.Expand()
        End Sub

        Public Property ShowRootLines() As Boolean
            Get
                Return tv.ShowRootLines
            End Get
            Set(ByVal value As Boolean)
                tv.ShowRootLines = value
            End Set
        End Property

        ''' <summary>Only Desktop exists, and the tree always starts there.</summary>
        Public Property StartUpDirectory() As StartDir
            Get
                Return m_StartDir
            End Get
            Set(ByVal value As StartDir)
                m_StartDir = value
            End Set
        End Property

        ''' <summary>
        ''' Expands the tree from the root down to the folder of CSI and selects its node, which
        ''' raises ExpTreeNodeSelected. A path not under the desktop is reached through My Computer.
        ''' </summary>
        Public Sub ExpandANode(ByVal CSI As CShItem)
            Dim cmp As StringComparison = CShItem.PathComparison
            Dim node As TreeNode = tv.Nodes(0)
            Do Until String.Equals(CType(node.Tag, CShItem).Path, CSI.Path, cmp)
                FillNode(node)
                node.Expand()
                Dim nxt As TreeNode = Nothing
                For Each child As TreeNode In node.Nodes
                    Dim item As CShItem = CType(child.Tag, CShItem)
                    Dim prefix As String = item.Path
                    If Not prefix.EndsWith(System.IO.Path.DirectorySeparatorChar) Then prefix &= System.IO.Path.DirectorySeparatorChar
                    If String.Equals(item.Path, CSI.Path, cmp) OrElse CSI.Path.StartsWith(prefix, cmp) Then
                        nxt = child
                        Exit For
                    End If
                    ' My Computer holds whatever no desktop subfolder holds.
                    If Not item.IsFileSystem Then nxt = child
                Next
                If nxt Is Nothing Then Exit Do
                node = nxt
            Loop
            node.EnsureVisible()
            tv.SelectedNode = node
        End Sub

        Private Shared Function MakeNode(ByVal CSI As CShItem) As TreeNode
            Dim node As New TreeNode(CSI.DisplayName)
            node.Tag = CSI
            node.Nodes.Add(New TreeNode(""))
            Return node
        End Function

        ''' <summary>Replaces the dummy child by the item's subfolders, once.</summary>
        Private Shared Sub FillNode(ByVal node As TreeNode)
            If node.Nodes.Count <> 1 OrElse node.Nodes(0).Tag IsNot Nothing Then Exit Sub
            node.Nodes.Clear()
            Dim dirs As ArrayList = CType(node.Tag, CShItem).GetDirectories(True)
            dirs.Sort()
            For Each CSI As CShItem In dirs
                node.Nodes.Add(MakeNode(CSI))
            Next
        End Sub

        Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tv.BeforeExpand
            FillNode(e.Node)
        End Sub

        Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tv.AfterSelect
            Dim CSI As CShItem = CType(e.Node.Tag, CShItem)
            RaiseEvent ExpTreeNodeSelected(CSI.Path, CSI)
        End Sub
    End Class

    ''' <summary>
    ''' One item: the desktop folder, My Computer (not in the file system; its Path is strMyComputer),
    ''' a file system root (a disk), a folder or a file. Sorting puts My Computer first, then folders
    ''' before files, each by name.
    ''' </summary>
    Public Class CShItem
        Implements IComparable

        Public Shared strMyComputer As String = "My Computer"
        Friend Shared ReadOnly PathComparison As StringComparison = If(System.IO.Path.DirectorySeparatorChar = "\"c, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)

        Private Enum Kind
            Desktop
            Computer
            Disk
            Folder
            File
        End Enum

        Private ReadOnly m_Path As String
        Private ReadOnly m_Name As String
        Private ReadOnly m_Kind As Kind

        Private Sub New(ByVal path As String, ByVal name As String, ByVal kind As Kind)
            m_Path = path
            m_Name = name
            m_Kind = kind
        End Sub

        ''' <summary>The desktop folder, or the user's home when there is none.</summary>
        Friend Shared Function GetDesktop() As CShItem
            Dim p As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            If p = "" OrElse Not Directory.Exists(p) Then p = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            Return New CShItem(p, "Desktop", Kind.Desktop)
        End Function

        Public ReadOnly Property DisplayName() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Path() As String
            Get
                Return m_Path
            End Get
        End Property

        Public ReadOnly Property IsDisk() As Boolean
            Get
                Return m_Kind = Kind.Disk
            End Get
        End Property

        Public ReadOnly Property IsFileSystem() As Boolean
            Get
                Return m_Kind <> Kind.Computer
            End Get
        End Property

        Public ReadOnly Property IsFolder() As Boolean
            Get
                Return m_Kind <> Kind.File
            End Get
        End Property

        Public ReadOnly Property IsLink() As Boolean
            Get
                Return m_Kind = Kind.File AndAlso m_Path.EndsWith(".lnk", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>The size in bytes of a file; 0 for anything else.</summary>
        Public ReadOnly Property Length() As Long
            Get
                If m_Kind <> Kind.File Then Return 0
                Return New FileInfo(m_Path).Length
            End Get
        End Property

        Public ReadOnly Property TypeName() As String
            Get
                Select Case m_Kind
                    Case Kind.Computer
                        Return "System Folder"
                    Case Kind.Disk
                        Return "Local Disk"
                    Case Kind.File
                        Dim ext As String = System.IO.Path.GetExtension(m_Path)
                        If ext.Length < 2 Then Return "File"
                        Return ext.Substring(1).ToUpper & " File"
                    Case Else
                        Return "File Folder"
                End Select
            End Get
        End Property

        ''' <summary>DateTime.MinValue for My Computer.</summary>
        Public ReadOnly Property LastWriteTime() As DateTime
            Get
                Select Case m_Kind
                    Case Kind.Computer
                        Return DateTime.MinValue
                    Case Kind.File
                        Return File.GetLastWriteTime(m_Path)
                    Case Else
                        Return Directory.GetLastWriteTime(m_Path)
                End Select
            End Get
        End Property

        ''' <summary>The name shown in the file list: the file or folder name, or the root path of a disk.</summary>
        Public Function GetFileName() As String
            Return m_Name
        End Function

        ''' <summary>
        ''' The subfolders, or for My Computer the file system roots ("/" on Linux), or for the
        ''' desktop My Computer and the desktop's subfolders. Each call reads the file system anew,
        ''' so doRefresh (always True from the form) changes nothing. Unreadable folders give none.
        ''' </summary>
        Public Function GetDirectories(ByVal doRefresh As Boolean) As ArrayList
            Dim list As New ArrayList
            Try
                Select Case m_Kind
                    Case Kind.File
                    Case Kind.Computer
                        For Each d As String In Directory.GetLogicalDrives()
                            list.Add(New CShItem(d, d, Kind.Disk))
                        Next
                    Case Else
                        If m_Kind = Kind.Desktop Then list.Add(New CShItem(strMyComputer, strMyComputer, Kind.Computer))
                        For Each d As String In Directory.GetDirectories(m_Path)
                            list.Add(New CShItem(d, System.IO.Path.GetFileName(d), Kind.Folder))
                        Next
                End Select
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
            Return list
        End Function

        ''' <summary>The files of a folder, desktop or disk; none for My Computer or a file.</summary>
        Public Function GetFiles() As ArrayList
            Dim list As New ArrayList
            If m_Kind = Kind.Computer OrElse m_Kind = Kind.File Then Return list
            Try
                For Each f As String In Directory.GetFiles(m_Path)
                    list.Add(New CShItem(f, System.IO.Path.GetFileName(f), Kind.File))
                Next
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
            Return list
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim other As CShItem = CType(obj, CShItem)
            If IsFileSystem <> other.IsFileSystem Then Return If(IsFileSystem, 1, -1)
            If IsFolder <> other.IsFolder Then Return If(IsFolder, -1, 1)
            Return String.Compare(m_Name, other.m_Name, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

    Public Class SystemImageListManager
        ''' <summary>
        ''' There is no system image list here: 0 for a folder, 1 for a file. lv1 has no image list,
        ''' so the index only marks which it is.
        ''' </summary>
        Public Shared Function GetIconIndex(ByVal item As CShItem, ByVal ShowOverlay As Boolean, ByVal GetOpenIcon As Boolean) As Integer
            Return If(item.IsFolder, 0, 1)
        End Function
    End Class

    Public Class CProcDataObject
        ''' <summary>There are no shell ID lists here, so there is no stream to give: Nothing.</summary>
        Public Shared Function MakeShellIDArray(ByVal items As ArrayList) As MemoryStream
            Return Nothing
        End Function
    End Class

End Namespace
