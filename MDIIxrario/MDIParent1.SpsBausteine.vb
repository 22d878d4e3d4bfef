' Builds the program-statement menus of the main form and loads the user's code blocks and
' definitions from text files. The statement handlers built by addFanucMenuItems are created at
' runtime from string collections, and every leaf item routes to FanucSpsHandler_Click. The
' designer-made items handled here each pass one movTypes value to insertKrcUnit. The showhide
' methods toggle either group's visibility. loadSpsBaust and loadSpsBaustF parse block files into
' mSpsBausteine and mSpsBausteineF and reset mDisplayFBaust to 0, so the next setSpsBaustItems or
' setSpsBaustItemsF call rebuilds the SpsBausteine dropdown from the matching list.
Imports System.Collections.Generic
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Text
Imports System.Management
Imports System.Math
Imports System.Security.Cryptography

Partial Public Class MDIParent1
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Each click handler below only picks the movTypes value; insertKrcUnit does the actual
  ''' insertion, so adding a statement kind means a new menu item plus a new enum member.
  ''' </summary>
  Private Sub SPLToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SPLToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Spl)
  End Sub

  Private Sub SLINToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SLINToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Slin)
  End Sub

  Private Sub SCIRCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SCIRCToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Scirc)
  End Sub

  Private Sub MomentüberwachungToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MomentüberwachungToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Torqmon)
  End Sub

  Private Sub OUTToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OUTToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Out)
  End Sub

  Private Sub IBUSSegmentAnabkoppelnToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IBUSSegmentAnabkoppelnToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Ibus)
  End Sub

  Private Sub StatischToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StatischToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Anout)
  End Sub

  Private Sub DynamischToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DynamischToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Anouton)
  End Sub

  Private Sub NormalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NormalToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Comment)
  End Sub

  Private Sub StempelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StempelToolStripMenuItem.Click
    insertKrcUnit(MovUnitKrc.movTypes.Stamp)
  End Sub

  ''' <summary>
  ''' Each category gets only a caption, with no Tag or other data, so FanucSpsHandler_Click has
  ''' just the clicked item itself to tell the commands apart.
  ''' </summary>
  Private Sub addFanucMenuItems()
    ' The category items are kept in fields so that showhideFanucItems can toggle them later. Each
    ' call appends a fresh set of categories to Befehle, and the fields then refer only to the
    ' newest set.
    mBewegungItem = New ToolStripMenuItem("Bewegung")
    Dim mi As ToolStripMenuItem
    For Each str As String In MovRow
      mi = New ToolStripMenuItem(str)
      mBewegungItem.DropDownItems.Add(mi)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
    Next
    mRegisterItem = New ToolStripMenuItem("Register")
    For Each str As String In registerSps
      mi = New ToolStripMenuItem(str)
      mRegisterItem.DropDownItems.Add(mi)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
    Next
    mIoItem = New ToolStripMenuItem("I/O")
    For Each str As String In IOSps
      mi = New ToolStripMenuItem(str)
      mIoItem.DropDownItems.Add(mi)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
    Next
    mIfselectItem = New ToolStripMenuItem("If/Select")
    For Each str As String In IfSps
      mi = New ToolStripMenuItem(str)
      mIfselectItem.DropDownItems.Add(mi)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
    Next
    mWaitItem = New ToolStripMenuItem("Wait")
    For Each str As String In WaitSps
      mi = New ToolStripMenuItem(str)
      mWaitItem.DropDownItems.Add(mi)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
    Next
    mJmplblItem = New ToolStripMenuItem("Jmp/Lbl")
    For Each str As String In JmpSps
      mi = New ToolStripMenuItem(str)
      mJmplblItem.DropDownItems.Add(mi)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
    Next
    mCallItem = New ToolStripMenuItem("CALL")
    For Each str As String In CallSps
      mi = New ToolStripMenuItem(str)
      mCallItem.DropDownItems.Add(mi)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
    Next
    mTconlineITem = New ToolStripMenuItem("TC_ONLINE")
    For Each str As String In TcOnlSps
      mi = New ToolStripMenuItem(str)
      ' These later loops attach the handler before adding the item, the earlier ones after; the
      ' order makes no difference to the result.
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mTconlineITem.DropDownItems.Add(mi)
    Next

    ' Unlike the other categories, this one is a leaf with no dropdown, so the category item
    ' itself carries the click handler.
    mKommentarItem = New ToolStripMenuItem("!Kommentar")
    AddHandler mKommentarItem.Click, AddressOf FanucSpsHandler_Click

    mMiscItem = New ToolStripMenuItem("Miscellaneous")
    For Each str As String In MiscSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mMiscItem.DropDownItems.Add(mi)
    Next

    mWeaveItem = New ToolStripMenuItem("Weave")
    For Each str As String In WeaveSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mWeaveItem.DropDownItems.Add(mi)
    Next

    mSkipItem = New ToolStripMenuItem("Skip")
    For Each str As String In SkipSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mSkipItem.DropDownItems.Add(mi)
    Next

    mPayloadItem = New ToolStripMenuItem("Payload")
    For Each str As String In PayloadSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mPayloadItem.DropDownItems.Add(mi)
    Next

    mOffsetframesItem = New ToolStripMenuItem("Offset/Frames")
    For Each str As String In FramesSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mOffsetframesItem.DropDownItems.Add(mi)
    Next

    mMultiplecontrolItem = New ToolStripMenuItem("Multiple Control")
    For Each str As String In MultCntrlSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mMultiplecontrolItem.DropDownItems.Add(mi)
    Next

    mProgramcontrolItem = New ToolStripMenuItem("Program Control")
    For Each str As String In ProgCtrlSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mProgramcontrolItem.DropDownItems.Add(mi)
    Next

    mMakroItem = New ToolStripMenuItem("Makro")
    For Each str As String In MakroSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mMakroItem.DropDownItems.Add(mi)
    Next
    mTooloffsetItem = New ToolStripMenuItem("Tool_Offset")
    For Each str As String In ToolOfsCond
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mTooloffsetItem.DropDownItems.Add(mi)
    Next
    mLocpregItem = New ToolStripMenuItem("Lock PReg")
    For Each str As String In LockPregSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mLocpregItem.DropDownItems.Add(mi)
    Next
    mCollisiondetectItem = New ToolStripMenuItem("Collision Detect")
    For Each str As String In ColDetSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mCollisiondetectItem.DropDownItems.Add(mi)
    Next
    mMonitorItem = New ToolStripMenuItem("MONITOR")
    For Each str As String In MonitorSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mMonitorItem.DropDownItems.Add(mi)
    Next
    mStickdetectItem = New ToolStripMenuItem("Stick Detect")
    For Each str As String In StickDetSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mStickdetectItem.DropDownItems.Add(mi)
    Next
    mPathswitchItem = New ToolStripMenuItem("Path Switch")
    For Each str As String In PathSwSps
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mPathswitchItem.DropDownItems.Add(mi)
    Next
    mLineTrackItem = New ToolStripMenuItem("LineTracking")
    For Each str As String In LineTracking
      mi = New ToolStripMenuItem(str)
      AddHandler mi.Click, AddressOf FanucSpsHandler_Click
      mLineTrackItem.DropDownItems.Add(mi)
    Next
    ' The order of these Add calls is the order in which the categories appear. They are appended
    ' after whatever items the designer already placed under Befehle.
    BefehleToolStripMenuItem.DropDownItems.Add(mBewegungItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mRegisterItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mIoItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mIfselectItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mWaitItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mJmplblItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mCallItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mTconlineITem)
    BefehleToolStripMenuItem.DropDownItems.Add(mKommentarItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mMiscItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mWeaveItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mSkipItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mPayloadItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mOffsetframesItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mMultiplecontrolItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mProgramcontrolItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mMakroItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mTooloffsetItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mLocpregItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mCollisiondetectItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mMonitorItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mStickdetectItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mPathswitchItem)
    BefehleToolStripMenuItem.DropDownItems.Add(mLineTrackItem)
  End Sub

  ''' <summary>
  ''' Sets Visible on each designer-made statement item, parents and children alike. Hidden items
  ''' stay in the menu, so showing them again needs no rebuild.
  ''' </summary>
  Private Sub showhideVkrcItems(ByVal visible As Boolean)
    StandardBewegungToolStripMenuItem.Visible = visible
    PTPToolStripMenuItem.Visible = visible
    LINToolStripMenuItem.Visible = visible
    CIRCToolStripMenuItem.Visible = visible
    TechnologieBewegungToolStripMenuItem.Visible = visible
    KLINToolStripMenuItem.Visible = visible
    KCIRCToolStripMenuItem.Visible = visible
    SUCHLAUFToolStripMenuItem.Visible = visible
    MAKROUPZangeToolStripMenuItem.Visible = visible
    MAKROToolStripMenuItem.Visible = visible
    UPToolStripMenuItem.Visible = visible
    ZangeToolStripMenuItem.Visible = visible
    ServozangeToolStripMenuItem.Visible = visible
    MAKROSchleifeToolStripMenuItem.Visible = visible
    UPSchleifeToolStripMenuItem.Visible = visible
    SPSToolStripMenuItem.Visible = visible
    AToolStripMenuItem.Visible = visible
    MToolStripMenuItem.Visible = visible
    FToolStripMenuItem.Visible = visible
    IToolStripMenuItem.Visible = visible
    BinToolStripMenuItem.Visible = visible
    TToolStripMenuItem.Visible = visible
    TSTOPToolStripMenuItem.Visible = visible
    VergleichToolStripMenuItem.Visible = visible
    PulsToolStripMenuItem.Visible = visible
    PositionsFlagToolStripMenuItem.Visible = visible
    WarteFBToolStripMenuItem.Visible = visible
    FBONLToolStripMenuItem.Visible = visible
    WarteOnlToolStripMenuItem.Visible = visible
    WarteBisToolStripMenuItem.Visible = visible
    WarteZeitToolStripMenuItem.Visible = visible
    VerriegelungToolStripMenuItem.Visible = visible
    VerriegelungAUSToolStripMenuItem.Visible = visible
    FBPSPSToolStripMenuItem.Visible = visible
    IBusAlternativToolStripMenuItem.Visible = visible
    ANABSPendelnToolStripMenuItem.Visible = visible
    AnaKonstToolStripMenuItem.Visible = visible
    AnaVpropToolStripMenuItem.Visible = visible
    AnaToolStripMenuItem.Visible = visible
    PendelnToolStripMenuItem.Visible = visible
    BSAFToolStripMenuItem.Visible = visible
    BSBinanaToolStripMenuItem.Visible = visible
    USERToolStripMenuItem.Visible = visible
    MakroUserToolStripMenuItem.Visible = visible
    UserRToolStripMenuItem.Visible = visible
    UserSToolStripMenuItem.Visible = visible
    KommentarToolStripMenuItem1.Visible = visible
    BewegungsKommentarToolStripMenuItem.Visible = visible
    SPSKommentarToolStripMenuItem.Visible = visible
    SprungToolStripMenuItem.Visible = visible
    SpsSprungToolStripMenuItem.Visible = visible
    MovSprungToolStripMenuItem.Visible = visible
    MarkeToolStripMenuItem.Visible = visible
    SpsMarkeToolStripMenuItem.Visible = visible
    MovMarkeToolStripMenuItem.Visible = visible
    SchrittToolStripMenuItem.Visible = visible
    WeiterschaltbedingungToolStripMenuItem.Visible = visible
    VEXPERTToolStripMenuItem.Visible = visible
  End Sub

  ''' <summary>
  ''' Works only on the fields filled by addFanucMenuItems. If that method has not run, these fields
  ''' are still Nothing and the first assignment throws a NullReferenceException.
  ''' </summary>
  Private Sub showhideFanucItems(ByVal visible As Boolean)
    mBewegungItem.Visible = visible
    mRegisterItem.Visible = visible
    mIoItem.Visible = visible
    mIfselectItem.Visible = visible
    mWaitItem.Visible = visible
    mJmplblItem.Visible = visible
    mCallItem.Visible = visible
    mTconlineITem.Visible = visible
    mKommentarItem.Visible = visible
    mMiscItem.Visible = visible
    mWeaveItem.Visible = visible
    mSkipItem.Visible = visible
    mPayloadItem.Visible = visible
    mOffsetframesItem.Visible = visible
    mMultiplecontrolItem.Visible = visible
    mProgramcontrolItem.Visible = visible
    mMakroItem.Visible = visible
    mTooloffsetItem.Visible = visible
    mLocpregItem.Visible = visible
    mCollisiondetectItem.Visible = visible
    mMonitorItem.Visible = visible
    mStickdetectItem.Visible = visible
    mPathswitchItem.Visible = visible
    mLineTrackItem.Visible = visible
  End Sub

  ''' <summary>
  ''' mDisplayFBaust records what the dropdown currently shows: 1 for mSpsBausteine, 2 for
  ''' mSpsBausteineF, 0 after a reload. For example, after loadSpsBaust the value is 0, so this call
  ''' rebuilds and sets 1. A second call does nothing, and setSpsBaustItemsF then sees 1, rebuilds
  ''' and sets 2.
  ''' </summary>
  Private Sub setSpsBaustItems()
    If mDisplayFBaust <> 1 Then
      ' Clearing drops the old items together with the handlers attached to them, so handlers do
      ' not pile up across rebuilds.
      SpsBausteineToolStripMenuItem.DropDownItems.Clear()
      For Each sp As SrcUnit In mSpsBausteine
        Dim item1 As New ToolStripMenuItem
        ' All entries share SpsBaustHandler_Click, so the caption taken from mStartLine is the
        ' only per-block data that the handler can read from the clicked item.
        item1.Text = sp.mStartLine
        AddHandler item1.Click, AddressOf SpsBaustHandler_Click
        SpsBausteineToolStripMenuItem.DropDownItems.Add(item1)
      Next
      mDisplayFBaust = 1
    End If
  End Sub

  ''' <summary>
  ''' Same as setSpsBaustItems, but fills the dropdown from mSpsBausteineF and marks the state as 2.
  ''' </summary>
  Private Sub setSpsBaustItemsF()
    If mDisplayFBaust <> 2 Then
      SpsBausteineToolStripMenuItem.DropDownItems.Clear()
      For Each sp As SrcUnit In mSpsBausteineF
        Dim item1 As New ToolStripMenuItem
        item1.Text = sp.mStartLine
        AddHandler item1.Click, AddressOf SpsBaustHandler_Click
        SpsBausteineToolStripMenuItem.DropDownItems.Add(item1)
      Next
      mDisplayFBaust = 2
    End If
  End Sub

  ''' <summary>
  ''' A line starting with "[" opens a new block, named by the text up to the first "]". Every other
  ''' trimmed line, empty ones included, becomes a SrcUnit appended to the current block. Example:
  ''' "[Greifer]", "A 1", "A 2" gives one block named "Greifer" with two lines.
  ''' </summary>
  Private Sub loadSpsBaustF(ByVal aFilename As String)
    ' An empty name returns before the list is cleared, so the previously loaded blocks and the
    ' dropdown remain unchanged.
    If aFilename = "" Then
      Return
    End If
    ' The list is cleared before the file is opened, so an unreadable file leaves it empty rather
    ' than holding the old blocks.
    mSpsBausteineF.Clear()
    ' Lines that come before the first header go into this placeholder, which is never added to
    ' the list, so they are dropped.
    Dim sp As New SrcUnit("Dummy")
    Try
      Dim stream As New FileStream(aFilename, FileMode.Open, FileAccess.Read)
      Dim tstream As New StreamReader(stream)
      Do While tstream.Peek <> -1
        Dim line As String
        line = tstream.ReadLine().Trim
        If line.StartsWith("[") Then
          Dim headline As String = ""
          ' The loop starts at index 1 to skip the "[" itself. Text after "]" is ignored, and a
          ' header without "]" uses the rest of the line, so "[abc" names the block "abc".
          For inx As Integer = 1 To line.Length - 1
            If CStr(line(inx)) = "]" Then
              Exit For
            Else
              headline += CStr(line(inx))
            End If
          Next
          sp = New SrcUnit(headline)
          mSpsBausteineF.Add(sp)

        Else
          Dim u As New SrcUnit(line)
          sp.mSrcUnits.Add(u)
        End If
      Loop
      tstream.Close()
      stream.Close()
    Catch ex As Exception
      MsgBox(ex.Message)
      ' Blanking the stored path means the settings no longer point at the file that failed.
      mSettings.SpsBausteineF = ""
    End Try
    ' The reset happens on success and on failure alike, so the next setSpsBaustItemsF call always
    ' rebuilds from the current list.
    mDisplayFBaust = 0
  End Sub

  ''' <summary>
  ''' Parses exactly like loadSpsBaustF, but fills mSpsBausteine and blanks mSettings.SpsBausteine
  ''' on error. It is also Public, unlike its counterpart.
  ''' </summary>
  Public Sub loadSpsBaust(ByVal aFilename As String)
    If aFilename = "" Then
      Return
    End If
    mSpsBausteine.Clear()
    Dim sp As New SrcUnit("Dummy")
    Try
      Dim stream As New FileStream(aFilename, FileMode.Open, FileAccess.Read)
      Dim tstream As New StreamReader(stream)
      Do While tstream.Peek <> -1
        Dim line As String
        line = tstream.ReadLine().Trim
        If line.StartsWith("[") Then
          Dim headline As String = ""
          For inx As Integer = 1 To line.Length - 1
            If CStr(line(inx)) = "]" Then
              Exit For
            Else
              headline += CStr(line(inx))
            End If
          Next
          sp = New SrcUnit(headline)
          mSpsBausteine.Add(sp)

        Else
          Dim u As New SrcUnit(line)
          sp.mSrcUnits.Add(u)
        End If
      Loop
      tstream.Close()
      stream.Close()
    Catch ex As Exception
      MsgBox(ex.Message)
      mSettings.SpsBausteine = ""
    End Try
    mDisplayFBaust = 0
  End Sub

  ''' <summary>
  ''' Expects lines of the form name;value;number comment. The name runs to the first ";" and the
  ''' value to the second. The number is the first run of digits after that, and the comment starts
  ''' one character after the digits. Example: "DO1;1;12 Ausgang" gives ("DO1", "1", 12, "Ausgang").
  ''' </summary>
  Private Sub loadAbbDefs()
    Dim valChars As String = "0123456789"
    ' A new list is made on each call, so after a failed open mAbbDefs is empty rather than
    ' Nothing or still holding the previous entries.
    mAbbDefs = New List(Of AbbDefClass)
    Dim fname As String = Path.Combine(Application.StartupPath, "abbdefs.txt")
    Dim line As String = ""
    Dim nam As String = ""
    Try
      Dim stream As New FileStream(fname, FileMode.Open, FileAccess.Read)
      ' Encoding.Default reads the file in the system's ANSI code page, whereas the block loaders
      ' above use the StreamReader default.
      Dim tstream As New StreamReader(stream, System.Text.Encoding.Default)
      Do While tstream.Peek <> -1
        line = tstream.ReadLine()
        Dim inx As Integer = 0
        nam = ""
        Dim val As String = ""
        ' If no digit follows the second ";", this default of 1 stays. The first digit loop then
        ' runs to the end of the line, the later loops are skipped, and the comment becomes "No
        ' comment".
        Dim valNr As String = "1"
        Dim comment As String = ""
        For inx = 0 To line.Length - 1
          If CStr(line(inx)) = ";" Then
            Exit For
          End If
          nam += CStr(line(inx))
        Next
        ' Skips the ";" that ended the name. If the line has no ";" at all, inx already equals the
        ' line length, so every later loop is skipped and the entry gets an empty value, 1 and "No
        ' comment".
        inx += 1
        For inx = inx To line.Length - 1
          If CStr(line(inx)) = ";" Then
            Exit For
          End If
          val += CStr(line(inx))
        Next
        inx += 1
        For inx = inx To line.Length - 1
          If valChars.Contains(CStr(line(inx))) Then
            ' valNr is cleared only once a digit has been found, so the default 1 survives lines
            ' without a number.
            valNr = ""
            Exit For
          End If
        Next
        For inx = inx To line.Length - 1
          If Not valChars.Contains(CStr(line(inx))) Then
            Exit For
          Else
            valNr += CStr(line(inx))
          End If
        Next
        ' This step skips the single character that ends the digits, normally a space or
        ' separator. It is not kept in the comment.
        inx += 1
        For inx = inx To line.Length - 1
          comment += CStr(line(inx))
        Next
        ' A line whose number ends it, such as "X;Y;5", gives this placeholder comment.
        If comment = "" Then
          comment = "No comment"
        End If
        ' valNr holds only digits or the default "1". A very long digit run makes CInt throw an
        ' OverflowException, which the Catch below reports while keeping the entries already
        ' added.
        mAbbDefs.Add(New AbbDefClass(nam, val, CInt(valNr), comment))
      Loop
      tstream.Close()
      stream.Close()
    Catch ex As Exception
      ' nam holds the name of the line being parsed when the error occurred, so the message points
      ' at that entry. An open failure shows an empty name.
      MsgBox(ex.Message + " " + nam)
    End Try
  End Sub

  ''' <summary>
  ''' Opens in the last used folder, or in My Documents when none is stored. Cancelling leaves both
  ''' the settings and the loaded blocks untouched.
  ''' </summary>
  Public Sub selectSpsBst()
    Dim d As New OpenFileDialog()
    If mSettings.LastOpenFileFolder <> "" Then
      d.InitialDirectory = mSettings.LastOpenFileFolder
    Else
      d.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
    End If
    ' The filter pairs each description with a pattern. The first pair, *.txt, is the one
    ' preselected.
    d.Filter = "SPS-Bausteine (*.txt)|*.txt|Alle Dateien (*.*)|*.*"
    If d.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      ' The path is saved before loading, so if loadSpsBaust fails, its Catch blanks the setting
      ' again.
      mSettings.SpsBausteine = d.FileName
      loadSpsBaust(d.FileName)
    End If
  End Sub

  ''' <summary>
  ''' Counterpart of selectSpsBst for the second block list, storing the path in SpsBausteineF and
  ''' loading through loadSpsBaustF.
  ''' </summary>
  Public Sub selectSpsBstF()
    Dim d As New OpenFileDialog()
    If mSettings.LastOpenFileFolder <> "" Then
      d.InitialDirectory = mSettings.LastOpenFileFolder
    Else
      d.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
    End If
    d.Filter = "SPS-Bausteine (*.txt)|*.txt|Alle Dateien (*.*)|*.*"
    If d.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      mSettings.SpsBausteineF = d.FileName
      loadSpsBaustF(d.FileName)
    End If
  End Sub


End Class
