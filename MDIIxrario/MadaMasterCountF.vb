''' <summary>
''' Shows the mastering state, the mastervalues and the per-group axis limits taken from a
''' MasterCountLimits built from the given file name. The constructor fills the fixed parts once.
''' The group combo box drives the limit lists: selecting a group stores its index in mCurGroup and
''' calls fillLimits to rebuild the lower and upper limit lists.
''' </summary>
Public Class MadaMasterCountF
    Inherits TabPage


    Private mMasterCountLimits As MasterCountLimits
    Private mCurGroup As Integer = 1
    Private mULimList As ListBox
    Private mOLimList As ListBox
    Friend WithEvents mCoBox As ComboBox

    Public Sub New(aFilename As String)
        mMasterCountLimits = New MasterCountLimits(aFilename)
        Me.Text = "Mastervalues"

        ' Exist Mastervalues, A-Values?
        Dim gbMast As GroupBox
        gbMast = New GroupBox
        gbMast.Text = "Mastervalues"
        gbMast.Size = New Size(420, 200)
        gbMast.Location = New Point(5, 5)
        Me.Controls.Add(gbMast)

        Dim lab As New Label

        lab.Text = mMasterCountLimits.mIsMastered
        lab.ForeColor = Color.Black
        lab.AutoSize = True
        lab.Location = New Point(5, 20)
        gbMast.Controls.Add(lab)

        ' A-Values as Listbox
        Dim l1 As New ListBox
        l1.Size = New Size(300, 140)
        l1.Location = New Point(5, 45)
        gbMast.Controls.Add(l1)

        For Each av As String In mMasterCountLimits.mMasterValues
            l1.Items.Add(av)
        Next

        Dim gbachslimit As New GroupBox
        gbachslimit.Text = "Achslimits"
        gbachslimit.Size = New Size(420, 200)
        gbachslimit.Location = New Point(5, 210)
        Me.Controls.Add(gbachslimit)

        mCoBox = New ComboBox
        For i As Integer = 1 To mMasterCountLimits.mGruppen
            mCoBox.Items.Add("Gruppe " & i)
        Next

        mCoBox.Size = New Size(80, 16)
        mCoBox.Location = New Point(5, 16)
        gbachslimit.Controls.Add(mCoBox)

        mULimList = New ListBox
        mULimList.Size = New Size(140, 140)
        mULimList.Location = New Point(5, 40)
        gbachslimit.Controls.Add(mULimList)

        mOLimList = New ListBox
        mOLimList.Size = New Size(140, 140)
        mOLimList.Location = New Point(160, 40)
        gbachslimit.Controls.Add(mOLimList)

        ' This is set last, after both limit lists exist, because the selection raises
        ' SelectedIndexChanged and the first fillLimits call needs those lists.
        mCoBox.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Turns name=value into the name followed by the value at two decimals, dropping the '='. For
    ''' example, if parseDouble yields 1.5 for A=..., the result is A1.50. Without '=', or with '='
    ''' as the first character, an empty string is returned and still listed.
    ''' </summary>
    Private Function formatLimit(aLimit As String) As String
        Dim res As String = ""
        Dim p As Integer = aLimit.IndexOf("=")
        If p > 0 Then
            res = aLimit.Substring(0, p)
            Dim val As Double = parseDouble(aLimit.Substring(p + 1))
            res &= String.Format("{0:0.00}", val)
        End If
        Return res
    End Function


    Private Sub fillLimits()
        mULimList.Items.Clear()
        mOLimList.Items.Clear()

        Dim lims As String
        ' 9 limits per group
        For i As Integer = mCurGroup * 9 To mCurGroup * 9 + 8
            lims = formatLimit(mMasterCountLimits.mULimits(i))
            mULimList.Items.Add(lims)
            lims = formatLimit(mMasterCountLimits.mOLimits(i))
            mOLimList.Items.Add(lims)
        Next
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mCoBox.SelectedIndexChanged
        ' SelectedIndex is zero-based while the combo texts start at Gruppe 1, so Gruppe 1 maps to
        ' limit entries 0 to 8.
        mCurGroup = mCoBox.SelectedIndex
        fillLimits()
    End Sub
End Class
