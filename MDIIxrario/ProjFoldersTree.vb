' Folder tree for the main form's mUnzippedPath, rebuilt from disk by RefreshTree. The constructor
' loads the images and then calls RefreshTree, so mMainForm must be set first. RefreshTree adds a
' root node, fills every subfolder recursively through AddDirectories, then ShowR1Folder expands
' the root, its KRC child and that child's R1 folder. Each node's FullPath doubles as its
' directory path.
Option Strict On

Imports System.IO

Public Class ProjFoldersTree
    Inherits TreeView

    ''' <summary>
    ''' Supplies mUnzippedPath for the root node.
    ''' </summary>
    Public mMainForm As MainFormExt

    Public Sub New(ByVal aMainForm As MainFormExt)
        mMainForm = aMainForm

        ' Nodes here use only index 0 (closed folder, normal) and 1 (open folder, selected).
        ImageList = New ImageList()
        With ImageList.Images
            .Add(My.Resources.CLSDFOLD)
            .Add(My.Resources.OPENFOLD)
            .Add(My.Resources.DOC)
            .Add(My.Resources.FOLGE)
        End With

        RefreshTree()
    End Sub

    Public Sub RefreshTree()
        Dim lProjectNode As TreeNode

        ' Suppresses repainting while the whole tree is rebuilt; EndUpdate must follow.
        BeginUpdate()

        Nodes.Clear()

        'Startknoten erzeugen
        lProjectNode = New TreeNode(mMainForm.mUnzippedPath, 0, 1)
        Nodes.Add(lProjectNode)

        'rekursiv alle Unterordner des Startknotens entlangschreiten
        AddDirectories(lProjectNode)

        ShowR1Folder(lProjectNode)

        EndUpdate()
    End Sub

    ''' <summary>
    ''' Matches only direct children, with exact case-sensitive names "KRC" and then "R1".
    ''' </summary>
    Sub ShowR1Folder(ByVal tn As TreeNode)
        'Expand gearbeitete Module
        tn.Expand()

        For Each lKRC As TreeNode In tn.Nodes
            If lKRC.Text = "KRC" Then
                'rekursiv alle Unterordner des Startknotens entlangschreiten
                AddDirectories(lKRC)
                lKRC.Expand()
                For Each lR1Node As TreeNode In lKRC.Nodes
                    If lR1Node.Text = "R1" Then
                        'rekursiv alle Unterordner des Startknotens entlangschreiten
                        AddDirectories(lR1Node)
                        lR1Node.Expand()
                    End If
                Next lR1Node
            End If
        Next lKRC
    End Sub

    Sub AddDirectories(ByVal tn As TreeNode)
        ' Clearing first keeps repeated calls on the same node from duplicating children.
        tn.Nodes.Clear()

        ' FullPath joins node texts with the separator, e.g. root, KRC, R1 gives root\KRC\R1.
        Dim rootDir As String = tn.FullPath
        Try
            Dim dir As New DirectoryInfo(rootDir)
            If (dir.Attributes And FileAttributes.Directory) <> 0 Then
                'Ordner abarbeiten
                Dim subDirs As DirectoryInfo()
                'Unterordner für übergebenen Ordner einlesen
                Try
                    ' A locked folder simply ends this branch empty; other errors show a message
                    ' box.
                    subDirs = dir.GetDirectories()
                Catch ex As Exception
                    'auf gesperrte Ordner einfach verzichten
                    Exit Sub
                End Try
                Dim item As DirectoryInfo
                For Each item In subDirs
                    Dim lNode As New TreeNode(item.Name, 0, 1)
                    tn.Nodes.Add(lNode)
                    'rekursiv weitermachen, um Unterordner des Unterordners zu ermitteln
                    AddDirectories(lNode)
                Next item
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub    'AddDirectories

End Class
