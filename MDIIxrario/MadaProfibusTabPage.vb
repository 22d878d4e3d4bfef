' Builds a settings tab with three labelled text boxes, filled once at construction from a
' ProfibusProperties object loaded from the given unzipped folder. Labels sit in a left column at
' x 5 and boxes at x 90, in rows 25 pixels apart starting at y 20.
Option Strict On
Option Explicit On 

Public Class MadaProfibusTabPage
    Inherits TabPage

    Dim mTBIp As MyTextBox
    Dim mTBArchivSavingPath As MyTextBox

    ''' <summary>
    ''' Public so other code can read the loaded values; the text boxes only copy them when the tab
    ''' is built and are not bound to this object.
    ''' </summary>
    Public mProfibusProperties As ProfibusProperties

    Public Sub New(ByVal unzippedFolder As String)


        Me.Text = "Profinet"
        mProfibusProperties = New ProfibusProperties(unzippedFolder)
        Dim aLabel As New Label
        aLabel.Text = "Ip Adresse"
        aLabel.ForeColor = Color.Black
        aLabel.Size = New System.Drawing.Size(80, 16)
        aLabel.Location = New System.Drawing.Point(5, 20)
        Me.Controls.Add(aLabel)

        mTBIp = New MyTextBox
        mTBIp.Size = New System.Drawing.Size(100, 16)
        mTBIp.Location = New System.Drawing.Point(90, 20)
        mTBIp.Enabled = True
        mTBIp.Text = mProfibusProperties.mIp
        Me.Controls.Add(mTBIp)

        aLabel = New Label
        aLabel.Text = "Speicherpfad"
        aLabel.ForeColor = Color.Black
        aLabel.Size = New System.Drawing.Size(80, 16)
        aLabel.Location = New System.Drawing.Point(5, 45)
        Me.Controls.Add(aLabel)

        mTBArchivSavingPath = New MyTextBox
        mTBArchivSavingPath.Size = New System.Drawing.Size(400, 16)
        mTBArchivSavingPath.Location = New System.Drawing.Point(90, 45)
        mTBArchivSavingPath.Enabled = True
        mTBArchivSavingPath.Text = mProfibusProperties.mNetworkArchivPath
        Me.Controls.Add(mTBArchivSavingPath)

        aLabel = New Label
        aLabel.Text = "SafetyInfo Crc"
        aLabel.ForeColor = Color.Black
        aLabel.Size = New System.Drawing.Size(80, 16)
        aLabel.Location = New System.Drawing.Point(5, 70)
        Me.Controls.Add(aLabel)

        ' The third row, at y 70, shows mSafetyInfoCrc in a box as wide as the path box.
        mTBArchivSavingPath = New MyTextBox
        mTBArchivSavingPath.Size = New System.Drawing.Size(400, 16)
        mTBArchivSavingPath.Location = New System.Drawing.Point(90, 70)
        mTBArchivSavingPath.Enabled = True
        mTBArchivSavingPath.Text = mProfibusProperties.mSafetyInfoCrc
        Me.Controls.Add(mTBArchivSavingPath)

    End Sub

End Class
