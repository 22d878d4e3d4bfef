' Holds the main MDI form's shared state: copy buffers for movements, points and coordinates, the
' lists of PLC block files, and path settings. Its constructor hooks the idle handler, builds the
' form, registers itself in Globals, and picks the temp folder depending on whether the program
' runs from a portable drive or an installed location. It then sets up the Fanuc menu, English
' resources if selected, and default locations for the two PLC block files.
Option Strict On
Imports System.IO
Imports System.IO.Directory
Imports System.IO.File
Imports System.Management
Imports System.Windows
Imports System.Windows.Forms

Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    Public mSimulation As Boolean = False
    Public mIsUsb As Boolean = False

    Public mCopyMovs As New ArrayList         'muss public sein, da private nicht sichtbar
    Public mCopyMovsKrc As New ArrayList
    Public mCopyPoints As New ArrayList       ' sonst bei DragIn/Out nicht sichtbar
    Public mCopyMovs8 As New ArrayList
    Public mCopyPoints8 As New ArrayList      ' sonst bei DragIn/Out nicht sichtbar
    Public mCopyMovsF As New List(Of SrcUnitBase)         'muss public sein, da private nicht sichtbar
    Public _CopyPointsF As New List(Of SrcUnitBase)       ' sonst bei DragIn/Out nicht sichtbar
    Private minitPrint As Boolean = False


    Private mStartupPath As String = Application.StartupPath
    Private mAppStorePath As String = Application.LocalUserAppDataPath      ' im Muster: C:<...>\User\AppData\<locale>\Ixrario
    Private mRobotId As String = ""

    Private _CopyCoords As New ArrayList
    Private mRemainingChilds As Integer = 0
    Public mSpsBausteine As New ArrayList
    Public mSpsBausteineF As New ArrayList
    Public mDisplayFBaust As Integer = 0


    ''' <summary>
    ''' Assigning through this property raises CopyCoordsSet; writing _CopyCoords directly changes
    ''' the buffer without any notification.
    ''' </summary>
    Public Property mCopyCoords() As ArrayList
        Get
            Return _CopyCoords
        End Get
        Set(ByVal value As ArrayList)
            _CopyCoords = value
            RaiseEvent CopyCoordsSet()
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as mCopyCoords: only the property setter raises CopyPointsFSet, while the
    ''' public field _CopyPointsF can be replaced silently.
    ''' </summary>
    Public Property mCopyPointsF() As List(Of SrcUnitBase)
        Get
            Return _CopyPointsF
        End Get
        Set(ByVal value As List(Of SrcUnitBase))
            _CopyPointsF = value
            RaiseEvent CopyPointsFSet()
        End Set
    End Property

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        AddHandler Application.Idle, AddressOf OnIdle

        InitializeComponent()

        Dim mIs64 = is64bit()

        Dim mPath As String

        ' Assigned before settings, menus and translation run, so later constructor steps that
        ' read Globals.mMDIParent already find this form.
        Globals.mMDIParent = Me
        mPath = Application.StartupPath
        Dim myDocument As String = My.Computer.FileSystem.SpecialDirectories.Programs

        mSettings = New MySettings()

        mTempPathVkrc = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, cTempPath)

        ' Only the first character, the drive letter, is compared: a startup path of E:\Ixrario
        ' against a Programs folder on C: gives 'E' <> 'C' and counts as a portable install.
        If mPath(0) <> myDocument(0) Then
            mIsUsb = True
            ' A portable install takes its temp folder from the ini file; if that is empty it
            ' falls back to Ixrario_TMP next to the executable.
            mTempPathVkrc = readIniSetting(mSettingTempFolder)
            If mTempPathVkrc = "" Then
                mTempPathVkrc = Path.Combine(mPath, "Ixrario_TMP")
                ' The trailing backslash is added only in this fallback; the ini value and the
                ' MyDocuments path are used without one.
                mTempPathVkrc &= "\"
            End If
        Else
            ' An installed copy stores the MyDocuments default on first run; afterwards the stored
            ' folder wins, so separate installs can keep separate temp folders.
            If mSettings.TempFolder = "" Then
                mSettings.TempFolder = mTempPathVkrc
            Else
                mTempPathVkrc = mSettings.TempFolder    'falls Mehrfachinstall.
            End If
        End If


        AddFanucMenuItems()

        If mSettings.English = True Then        ' English
            TranslateMenu()
            MyLocals.SetResourcesEn()
        End If

        ' Filled only when no path is stored yet; the portable case uses the file beside the
        ' executable, the installed case copies the shipped file into per-user app data,
        ' overwriting it.
        If mSettings.SpsBausteine = "" Then
            If mIsUsb = True Then
                mSettings.SpsBausteine = Path.Combine(mPath, mSpsBaustVKRC)
            Else
                mSettings.SpsBausteine = Path.Combine(mAppStorePath, mSpsBaustVKRC)
                Try
                    System.IO.File.Copy(Path.Combine(mStartupPath, mSpsBaustVKRC), mSettings.SpsBausteine, True)
                Catch ex As Exception
                    ' The setting keeps the app data path even when the copy fails, so later reads
                    ' may find no file there.
                    MsgBox(ex.Message)
                End Try
            End If
        End If

        ' Same defaulting and copy as above, for the Fanuc block file.
        If mSettings.SpsBausteineF = "" Then
            If mIsUsb = True Then
                mSettings.SpsBausteineF = Path.Combine(mPath, mSpsBaustFanuc)
            Else
                mSettings.SpsBausteineF = Path.Combine(mAppStorePath, mSpsBaustFanuc)
                Try
                    System.IO.File.Copy(Path.Combine(mStartupPath, mSpsBaustFanuc), mSettings.SpsBausteineF, True)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End If



    End Sub

    Public mIsCommitting As Boolean = False

    Private WithEvents m_MruList As MruList


    Public missyncscroll As Boolean = False


End Class
