' Builds the main page for one unzipped robot archive: a read-only robot group at the top and a
' tab control of detail pages below, each built from the same folder. The constructor creates the
' robot boxes first and adds most detail pages. It then calls loadData to fill type, serial
' number, software version and data state from two files in the folder. Only after that does it
' create the calibration page, which receives the serial number already read. Export hands the
' whole page to an ExportIngoldstadt instance, and the overrides report the page as not editable.
Imports System.IO
Imports System.Windows
Imports System.Windows.Forms
Imports System.Management
Imports System.Drawing

Public Class MadaTabPage
    Inherits BaseTabPage

    ''' <summary>
    ''' Public, so any holder of the page can reach these boxes and the detail pages, including the
    ''' ExportIngoldstadt created in Export.
    ''' </summary>
    Public mTBRoboter As MyTextBox
    Public mTBTyp As MyTextBox
    Public mTBRoboterSN As MyTextBox
    Public mTBSoftwareVer As MyTextBox
    Public mTBDatenstand As MyTextBox
    Public mMadaAllgTabPage As MadaAllgTabPage
    Public mZangeTabPage As MadaZangeTabPage
    Public mToolTabPage As MadaToolTabPage
    Public mBinTabPage As MadaBinTabPage
    Public mExtTabPage As MadaExtTabPage
    Public mSoftEndTabPage As MadaSoftEndTabPage
    Public mBaseTabPage As MadaBaseTabPage
    Public mMadaCalTabPage As MadaCalTabPage
    Public mInterbusTabPage As MadaInterbusTabPage
    Public mProfibusTabPage As MadaProfibusTabPage

    Public mVorlagenFilename As String

    ''' <summary>
    ''' Holds the folder path. The constructor also puts the same folder path into mFileName rather
    ''' than a file name.
    ''' </summary>
    Public mUnzippedFolder As String

    'Konstruktor
    Public Sub New(ByVal aMainForm As MainFormExt, _
                   ByVal unzippedFolder As String)
        ' mMainForm must be set before the archive-type check below reads mMainForm.mArchivType.
        mMainForm = aMainForm
        mFileName = unzippedFolder
        mUnzippedFolder = unzippedFolder
        mMainForm = aMainForm

        'GroupBox Roboter erzeugen und zufügen
        Dim lGroupBox As GroupBox = New GroupBox
        lGroupBox.Text = "Roboter"
        lGroupBox.Size = New System.Drawing.Size(500, 145)
        lGroupBox.Location = New System.Drawing.Point(5, 5)
        Me.Controls.Add(lGroupBox)

        Dim lLabel As Label
        ' This one Size value is copied into each of the five boxes. At 400 wide from x=70 they
        ' end at 470, inside the 500-wide group.
        Dim lSize As System.Drawing.Size = New System.Drawing.Size(400, 16)

        lLabel = New System.Windows.Forms.Label()
        lLabel.Text = "Roboter"
        lLabel.ForeColor = Color.Black
        lLabel.Size = New System.Drawing.Size(65, 16)
        lLabel.Location = New System.Drawing.Point(5, 20)
        lGroupBox.Controls.Add(lLabel)
        mTBRoboter = New MyTextBox
        ' The robot name is the last path segment, so C:\Backups\R17 gives R17.
        mTBRoboter.Text = IO.Path.GetFileName(unzippedFolder)
        mTBRoboter.Size = lSize
        mTBRoboter.Location = New System.Drawing.Point(70, 20)
        ' Disabled, so the user cannot edit values that come from the folder name and the archive
        ' files.
        mTBRoboter.Enabled = False
        lGroupBox.Controls.Add(mTBRoboter)

        lLabel = New System.Windows.Forms.Label()
        lLabel.Text = "Typ"
        lLabel.ForeColor = Color.Black
        lLabel.Size = New System.Drawing.Size(65, 16)
        lLabel.Location = New System.Drawing.Point(5, 45)
        lGroupBox.Controls.Add(lLabel)
        ' Left empty here. loadData later appends the model name to this text character by
        ' character, so the box must still be empty when loadData runs.
        mTBTyp = New MyTextBox
        mTBTyp.Size = lSize
        mTBTyp.Location = New System.Drawing.Point(70, 45)
        mTBTyp.Enabled = False
        lGroupBox.Controls.Add(mTBTyp)

        lLabel = New System.Windows.Forms.Label()
        lLabel.Text = "Roboter SN"
        lLabel.ForeColor = Color.Black
        lLabel.Size = New System.Drawing.Size(65, 16)
        lLabel.Location = New System.Drawing.Point(5, 70)
        lGroupBox.Controls.Add(lLabel)
        ' Filled by loadData from am.ini. Its text is then passed to MadaCalTabPage, so the box
        ' must exist and be filled before that page is built.
        mTBRoboterSN = New MyTextBox
        mTBRoboterSN.Size = lSize
        mTBRoboterSN.Location = New System.Drawing.Point(70, 70)
        mTBRoboterSN.Enabled = False
        lGroupBox.Controls.Add(mTBRoboterSN)

        lLabel = New System.Windows.Forms.Label()
        lLabel.Text = "Software Ver."
        lLabel.ForeColor = Color.Black
        lLabel.Size = New System.Drawing.Size(65, 16)
        lLabel.Location = New System.Drawing.Point(5, 95)
        lGroupBox.Controls.Add(lLabel)
        mTBSoftwareVer = New MyTextBox
        mTBSoftwareVer.Size = lSize
        mTBSoftwareVer.Location = New System.Drawing.Point(70, 95)
        mTBSoftwareVer.Enabled = False
        lGroupBox.Controls.Add(mTBSoftwareVer)

        lLabel = New System.Windows.Forms.Label()
        lLabel.Text = MyLocals.MTPDatenstand
        lLabel.ForeColor = Color.Black
        lLabel.Size = New System.Drawing.Size(65, 16)
        lLabel.Location = New System.Drawing.Point(5, 120)
        lGroupBox.Controls.Add(lLabel)
        mTBDatenstand = New MyTextBox
        mTBDatenstand.Size = lSize
        mTBDatenstand.Location = New System.Drawing.Point(70, 120)
        mTBDatenstand.Enabled = False
        lGroupBox.Controls.Add(mTBDatenstand)

        ' Placed at y=170, below the robot group, which spans y=5 to 150.
        Dim lTabControl As New TabControl
        lTabControl.Size = New System.Drawing.Size(530, 500)
        lTabControl.Location = New System.Drawing.Point(5, 170)
        Me.Controls.Add(lTabControl)

        ' MadaAllgTabPage receives the main form, whereas the other detail pages here receive only
        ' the folder.
        mMadaAllgTabPage = New MadaAllgTabPage(aMainForm)
        mMadaAllgTabPage.Dock = DockStyle.Fill
        lTabControl.TabPages.Add(mMadaAllgTabPage)

        ' 07.03.2014
        ' Zange nur einlesen bei Ingoldstadt
        If Not (mMainForm.mArchivType = Globals.ArchivTypes.Krc) Then

            ' For Krc archives no Zange page is created and mZangeTabPage stays Nothing, so code
            ' that reads it must allow for that.
            mZangeTabPage = New MadaZangeTabPage(unzippedFolder)
            mZangeTabPage.Dock = DockStyle.Fill
            lTabControl.TabPages.Add(mZangeTabPage)

        End If

        mToolTabPage = New MadaToolTabPage(unzippedFolder)
        mToolTabPage.Dock = DockStyle.Fill
        lTabControl.TabPages.Add(mToolTabPage)

        mBaseTabPage = New MadaBaseTabPage(unzippedFolder)
        mBaseTabPage.Dock = DockStyle.Fill
        lTabControl.TabPages.Add(mBaseTabPage)

        mBinTabPage = New MadaBinTabPage(unzippedFolder)
        mBinTabPage.Dock = DockStyle.Fill
        lTabControl.TabPages.Add(mBinTabPage)

        mExtTabPage = New MadaExtTabPage(unzippedFolder)
        mExtTabPage.Dock = DockStyle.Fill
        lTabControl.TabPages.Add(mExtTabPage)

        mSoftEndTabPage = New MadaSoftEndTabPage(unzippedFolder)
        mSoftEndTabPage.Dock = DockStyle.Fill
        lTabControl.TabPages.Add(mSoftEndTabPage)

        'load Values of Roboter,Typ,RoboterSN,...
        loadData(unzippedFolder)

        ' Built only after loadData has run, so the serial-number box is already filled. Moving
        ' this above loadData would pass an empty string. The archive type is passed along as
        ' well.
        mMadaCalTabPage = New MadaCalTabPage(unzippedFolder, mTBRoboterSN.Text, mMainForm.mArchivType)
        mMadaCalTabPage.Dock = DockStyle.Fill
        lTabControl.TabPages.Add(mMadaCalTabPage)

        mInterbusTabPage = New MadaInterbusTabPage(unzippedFolder)
        mInterbusTabPage.Dock = DockStyle.Fill
        lTabControl.TabPages.Add(mInterbusTabPage)

        mProfibusTabPage = New MadaProfibusTabPage(unzippedFolder)
        mProfibusTabPage.Dock = DockStyle.Fill
        lTabControl.TabPages.Add(mProfibusTabPage)

    End Sub

    ''' <summary>
    ''' When either file can't be opened or read, it shows the exception message and returns False.
    ''' Values read before the failure stay in the boxes. If $robcor.dat fails, am.ini is not read
    ''' at all.
    ''' </summary>
    Private Function loadData(ByVal unzippedFolder As String) As Boolean
        Try
            ' Only the first line starting with $MODEL_NAME[]= is used; the loop stops once that
            ' line is found or at end of file.
            Dim lFilename As String = unzippedFolder & "\KRC\R1\MADA\$robcor.dat"
            Dim lFileStream As FileStream = New FileStream(lFilename, FileMode.Open, FileAccess.Read)
            Dim lStreamReader As StreamReader = New StreamReader(lFileStream)
            Dim lZeile As String
            Dim lRead As Boolean = False
            Dim lSearch As String = "$MODEL_NAME[]="

            While Not (lStreamReader.Peek = -1 Or lRead = True)
                lZeile = lStreamReader.ReadLine()
                If lZeile.StartsWith(lSearch) Then
                    lRead = True
                    Dim i As Integer = lSearch.Length
                    ' Scans for the opening quote, starting right after the 14-character key. For
                    ' the line $MODEL_NAME[]="ABC", the quote is at index 14, and the loop exits
                    ' with i there.
                    For i = lSearch.Length To lZeile.Length - 1
                        If (lZeile.Chars(i) = ControlChars.Quote) Then
                            Exit For
                        End If
                    Next
                    ' Copies characters after the opening quote until the closing one, giving ABC
                    ' for the example. With no opening quote, the first loop leaves i at the line
                    ' length, so this loop starts past the end and adds nothing. With no closing
                    ' quote, it copies to the end of the line.
                    For i = i + 1 To lZeile.Length - 1
                        If (lZeile.Chars(i) = ControlChars.Quote) Then
                            Exit For
                        Else
                            mTBTyp.Text += lZeile.Chars(i)
                        End If
                    Next
                End If
            End While

            lStreamReader.Close()
            lFileStream.Close()

            lFilename = unzippedFolder + "\am.ini"
            lFileStream = New FileStream(lFilename, FileMode.Open, FileAccess.Read)
            lStreamReader = New StreamReader(lFileStream)
            ' The three keys are matched in a fixed order. IRSerialNr= is only looked for on lines
            ' after Date= was found, and Version= only after IRSerialNr= was found. A key
            ' appearing in the file before its predecessor is skipped, and reading stops as soon
            ' as Version= is found.
            Dim lReadDatenstand As Boolean = False
            Dim lSearchDatenstand As String = "Date="
            Dim lReadRoboterSN As Boolean = False
            Dim lSearchRoboterSN As String = "IRSerialNr="
            Dim lReadSoftwareVer As Boolean = False
            Dim lSearchSoftwareVer As String = "Version="

            While Not (lStreamReader.Peek = -1 Or lReadSoftwareVer = True)
                lZeile = lStreamReader.ReadLine()
                If Not lReadDatenstand Then
                    If lZeile.StartsWith(lSearchDatenstand) Then
                        lReadDatenstand = True
                        ' Keeps everything after the key, so a line Date=X gives X. The key must
                        ' start at the line's first character and matches case-sensitively; the
                        ' other two keys work the same way.
                        mTBDatenstand.Text = lZeile.Substring(lSearchDatenstand.Length)
                    End If
                Else
                    If Not lReadRoboterSN Then
                        If lZeile.StartsWith(lSearchRoboterSN) Then
                            lReadRoboterSN = True
                            mTBRoboterSN.Text = lZeile.Substring(lSearchRoboterSN.Length)
                        End If
                    Else
                        If (Not lReadSoftwareVer) Then
                            If lZeile.StartsWith(lSearchSoftwareVer) Then
                                lReadSoftwareVer = True
                                mTBSoftwareVer.Text = lZeile.Substring(lSearchSoftwareVer.Length)
                            End If
                        End If
                    End If
                End If
            End While

            lStreamReader.Close()
            lFileStream.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Passes the main form and this whole page to ExportIngoldstadt, and returns whatever its
    ''' Export reports.
    ''' </summary>
    Public Function Export() As Boolean
        Dim lExport As ExportIngoldstadt = New ExportIngoldstadt(mMainForm, Me)
        Return lExport.Export
    End Function

    Public Overrides Sub setFont(ByVal aFont As Font)
        ' leere Funktion für Mada
    End Sub

    ''' <summary>
    ''' Reports this page as FileTypes.noteditable, whatever the archive contains.
    ''' </summary>
    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.noteditable
    End Function
End Class
