' Lets the user pick a folder and file name on the SQL Server machine rather than the local disk,
' by running server-side extended procedures over the given connection. When the form is first
' shown, xp_availablemedia supplies the root paths, each becomes a top-level node, and xp_dirtree
' fills one level beneath it. Expanding a node loads one level into each of its children, so their
' expand markers appear ahead of time. A node's image index is the only record of whether it is a
' closed folder, an open folder or a file, and the select, expand and OK handlers branch on it.
' After OK, FileName holds the chosen folder joined with the typed name.
Imports System.Data.SqlClient
Imports System.IO

Public Class SQLServerFileDialog

#Region "Internal Definitions"

    ''' <summary>
    ''' These indexes also mark a node's kind, so ImageIndex and SelectedImageIndex must be changed
    ''' together or the handlers that test one of them misread the node.
    ''' </summary>
    Private Const ICON_CLOSED_FOLDER As Integer = 0
    Private Const ICON_OPEN_FOLDER As Integer = 1
    Private Const ICON_FILE As Integer = 2

#End Region

#Region "Private Variables"

    Private ReadOnly _connectionString As String
    ''' <summary>
    ''' Holds the file device passed in, which Shown uses to preselect a node; it is replaced only
    ''' when OK succeeds.
    ''' </summary>
    Private _fileName As String = String.Empty

#End Region

#Region "Constructor"

    Public Sub New(ByVal connectionString As String, ByVal fileDevice As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _connectionString = connectionString

        _fileName = fileDevice

    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property FileName() As String
        Get
            Return _fileName
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The root node's Tag holds the path itself, and its first level of entries is loaded at once
    ''' so it can be expanded.
    ''' </summary>
    Private Sub LoadFolderTree(ByVal path As String)
        'Add it to our Treeview Control
        Dim newNode As TreeNode = TreeView1.Nodes.Add(path)

        newNode.Tag = path
        newNode.ImageIndex = ICON_CLOSED_FOLDER
        newNode.SelectedImageIndex = newNode.ImageIndex

        LoadDirectory(path, newNode)
    End Sub

    ''' <summary>
    ''' Loads entries only when the node has no children yet, so expanding a node again adds no
    ''' duplicates. Under On Error Resume Next a failed query or row is skipped, and the node keeps
    ''' whatever children were added before the failure.
    ''' </summary>
    Public Sub LoadDirectory(ByVal dirPath As String, ByVal node As TreeNode)
        On Error Resume Next

        If node.Nodes.Count = 0 Then

            Using conn As New SqlConnection(_connectionString)
                ' With depth 1 and the file flag 1, xp_dirtree returns rows of name, depth and
                ' file flag; the flag in column 2 is "1" for a file and "0" for a folder.
                Dim cmd As New SqlCommand("EXEC master.dbo.xp_dirtree @dirPath, 1, 1", conn)
                cmd.Parameters.AddWithValue("@dirPath", dirPath)
                Dim tableDirInfo As New DataTable
                Dim dataAdapter As New SqlDataAdapter

                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(tableDirInfo)

                For Each rowDirInfo As DataRow In tableDirInfo.Rows
                    Select Case rowDirInfo(2).ToString()
                        Case "0"
                            Dim newPathNode As New TreeNode(rowDirInfo(0).ToString())
                            ' The Tag stores the full path. For example, dirPath "D:\Backup" and
                            ' the name "Data" give "D:\Backup\Data", which later loads and the OK
                            ' button read.
                            newPathNode.Tag = Path.Combine(dirPath, rowDirInfo(0).ToString())
                            newPathNode.ImageIndex = ICON_CLOSED_FOLDER
                            newPathNode.SelectedImageIndex = newPathNode.ImageIndex
                            node.Nodes.Add(newPathNode)
                        Case "1"
                            Dim newFileNode As New TreeNode(rowDirInfo(0).ToString())
                            newFileNode.Tag = Path.Combine(dirPath, rowDirInfo(0).ToString())
                            newFileNode.ImageIndex = ICON_FILE
                            newFileNode.SelectedImageIndex = newFileNode.ImageIndex
                            node.Nodes.Add(newFileNode)
                    End Select
                Next
                ' Destroy the connection objects
                SqlConnection.ClearPool(conn)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Only the expanded node's children are loaded, one level each, which is enough to show expand
    ''' markers on the visible level.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        If e.Node.ImageIndex = ICON_CLOSED_FOLDER Then
            e.Node.ImageIndex = ICON_OPEN_FOLDER
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        End If
        ' Node Expanded, expand nodes children
        For Each subNode As TreeNode In e.Node.Nodes
            LoadDirectory(CType(subNode.Tag, String), subNode)
        Next
    End Sub

    Private Sub TreeView1_AfterCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCollapse
        If e.Node.ImageIndex = ICON_OPEN_FOLDER Then
            e.Node.ImageIndex = ICON_CLOSED_FOLDER
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        End If
    End Sub

    ''' <summary>
    ''' Trims each piece and joins the pieces with Path.Combine. Because VB treats a Nothing string
    ''' as equal to "", an empty first piece does not start the result. For example, ("", " db.bak
    ''' ") gives "db.bak", and ("D:\Backup", "db.bak") gives "D:\Backup\db.bak".
    ''' </summary>
    Private Function AppendPath(ByVal ParamArray args() As String)
        Dim sBuffer As String = Nothing

        For i As Integer = 0 To args.GetUpperBound(0)
            Dim sTemp As String
            sTemp = Trim(args(i))
            If sBuffer <> Nothing Then
                sBuffer = Path.Combine(sBuffer, sTemp)
            Else
                sBuffer = sTemp
            End If
        Next
        Return sBuffer
    End Function

    ''' <summary>
    ''' A selected folder supplies its own Tag and a selected file supplies its parent folder's Tag.
    ''' With nothing selected, the typed name alone becomes FileName.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Dim sPath As String = String.Empty

        If TreeView1.SelectedNode IsNot Nothing Then
            Select Case TreeView1.SelectedNode.ImageIndex
                Case ICON_CLOSED_FOLDER, ICON_OPEN_FOLDER
                    sPath = CType(TreeView1.SelectedNode.Tag, String)
                Case ICON_FILE
                    ' File nodes are only ever added under folder nodes, so a file node always has
                    ' a parent here.
                    sPath = CType(TreeView1.SelectedNode.Parent.Tag, String)
            End Select
        End If

        If Trim(txtFileName.Text) <> String.Empty Then
            _fileName = AppendPath(sPath, Trim(txtFileName.Text))
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            ' A blank name leaves the dialog open, and the message is built from the label's text.
            MsgBox(lblFileName.Text & " cannot be blank. Please select a valid " & lblFileName.Text & ".", MsgBoxStyle.Critical, Me.Text)
        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Selecting a file copies its name into the name box. Selecting a folder previews that folder
    ''' joined with the name already typed.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        Select Case e.Node.SelectedImageIndex
            Case ICON_FILE
                txtFileName.Text = e.Node.Text
                txtSelectedFile.Text = CType(e.Node.Tag, String)
            Case ICON_CLOSED_FOLDER, ICON_OPEN_FOLDER
                txtSelectedFile.Text = AppendPath(CType(e.Node.Tag, String), txtFileName.Text)
        End Select

    End Sub

    ''' <summary>
    ''' xp_instance_regread resolves this key for the server's instance and returns one row whose
    ''' column 1 holds the data. When no row comes back, the result is an empty string.
    ''' </summary>
    Private Function ReadRegistryValue(ByVal sKey As String) As String
        Dim sRegValue As String = String.Empty

        Using conn As New SqlConnection(_connectionString)
            Dim cmd As New SqlCommand("EXEC master.dbo.xp_instance_regread N'HKEY_CURRENT_USER', N'Software\Microsoft\MSSQLServer', @key", conn)
            cmd.Parameters.AddWithValue("@key", sKey)
            Dim tableKeyInfo As New DataTable
            Dim dataAdapter As New SqlDataAdapter

            dataAdapter.SelectCommand = cmd
            dataAdapter.Fill(tableKeyInfo)

            If tableKeyInfo.Rows.Count > 0 Then
                sRegValue = tableKeyInfo.Rows(0).Item(1)
            End If

            ' Destroy the connection objects
            SqlConnection.ClearPool(conn)
        End Using

        Return sRegValue
    End Function

    Private Sub SQLServerFileDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Try

            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ' The tree-count check limits loading to the first time the form is shown.
            If (_connectionString IsNot Nothing) And (TreeView1.Nodes.Count < 1) Then

                Dim connSettings As New SqlConnectionStringBuilder(_connectionString)

                If connSettings.DataSource = "localhost" Then
                    Me.Text = "File Device Location - (local)"
                Else
                    Me.Text = "File Device Location - (" & connSettings.DataSource & ")"
                End If

                Using conn As New SqlConnection(_connectionString)
                    ' Each returned row carries a root path in column 0, which becomes one
                    ' top-level node.
                    Dim cmd As New SqlCommand("master.dbo.xp_availablemedia 2", conn)
                    Dim tableDirInfo As New DataTable
                    Dim dataAdapter As New SqlDataAdapter

                    dataAdapter.SelectCommand = cmd
                    dataAdapter.Fill(tableDirInfo)

                    For Each rowDirInfo As DataRow In tableDirInfo.Rows
                        LoadFolderTree(rowDirInfo(0).ToString)
                    Next

                    ' Destroy the connection objects
                    SqlConnection.ClearPool(conn)

                    Dim sFilePath As String = Me.FileName
                    ' When no file device was passed in, the start path falls back to the server's
                    ' LastBackupFileDir registry value.
                    If sFilePath = String.Empty Then sFilePath = ReadRegistryValue("LastBackupFileDir")

                    If sFilePath <> String.Empty Then

                        Dim dirArray(), sPath As String
                        Dim isBase As Boolean = True
                        Dim nodeSelected As TreeNode = Nothing
                        Dim nodeCollection As TreeNodeCollection = TreeView1.Nodes

                        ' The path is walked one segment at a time. The first segment gets a
                        ' separator appended so it matches a root's text, so "D:\Backup\db.bak" is
                        ' tried as "D:\", then "Backup", then "db.bak".
                        dirArray = sFilePath.Split(Path.DirectorySeparatorChar)

                        For Each sNode As String In dirArray

                            If isBase Then
                                sPath = sNode + Path.DirectorySeparatorChar
                                isBase = False
                            Else
                                sPath = sNode
                            End If

                            Dim found As Boolean = False

                            For Each currentNode As TreeNode In nodeCollection

                                ' Matching ignores case. Each match descends a level and loads its
                                ' children's entries, so the next segment can be found among them.
                                If UCase(currentNode.Text) = UCase(sPath) Then
                                    nodeSelected = currentNode
                                    nodeCollection = currentNode.Nodes

                                    For Each subNode As TreeNode In currentNode.Nodes
                                        LoadDirectory(CType(subNode.Tag, String), subNode)
                                    Next

                                    found = True

                                    Exit For
                                End If

                            Next

                            ' The first segment that matches nothing becomes the typed file name,
                            ' and the walk stops there. A path such as "D:\Backup\" ends with an
                            ' empty segment, which leaves the name box empty.
                            If found = False Then
                                txtFileName.Text = sPath
                                Exit For
                            End If

                        Next

                        If nodeSelected IsNot Nothing Then
                            ' Setting SelectedNode fires AfterSelect, which fills the text boxes,
                            ' and Expand fires AfterExpand.
                            TreeView1.SelectedNode = nodeSelected
                            TreeView1.SelectedNode.Expand()
                        End If

                    End If
                End Using
            End If
        Catch ex As Exception
            ' Any failure while loading shows the message and closes the dialog without a result.
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "File Device")
            Me.Close()
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        ' Clicking a closed folder switches it to the open icon even if it is not expanded.
        If e.Node.SelectedImageIndex = ICON_CLOSED_FOLDER Then
            e.Node.ImageIndex = ICON_OPEN_FOLDER
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        End If

    End Sub

    ''' <summary>
    ''' Before the selection moves, the outgoing node is reset to the closed icon if it shows the
    ''' open one, except at root level. Expanded nodes are reset too.
    ''' </summary>
    Private Sub TreeView1_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect

        If TreeView1.SelectedNode IsNot Nothing Then
            Select Case TreeView1.SelectedNode.SelectedImageIndex
                Case ICON_OPEN_FOLDER
                    If TreeView1.SelectedNode.Parent IsNot Nothing Then
                        TreeView1.SelectedNode.ImageIndex = ICON_CLOSED_FOLDER
                        TreeView1.SelectedNode.SelectedImageIndex = TreeView1.SelectedNode.ImageIndex
                    End If
            End Select
        End If

    End Sub

#End Region

End Class
