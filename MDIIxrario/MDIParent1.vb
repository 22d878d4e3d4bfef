' Declares the state of the main MDI window as one part of a partial form class, with no
' executable logic of its own. It holds the designer-created menu items and toolbar buttons, the
' page counters and text source for printing, the tool dialogs, the settings object, the active
' editors, and the constant file and folder names. It also imports native functions from
' EditorHelper.dll and the Windows networking library mpr.dll, which callers invoke as shared
' methods. Every field starts as Nothing or zero until code in other parts of the class assigns
' it.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows

Imports System.Security
Imports Microsoft.Win32
Imports System.IO.Compression

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    'Windows Form-Designer benötigt diese Deklaration.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers anywhere in the partial class bind to these items through Handles
    ''' clauses, and Friend lets other classes in the same assembly reach them.
    ''' </summary>
    Friend WithEvents CIRCA20SwToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArcOffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LINA20OffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CIRCA20OffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpsBausteineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpsBausteineÖffnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuelleÄndernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BausteineEditierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VFanucBefehleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProzesspunkteKopierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuelleÄndernVFANUCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BausteineEditierenVFANUCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArgnamedtWählenVFANUCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IOReflisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepairDownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MakroReflisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpReflisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PunkteBereinigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtDirektuebersetzen As System.Windows.Forms.ToolStripButton
    Friend WithEvents FanucPunkteNummerierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuelleÄndernToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HinzufügenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ABBRapidDokuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VEXPERTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MakroAusTXTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportVKRC2VKRC4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportVKRC4VKRC2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RückwärtsNavigierenF3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VorwärtsNavigierenF4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VKRCFANUCMakroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FanucMakroToVKRCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtUebersetzenLang As System.Windows.Forms.ToolStripButton
    Friend WithEvents LizenzdatenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LizenzdateiWählenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnleitungToolBaseUmrechnungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VKRCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FANUCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnaVpropDelayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtZurueck As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtVorw As System.Windows.Forms.ToolStripButton
    Friend WithEvents LizenzPrüfenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtInsertUnits As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtAddUnits As System.Windows.Forms.ToolStripButton
    Friend WithEvents EinstellungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtLastCommand As System.Windows.Forms.ToolStripButton
    Friend WithEvents QuelleÖffnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtEdit2Sync As System.Windows.Forms.ToolStripButton
    Friend WithEvents QuelleErneutLadenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuelleExternÖffnenMitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllesÜbersetzenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserIniFilesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UserIniFile7ParameterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UserIniFile10ParameterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MakroUserRIniFile10ParameterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MakroUserSIniFile10ParameterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As ToolStripButton

    'printing
    Private m_nFirstCharOnPage As Integer
    ''' <summary>
    ''' The printing fields keep their values between page callbacks, so the text source and the
    ''' current position must be set before printing starts.
    ''' </summary>
    Private mPrintingTextBox As BaseTextBox
    Private mPrintingText As String
    Private bj As Integer
    ''' <summary>
    ''' Int16 caps the page number and page count at 32767, and a higher count overflows when
    ''' assigned.
    ''' </summary>
    Private mPage As Int16
    Private mPages As Int16
    Public mToolBox As ToolBoxDialog
    ''' <summary>
    ''' Both dialog references are Public and start as Nothing, so callers must check for Nothing
    ''' before using them.
    ''' </summary>
    Public mToolBoxF As ToolboxDlgF

    ''' <summary>
    ''' This is only the folder name; mTempPathVkrc is a separate public string that holds a full
    ''' path.
    ''' </summary>
    Private Const cTempPath As String = "Ixrario_Temp"
    Public mTempPathVkrc As String

    ''' <summary>
    ''' These items are not WithEvents, so Handles clauses cannot bind to them and their Click
    ''' handlers must be attached with AddHandler.
    ''' </summary>
    Private mBewegungItem As ToolStripMenuItem
    Private mRegisterItem As ToolStripMenuItem
    Private mIoItem As ToolStripMenuItem
    Private mIfselectItem As ToolStripMenuItem
    Private mWaitItem As ToolStripMenuItem
    Private mJmplblItem As ToolStripMenuItem
    Private mCallItem As ToolStripMenuItem
    Private mTconlineITem As ToolStripMenuItem
    Private mKommentarItem As ToolStripMenuItem
    Private mMiscItem As ToolStripMenuItem
    Private mWeaveItem As ToolStripMenuItem
    Private mSkipItem As ToolStripMenuItem

    Private mPayloadItem As ToolStripMenuItem
    Private mOffsetframesItem As ToolStripMenuItem
    Private mMultiplecontrolItem As ToolStripMenuItem
    Private mProgramcontrolItem As ToolStripMenuItem
    Private mMakroItem As ToolStripMenuItem
    Private mTooloffsetItem As ToolStripMenuItem
    Private mLocpregItem As ToolStripMenuItem
    Private mCollisiondetectItem As ToolStripMenuItem
    Private mMonitorItem As ToolStripMenuItem
    Private mStickdetectItem As ToolStripMenuItem
    Private mPathswitchItem As ToolStripMenuItem
    Private mLineTrackItem As ToolStripMenuItem

    ''' <summary>
    ''' mSettings, mActiveTextBox and mAbbDefs are declared without New, so they stay Nothing until
    ''' code assigns them, and reading a member first throws NullReferenceException.
    ''' </summary>
    Public mSettings As MySettings

    Public mActiveTextBox As MyTextBox

    Public mAbbDefs As List(Of AbbDefClass)

    ''' <summary>
    ''' Both events take their signatures from the named handler delegates and reach only
    ''' subscribers attached through Handles or AddHandler.
    ''' </summary>
    Public Event CopyCoordsSet As CopyCoordsSetEventHandler
    Public Event CopyPointsFSet As CopyPointsFSetEventHandler

    ''' <summary>
    ''' These constants are Public, so other classes can read the settings file name and the
    ''' temp-folder key without an instance of the form.
    ''' </summary>
    Public Const mIniFileName As String = "editorsettings.ini"
    Public Const mSettingTempFolder As String = "TEMPFOLDER"
    Private Const mSpsBaustVKRC As String = "SpsBausteine_VKRC.txt"
    Private Const mSpsBaustFanuc As String = "SpsBausteine_VFANUC.txt"
    Private Const mDosBoxExe As String = "DOSBox.exe"
    ''' <summary>
    ''' Code can hold two BaseTextBox references at the same time, and either one may be Nothing.
    ''' </summary>
    Public mFirstActiveEditor As BaseTextBox
    Public mSecondActiveEditor As BaseTextBox

    ''' <summary>
    ''' Cdecl means the caller clears the arguments from the stack, so this must match how
    ''' EditorHelper.dll exports the function or the stack is corrupted. The DLL is loaded on the
    ''' first call, and if the DLL or the entry point is missing, that call throws
    ''' DllNotFoundException or EntryPointNotFoundException.
    ''' </summary>
    <DllImport("EditorHelper.dll", EntryPoint:="getRed", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function getRed() As UInt32
    End Function

    <DllImport("EditorHelper.dll", EntryPoint:="setRed", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub setRed()
    End Sub

    ''' <summary>
    ''' The Byte result is passed back as the raw native value, so callers compare it with zero
    ''' instead of reading it as a Boolean.
    ''' </summary>
    <DllImport("EditorHelper.dll", EntryPoint:="isTrue", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function isTrue(ByVal num As Integer, ByVal i As Integer) As Byte
    End Function

    ''' <summary>
    ''' A Boolean return is marshaled by default as a 4-byte Win32 BOOL, where any nonzero value
    ''' becomes True. This import and getTime are Private, so only code inside this class can call
    ''' them.
    ''' </summary>
    <DllImport("EditorHelper.dll", EntryPoint:="isFalse", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function isFalse(ByVal hWnd As IntPtr) As Boolean
    End Function

    <DllImport("EditorHelper.dll", EntryPoint:="getTime", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function getTime() As UInt32
    End Function

    ''' <summary>
    ''' This is the ANSI form of the Windows WNetGetUser call. The caller passes lpUserName as a
    ''' string already filled to the length given in lpnLength, and the user name is written into
    ''' that buffer. If the buffer is too small, the call does not succeed and lpnLength is updated
    ''' to the size needed.
    ''' </summary>
    Public Declare Function WNetGetUser Lib "mpr.dll" Alias "WNetGetUserA" (ByVal lpName As String, ByVal lpUserName As String, ByRef lpnLength As Integer) As Long

End Class
