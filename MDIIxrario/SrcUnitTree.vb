' Shows a SrcUnit tree in a tree view, filling nodes lazily one level ahead.
Option Explicit On
Option Strict On

Public Class SrcUnitTree

  Private mSrcUnit As SrcUnit

  Public Sub New(ByRef aSrcUnit As SrcUnit)
    InitializeComponent()
    mSrcUnit = aSrcUnit
    Me.RefreshTree()
  End Sub

  Public Sub RefreshTree()
    Me.BeginUpdate()
    Me.Nodes.Clear()
    Dim root As New SrcUnitTreeNode(mSrcUnit)
    Me.Nodes.Add(root)
    AddSrcUnits(root)
    Me.EndUpdate()
  End Sub

  ''' <summary>
  ''' Before a node opens, each of its children gets its own children, so they show an expand sign;
  ''' AddSrcUnits clears first, so reopening adds no duplicates.
  ''' </summary>
  Protected Overrides Sub OnBeforeExpand(ByVal tvcea As TreeViewCancelEventArgs)
    MyBase.OnBeforeExpand(tvcea)

    Me.BeginUpdate()
    ' Handle dummy nodes (not added yet).
    Dim sTreeNode As SrcUnitTreeNode
    For Each sTreeNode In tvcea.Node.Nodes
      AddSrcUnits(sTreeNode)
    Next
    Me.EndUpdate()
  End Sub

  Public Sub AddSrcUnits(ByVal tn As SrcUnitTreeNode)
    tn.Nodes.Clear()
    For Each su As SrcUnit In tn.mSrcUnit.mSrcUnits
      Dim subTn As New SrcUnitTreeNode(su)
      tn.Nodes.Add(subTn)
    Next
  End Sub

End Class
