''' <summary>
''' Modal dialog for editing parameters of a MovUnit's source unit. The constructor refreshes the
''' values and copies chosen mParas entries into text boxes and two combo boxes. Each text box's
''' Validating handler uses parseInteger to reject integers outside its range. OK writes the
''' controls back into the same mParas slots, while Cancel leaves them unchanged.
''' </summary>
Public Class LinSuchenEditDlg

    Dim mMovUnit As MovUnit
    Dim mIoSettings As MainFormExt.IoSettings

    Public Sub New(ByVal aMovUnit As MovUnit, ByVal aIoSettings As MainFormExt.IoSettings)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        mMovUnit = aMovUnit
        mIoSettings = aIoSettings

        ' Must run before the reads below so the controls show the source unit's current values
        ' rather than whatever mParas held before.
        mMovUnit.getMovValuesOfSrcUnit()

        TbVb.Text = mMovUnit.mSrcUnit.mParas(2)
        TbWzg.Text = mMovUnit.mSrcUnit.mParas(5)

        ' The parameter holds a 1-based choice while SelectedIndex is 0-based, so a stored "3"
        ' selects index 2; OK reverses this mapping.
        CoFern.SelectedIndex = CType(mMovUnit.mSrcUnit.mParas(7), Double) - 1
        TbFern.Text = mMovUnit.mSrcUnit.mParas(8)
        TbVred.Text = mMovUnit.mSrcUnit.mParas(10)
        CoNah.SelectedIndex = CType(mMovUnit.mSrcUnit.mParas(13), Double) - 1
        TbNah.Text = mMovUnit.mSrcUnit.mParas(14)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK

        mMovUnit.mSrcUnit.mParas(2) = TbVb.Text
        mMovUnit.mSrcUnit.mParas(5) = TbWzg.Text

        ' Inverse of the constructor's mapping: index 2 is stored as "3", and no selection (index
        ' -1) stores "0".
        mMovUnit.mSrcUnit.mParas(7) = (CoFern.SelectedIndex + 1).ToString
        mMovUnit.mSrcUnit.mParas(8) = TbFern.Text
        mMovUnit.mSrcUnit.mParas(10) = TbVred.Text
        mMovUnit.mSrcUnit.mParas(13) = (CoNah.SelectedIndex + 1).ToString
        mMovUnit.mSrcUnit.mParas(14) = TbNah.Text

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' Nothing is written to mParas on this path, so the source unit keeps the values it had
        ' when the dialog opened.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting e.Cancel keeps focus in the box until it holds a whole number from 1 to 2000; the
    ''' other Validating handlers follow the same pattern with their own ranges.
    ''' </summary>
    Private Sub TbVb_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TbVb.Validating
        If parseInteger(TbVb.Text, 1, 2000) Then
            MsgBox("Erlaubte Werte von 1 - 2000")
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub TbWzg_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TbWzg.Validating
        If parseInteger(TbWzg.Text, 0, 32) Then
            MsgBox("Erlaubte Werte von 0 - 32")
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub TbFern_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TbFern.Validating
        If parseInteger(TbFern.Text, 1, 4096) Then
            MsgBox("Erlaubte Werte von 1 - 4096")
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub TbVred_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TbVred.Validating
        If parseInteger(TbVred.Text, 1, 100) Then
            MsgBox("Erlaubte Werte von 1 - 100")
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub TbNah_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TbNah.Validating
        If parseInteger(TbNah.Text, 1, 4096) Then
            MsgBox("Erlaubte Werte von 1 - 4096")
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the text is invalid, not when parsing succeeds. Text is invalid if
    ''' Integer.Parse throws (empty, non-numeric or overflowing text) or if the value lies outside
    ''' the inclusive range ugr..ogr. With 1..2000, "2000" gives False and "0" gives True.
    ''' </summary>
    Public Function parseInteger(ByVal aText As String, ByVal ugr As Integer, ByVal ogr As Integer) As Boolean

        Dim lValue As Integer

        Try
            lValue = Integer.Parse(aText)
        Catch ex As Exception
            Return True
        End Try

        If lValue >= ugr And lValue <= ogr Then
            Return False
        Else
            Return True
        End If

    End Function

End Class
