' Reads a program text file and splits it into a header, a main section and a position section,
' then hands the rebuilt row list to createMovUnits. The header runs up to the first "/MN" line,
' and the main section runs up to the "/POS" line. Main-section rows that were wrapped across
' several lines are joined until they end in ";". The constructor fills the regex lists through
' renewRx before loadFile runs, so the lists are ready for every later step. makeRegularPoints
' rebuilds mPosSrcUnit so that its point copies follow the order in which motion rows refer to
' them, then renumbers them.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class ProgUnit


#Region "data"

    ''' <summary>
    ''' Path read by loadFile; the constructor sets it, and loadFile can be called again to reread
    ''' the same path.
    ''' </summary>
    Public mFileName As String
    ''' <summary>
    ''' Can be Nothing; makeRegularPoints checks for it before setting the cleared and dirty state
    ''' on the text box.
    ''' </summary>
    Private mFolgeTextBox As FolgeTextBoxF
    Public mHeader As New List(Of String)
    ''' <summary>
    ''' Holds the main-section units built by createMovUnits, starting from the "/MN" marker.
    ''' </summary>
    Public mMovSrcUnit As New SrcUnitF("/MN")
    ''' <summary>
    ''' makeRegularPoints replaces this with a new instance, so code that kept a reference to the
    ''' old unit no longer sees the current positions.
    ''' </summary>
    Public mPosSrcUnit As New SrcUnitF("/POS")
    Public mUtUfSets As New List(Of UfUtSets)

    '-------------------------------- Constants --------------------------------------

    Public paraZeichen As String = "-.!$_abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
    Public paramZeichen As String = ".$_ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789[]"
    Public callZeichen As String = "()[]'.,_ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
    Public opZeichen As String = ";!abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ<>+-*/="
    Private ioZeichen As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Public ziffern As String = "0123456789"
    Private dZiffern As String = "+-.eE0123456789"
    Private mOpenBrackets As Integer = 0

    Public mEnglish As Boolean = True   'RalviNia.English (wird oft zur Entscheidung verwendet, welche Reihenfolge der Syntaxbestandteile gilt)

#Region "External tool Programms"

    ''' <summary>
    ''' Set by loadFile from isExtTool() only after createMovUnits has run on the newly loaded rows.
    ''' </summary>
    Private mIsExtTool As Boolean = False

    Public mIfThenRowNum As Integer = 0
    Public mEndIfRowNum As Integer = 0
    Public mIfThenCount As Integer = 0

#End Region

    Public mRowNum As Integer = 0
    Private mPRIndex2 As Integer = -1
    Private mIsSecondIndex As Boolean = False
    'merken von: Line No - Label, PR - label
    ' E1:36  J P[46] 100% FINE Offset,PR[3]	LBL:47	PR:46
    Public mLabels As New UniqueLblList
    'For new feature: 110911
    Public mSpruenge As New List(Of String)
    'End: For new feature: 110911
#Region "Gruppe vorbesetzt"

    ''' <summary>
    ''' Each group and axis pair below works the same way: the unit starts as "mm", and its Load
    ''' flag stays False until the first assignment for that pair has been seen.
    ''' </summary>
    Private mGp1E1Dimension As String = "mm"    'größe definiert durch ....mm/sec / ....inch/min
    Private mGp1E1Dimensionload As Boolean = False  'um aufzuzeichnen ob bereits 1x <gruppe>E1 = ... vorgekommen ist

    Private mGp1E2Dimension As String = "mm"
    Private mGp1E2Dimensionload As Boolean = False

    Private mGp1E3Dimension As String = "mm"
    Private mGp1E3Dimensionload As Boolean = False

    Private mGp2J1Dimension As String = "mm"
    Private mGp2J1Dimensionload As Boolean = False
    Private mGp3J1Dimension As String = "mm"
    Private mGp3J1Dimensionload As Boolean = False
    Private mGp4J1Dimension As String = "mm"
    Private mGp4J1Dimensionload As Boolean = False
    Private mGp5J1Dimension As String = "mm"
    Private mGp5J1Dimensionload As Boolean = False

#End Region


    ''' <summary>
    ''' Sample motion rows, one for each move type (J, L and C) with P or PR targets. They are
    ''' Shared, so all ProgUnit instances use the same array.
    ''' </summary>
    Public Shared MovRow As String() = New String() { _
        "J P[1] 100% CNT100 ACC100 TB   0.00sec,P-SPS", _
        "J  PR[1] 100% FINE DB    0.0mm,P-SPS", _
        "L P[1] 1500mm/sec CNT0 ACC100 TB   0.00sec,P-SPS", _
        "L  PR[1] 200mm/sec FINE DB    0.0mm,P-SPS", _
        "C  P[1] P[1] 200mm/sec FINE DB    0.0mm,P-SPS", _
        "C  PR[1] PR[1] 200mm/sec FINE DB    0.0mm,P-SPS"}

    '--------------------------------- syntax-tables ---------------------------------
    '---------------------------------------------------------------------------------

    Private mRowtypeRx As New ArrayList
    ''' <summary>
    ''' Each pattern is anchored to optional spaces, an optional row number and a colon. For
    ''' example, "  12:  J P[3] 100% FINE ;" matches the first entry, and "12: //L P[3]" matches the
    ''' second because (//)* allows a commented-out move. Several entries overlap: "5: CALL
    ''' VW_USER(...)" matches both the VW_USER entry and the plain CALL entry, and "5: ENDIF"
    ''' matches both ENDIF and END(?!\s*FOR). In each case the narrower entry is listed first. Index
    ''' i here is also index i in mRowtypeRx. The comment entry's "//" branch has no anchor, so it
    ''' matches "//" anywhere in a row.
    ''' </summary>
    Private mRxStrings As String() = New String() { _
            "^\s*\d*\s*:\s*(//)*J ", "^\s*\d*\s*:\s*(//)*L ", "^\s*\d*\s*:\s*(//)*C ", _
            "^\s*\d*\s*:\s*DO\[", "^\s*\d*\s*:\s*DI\[", "^\s*\d*\s*:\s*M\[", _
            "^\s*\d*\s*:\s*F\[", "^\s*\d*\s*:\s*AI\[", _
            "^\s*\d*\s*:\s*AO\[", "^\s*\d*\s*:\s*GO\[", "^\s*\d*\s*:\s*GI\[", _
            "^\s*\d*\s*:\s*CALL\s*VW_USER", "^\s*\d*\s*:\s*CALL", "^\s*\d*\s*:\s*IF", "^\s*\d*\s*:\s*SELECT", "^\s*\d*\s*:\s*TC_ONLINE", _
            "^\s*\d*\s*:\s*TIMER\[", "^\s*\d*\s*:\s*WAIT", "^\s*\d*\s*:\s*!|//", "^\s*\d*\s*:\s*LBL", _
            "^\s*\d*\s*:\s*JMP", "^\s*\d*\s*:\s*(R\[.+=\$|PR\[.+=\$|\$.+=)", "^\s*\d*\s*:\s*R\[", "^\s*\d*\s*:\s*RO\[", "^\s*\d*\s*:\s*PR\[", _
            "^\s*\d*\s*:\s*RSR", "^\s*\d*\s*:\s*;", "^\s*\d*\s*:\s*UALM", "^\s*\d*\s*:\s*OVERRIDE", _
            "^\s*\d*\s*:\s*MESSAGE", "^\s*\d*\s*:\s*JOINT_MAX_SPEED", "^\s*\d*\s*:\s*LINEAR_MAX_SPEED", _
            "^\s*\d*\s*:\s*WEAVE ", "^\s*\d*\s*:\s*SKIP", "^\s*\d*\s*:\s*PAYLOAD\[", _
            "^\s*\d*\s*:\s*OFFSET CONDITION", _
            "^\s*\d*\s*:\s*UFRAME_NUM", _
            "^\s*\d*\s*:\s*UTOOL_NUM", _
            "^\s*\d*\s*:\s*UFRAME\[", _
            "^\s*\d*\s*:\s*UTOOL\[", _
            "^\s*\d*\s*:\s*RUN", "^\s*\d*\s*:\s*PAUSE", "^\s*\d*\s*:\s*ABORT", "^\s*\d*\s*:\s*ERROR_PROG", "^\s*\d*\s*:\s*RESUME_PROG=", _
            "^\s*\d*\s*:\s*ENTER I\-ZONE", "^\s*\d*\s*:\s*EXIT I\-ZONE", "^\s*\d*\s*:\s*SAFE ZONE", _
            "^\s*\d*\s*:\s*TOOL_OFFSET", "^\s*\d*\s*:\s*UNLOCK PREG", "^\s*\d*\s*:\s*LOCK PREG", "^\s*\d*\s*:\s*(UN)*LOCK", _
            "^\s*\d*\s*:\s*COL DETECT ON", "^\s*\d*\s*:\s*COL DETECT OFF", "^\s*\d*\s*:\s*COL GUARD ADJUST", _
            "^\s*\d*\s*:\s*MONITOR(?!\sEND)", "^\s*\d*\s*:\s*MONITOR END", "^\s*\d*\s*:\s*STICK DETECT ON", "^\s*\d*\s*:\s*STICK DETECT OFF", "^\s*\d*\s*:\s*PS", _
            "^\s*\d*\s*:\s*=", "^\s*\d*\s*:\s*ELSE", "^\s*\d*\s*:\s*ENDIF", "^\s*\d*\s*:\s*END(?!\s*FOR)", "^\s*\d*\s*:\s*IB", "^\s*\d*\s*:\s*PNIO", _
            "^\s*\d*\s*:\s*(PROMPT BOX MSG|LIST MENU|STATUS MENU|OP\. ENTRY MENU|CLEAR USER PAGE|FORCE USER PAGE|HAND1 AUF|HAND1 ENTSP|HAND2 AUF|HAND2 ENTSP|SEND EVENT|SEND DATA|SEND SYSVAR|GET DATA|REQUEST MENU|PROMPT BOX YN)", _
            "^\s*\d*\s*:\s*DEFENC", _
            "^\s*\d*\s*:\s*GONE_TIME", _
            "^\s*\d*\s*:\s*LINE\[", _
            "^\s*\d*\s*:\s*LINESIM", _
            "^\s*\d*\s*:\s*LINECOUNT", _
            "^\s*\d*\s*:\s*LINERATE", _
            "^\s*\d*\s*:\s*LINESTOP", _
            "^\s*\d*\s*:\s*SETTRIG", _
            "^\s*\d*\s*:\s*SETBOUND", _
            "^\s*\d*\s*:\s*SELBOUND", _
            "^\s*\d*\s*:\s*SETEXTRM", _
            "^\s*\d*\s*:\s*ACCUTRIG", _
            "^\s*\d*\s*:\s*TRKUFRAME", _
            "^\s*\d*\s*:\s*VISUFRAME", _
            "^\s*\d*\s*:\s*SAMPLE START", _
            "^\s*\d*\s*:\s*SAMPLE END", _
            "^\s*\d*\s*:\s*GUN", _
            "^\s*\d*\s*:\s*PRESS_MOTN", _
            "^\s*\d*\s*:\s*FOR", "^\s*\d*\s*:\s*ENDFOR", "^\s*\d*\s*:\s*\-\-EG" _
            }

    ''' <summary>
    ''' Matches a token that is exactly ON, OFF or PULSE, or any token that contains "$".
    ''' </summary>
    Dim rxExtraTypes As New Regex("^ON$|^OFF$|^PULSE$|\$")
    Dim rxExtraTypesW As New Regex("ON|OFF|ON+|OFF+")
    ''' <summary>
    ''' Has no anchor, so it finds a J, L or C move (optionally commented out with //) anywhere
    ''' after a colon in the row.
    ''' </summary>
    Public rxMov As New Regex(":\s*(//)*J |:\s*(//)*L |:\s*(//)*C ")
    ''' <summary>
    ''' Same as rxMov but for circular moves only, which carry two point references.
    ''' </summary>
    Public rxMovC As New Regex(":\s*(//)*C ")
    ''' <summary>
    ''' Matches rows that begin, after optional spaces, with at least five dashes.
    ''' </summary>
    Public rxEndSps As New Regex("^\s*-----")

    '--------------- Strings -----------------------------------------------------

    Private mrxMakroStrings As String() = New String() {"PROMPT BOX MSG", "LIST MENU", _
    "STATUS MENU", "OP. ENTRY MENU", "CLEAR USER PAGE", "FORCE USER PAGE", _
    "HAND1 AUF", "HAND1 ENTSP.", "HAND2 AUF", _
    "SEND EVENT", "SEND DATA", "SEND SYSVAR", "GET DATA", "REQUEST MENU", _
    "PROMPT BOX YN"}

    ''' <summary>
    ''' The \b word boundaries keep "ACC" from matching inside "ACCUTRIG", because the U after ACC
    ''' is a word character. "^;$" matches only a bare semicolon token.
    ''' </summary>
    Private mrxMovOptStrings As String() = New String() {"\bACC\b", "\bSKIP\b", "\bBREAK\b", "\bPSPD\b", "\bTOOL_OFFSET\b", "\bOFFSET\b", "\bINC\b", "\bTB\b", "\bTA\b", "\bDB\b", "\bPTH\b", _
    "\bWJNT\b", "\bRTCP\b", "\bSE\b", "\bSS\b", "\bSPOT\b", "^;$"}

    '--------------- Rx in Arrays -------------------------------------------------

    Dim rxMovOpts As New List(Of Regex)
    ''' <summary>
    ''' Built by renewRx from mrxMakroStrings without escaping, so the "." in "OP. ENTRY MENU" and
    ''' "HAND1 ENTSP." matches any character.
    ''' </summary>
    Dim rxMakros As New List(Of Regex)

    ''' <summary>
    ''' Anchored, so only a line that starts with "/MN" matches.
    ''' </summary>
    Dim rxMN As New Regex("^/MN")

    ''' <summary>
    ''' Every alternative is anchored at both ends, so it matches a single operator token, such as
    ''' "&lt;=" or "DIV", and never a whole expression.
    ''' </summary>
    Dim rxOps As New Regex("^AND$|^OR$|^\+$|^-$|^\*$|^/$|^DIV$|^MOD$|^=$|^<>$|^<$|^<=$|^>$|^>=$|^;$")

    ''' <summary>
    ''' All names are whole-token matches except "\$", which accepts any token that contains a
    ''' dollar sign.
    ''' </summary>
    Dim rxPara As New Regex("^DI$|^DO$|^R$|^F$|^M$|^ON$|^OFF$|^PULSE$|^GI$|^GO$|^SI$|^SO$|^AI$|^AO$|\$|^AR$|^TIMER$|^TIMER_OVERFLOW$|^PR$|^UI$|^UO$|^RI$|^RO$|^TCP_SPD$")

    ''' <summary>
    ''' Has no anchor on ERR_NUM, so any token containing ERR_NUM matches, as does any token that
    ''' starts with "$".
    ''' </summary>
    Dim rxNoInd As New Regex("ERR_NUM|^\$")
    ''' <summary>
    ''' Allows any number of leading "!" before the I/O prefix and checks only the start of the
    ''' token, so "!DI" and "DIX" both match.
    ''' </summary>
    Dim rxLogPara As New Regex("^!*F|^!*M|^!*SI|^!*SO|^!*DI|^!*DO|^!*RO|^!*RI|^!*UO|^!*UI|^ON|^OFF|^!*AR|^PULSE")
    Dim rxWaitPara As New Regex("^DI$|^DO$|^SI$|^SO$|^RO$|^RI$|^UO$|^UI$|^R$|^GO$|^GI$|^ERR_NUM$|^\$|^AO$|^AI$")
    ''' <summary>
    ''' Splits the possible left sides of a comparison into logical I/O names here and numeric
    ''' sources in rxLeftAna below.
    ''' </summary>
    Dim rxLeftLog As New Regex("^DI$|^DO$|^SI$|^SO$|^RO$|^RI$|^UO$|^UI$")
    Dim rxLeftAna As New Regex("^R$|^GO$|^GI$|^ERR_NUM$|^\$|^AO$|^AI$")
    ''' <summary>
    ''' Accepts the edge forms "ON+" and "OFF-"; rxRightSkipLog instead accepts "ON+" and "OFF+".
    ''' </summary>
    Dim rxRightLog As New Regex("^R$|^ON$|^OFF$|^ON\+$|^OFF\-$|^DO$|^DI$|^RO$|^RI$|^SO$|^SI$|^UO$|^UI$")
    Dim rxLeftIf As New Regex("^R$|^DO$|^DI$|^RO$|^RI$|^GO$|^GI$|^SO$|^SI$|^UO$|^UI$|^AO$|^AI$")
    Dim rxRightIfLog As New Regex("^R$|^ON$|^OFF$|^DO$|^DI$|^RO$|^RI$|^SO$|^SI$|^UO$|^UI$")
    Dim rxRightSkipLog As New Regex("^R$|^ON$|^ON\+$|^OFF$|^OFF\+$|^DO$|^DI$|^RO$|^RI$|^SO$|^SI$|^UO$|^UI$")
    Dim rxOp2Not As New Regex("^ON|^OFF|^M|^F|^PULSE|^TCP_SPD")
    Dim rxIfOrAnd As New Regex("^,$|^AND$|^OR$|^THEN$")
    Dim rxCallJmp As New Regex("^CALL$|^JMP$|^GO$")
    Dim rxLogOp As New Regex("^AND|^OR|^=|^<>")
    Dim rxLev4Op As New Regex("^AND$|^OR$")
    Dim rxLev3Op As New Regex("^<>$|^=$")
    Dim rxConOp As New Regex("^AND$|^OR$|^TIMEOUT,LBL$|^;$")
    Dim rxTATBDBOpts As New Regex("^CALL$|^DO$|^RO$|^GO$|^P-SPS$|^AO$")
    ''' <summary>
    ''' Anchored only at the start, so "^&lt;" also matches "&lt;=" and "&lt;&gt;". A caller that
    ''' needs to tell these apart has to compare the whole token.
    ''' </summary>
    Dim rxCompOp As New Regex("^=|^<>|^<|^<=|^>|^>=")
    Dim rxAnaOp As New Regex("^\+|^-|^\*|^/|^DIV|^MOD")
    ''' <summary>
    ''' rxFine3 also accepts CR and CD; rxFine2 accepts only FINE and CNT.
    ''' </summary>
    Dim rxFine3 As New Regex("^FINE$|^CR$|^CNT$|^CD$")
    Dim rxFine2 As New Regex("^FINE$|^CNT$")
    Dim rxTimerOpts As New Regex("^START$|^STOP$|^RESET$")
    ''' <summary>
    ''' Finds a closing parenthesis followed, after optional spaces, by ";" or ",", such as ") ;" at
    ''' the end of a row.
    ''' </summary>
    Dim rxMixedEnd As New Regex("\)\s*(;|,)")

    ''' <summary>
    ''' Whole-token counterpart of mrxMovOptStrings that also includes FINE and CNT, so it can test
    ''' a single split-off token.
    ''' </summary>
    Private rxAllOpts As New Regex("^FINE$|^CNT$|^ACC$|^SKIP$|^BREAK$|^PSPD$|^TOOL_OFFSET$|^OFFSET$|" & _
        "^INC$|^TB$|^TA$|^DB$|^PTH$|^WJNT$|^RTCP$|^SE$|^SS$|^SPOT$|^;$")

    '----------------- IO Sps ----------------------
    Public Shared IOSps() As String = { _
        "DO[1]=ON", _
        "RO[1]=ON", _
        "R[1]=RI[1]", _
        "GO[1]=1", _
        "R[1]=GI[1]", _
        "AO[1]=1.0", _
        "R[1]=AI[1]", _
        "F[1]=(ON)", _
        "R[1]=(1.0)", _
        "M[1]=(ON)"}

    ' ---------------- If Sps ---------------------
    Public Shared IfSps() As String = { _
        "IF DI[1]=ON, DO[1]=ON", _
        "IF DI[1]<>ON,DO[1]=ON", _
        "IF R[1]<1.0,DO[1]=ON", _
        "IF R[1]<=1.0,DO[1]=ON", _
        "IF R[1]>1.0,DO[1]=ON", _
        "IF R[1]>=1.0,DO[1]=ON", _
        "IF (DI[1]=ON),JMP LBL[1]", _
        "SELECT R[]=...", _
        "<select> = ...", _
        "<select>ELSE"}

    ' ---------------- Wait Sps ---------------------
    Public Shared WaitSps() As String = { _
        "WAIT 1.0 (sec)", _
        "WAIT DI[1]=ON", _
        "WAIT DI[1]<>ON", _
        "WAIT R[1]<1.0", _
        "WAIT R[1]<=1.0", _
        "WAIT R[1]>1.0", _
        "WAIT R[1]>=1.0", _
        "WAIT (DI[1])"}

    ' ----------------------- Jmp Sps --------------------
    Public Shared JmpSps() As String = { _
    "JMP LBL[1]", _
    "LBL[1]"}

    ' ----------------------- Call Sps --------------------
    Public Shared CallSps() As String = { _
        "CALL UP001", _
        "CALL MAKRO001", _
        "CALL VW_USER(,,,,,,,,)", _
        "END"}

    ''' <summary>
    ''' Like the other Shared *Sps arrays, this holds sample row text that all instances share. An
    ''' element changed through one instance is seen by all of them.
    ''' </summary>
    Public Shared TcOnlSps() As String = { _
        "TC_ONLINE (ON)", _
        "TC_ONLINE (M[1])", _
        "TC_ONLINE(DI[14] AND DI[24])"}

    Public Shared registerSps() As String = { _
        "R[1]=R[2]", _
        "PR[1]=LPOS", _
        "PR[1,1]=R[1]-R[2]", _
        "R[1]=R[2]*R[3]", _
        "R[1]=R[2]/R[3]", _
        "R[1]=R[2] DIV R[3]", _
        "R[1]=R[2] MOD R[3]", _
        "R[1]=(DO[1])"}

    Public Shared MiscSps() As String = { _
        "RSR[1]=ENABLE", _
        "UALM[1]", _
        "TIMER[1]=START", _
        "OVERRIDE=1.0", _
        "MESSAGE[message]", _
        "$...=R[1]", _
        "R[1]=$...", _
        "JOINT_MAX_SPEED[1]=1.0", _
        "LINEAR_MAX_SPEED=1.0"}

    Public Shared WeaveSps() As String = { _
        "Weave Sine[1]", _
        "Weave Figure 8[1]", _
        "Weave Circle[1]", _
        "Weave End", _
        "Weave Sine 2[1]", _
        "Weave L[1]", _
        "Weave End[1]"}

    Public Shared SkipSps() As String = { _
        "SKIP CONDITION DO[1]=ON+", _
        "SKIP CONDITION DO[1]<>ON+", _
        "SKIP CONDITION R[1]<1.0", _
        "SKIP CONDITION AO[1]<=1.0", _
        "SKIP CONDITION R[1]>1.0", _
        "SKIP CONDITION R[1]>=1.0"}

    Public Shared PayloadSps() As String = { _
        "PAYLOAD[1]"}

    Public Shared FramesSps() As String = { _
        "OFFSET CONDITION PR[1]", _
        "UFRAME_NUM=1", _
        "UTOOL_NUM=1", _
        "UFRAME[1]=PR[1]", _
        "UTOOL[1]=PR[1]"}

    Public Shared MultCntrlSps() As String = { _
        "RUN"}


    Public Shared ProgCtrlSps() As String = { _
        "PAUSE", _
        "ABORT", _
        "ERROR_PROG", _
        "RESUME_PROG"}

    Public Shared MakroSps() As String = { _
        "Prompt Box Msg(1)", _
        "List Menu(1)", _
        "Status Menu(1)", _
        "Op. Entry Menu(1)", _
        "Clear User Page(1)", _
        "Force User Page(1)", _
        "Hand1 auf(1)", _
        "Hand1 entsp.(1)", _
        "Hand2 auf(1)", _
        "ENTER I-ZONE(1)", _
        "EXIT I-ZONE(1)", _
        "SAFE ZONE(1)", _
        "Send Event(1)", _
        "Send Data(1)", _
        "Send SysVar(1)", _
        "Get Data(1)", _
        "Request Menu(1)", _
        "Prompt Box YN(1)"}

    Public Shared ToolOfsCond() As String = { _
        "TOOL_OFFSET CONDITION PR[1]"}


    Public Shared LockPregSps() As String = { _
        "LOCK PREG", _
        "UNLOCK PREG"}

    Public Shared ColDetSps() As String = { _
        "COL DETECT ON", _
        "COL DETECT OFF", _
    "COL GUARD ADJUST 1"}

    Public Shared MonitorSps() As String = { _
        "MONITOR UP001", _
        "MONITOR END UP001"}

    '<STICK_DETECT>	= [ STICK_DETECT ]\ (ON | OFF) 
    Public Shared StickDetSps() As String = { _
        "STICK DETECT ON", _
        "STICK DETECT OFF"}

    Public Shared PathSwSps() As String = { _
        "PS -0mm -0.10sec DO[1]=(!DI[1])", _
        "PS -0mm -0.10sec DO[1]=(OFF)", _
        "PS -0mm -0.10sec DO[1]=ON"}

    ''' <summary>
    ''' Line-tracking sample rows. Their keywords match the DEFENC to VISUFRAME entries in
    ''' mRxStrings.
    ''' </summary>
    Public Shared LineTracking() As String = { _
        "DEFENC[1] SNRSCH[1]", _
        "GONE_TIME[1] LNSCH[1] PR[1] TRIG[1]", _
        "LINE[1] ON", _
        "LINESIM[1] ON R[1]", _
        "LINECOUNT[1] R[1]", _
        "LINERATE[1] R[1]", _
        "LINESTOP[1] R[1]", _
        "SETTRIG LNSCH[1] R[1]", _
        "SETBOUND LNSCH[1] BOUND[1] PR[1] PR[1]", _
        "SELBOUND LNSCH[1] BOUND[1]", _
        "SETEXTRM LNSCH[1] PR[1]", _
        "ACCUTRIG LNSCH[1]", _
        "TRKUFRAME LNSCH[1] PR[1]", _
        "VISUFRAME LNSCH[1] PR[1]"}

#End Region

#Region "Encapsulated"

    'Label List
    Public mSpsLabels As New UniqueLblList
    'Spruenge pos rows we want to reorganize if open spsnavigator
    Public mSpsSpruenge As New List(Of String)


#End Region

    ''' <summary>
    ''' renewRx must run first, because loadFile goes on to build units and run checks right after
    ''' reading the file.
    ''' </summary>
    Public Sub New(aFileName As String, aFolgeTextBox As FolgeTextBoxF)
        mFileName = aFileName
        mFolgeTextBox = aFolgeTextBox
        renewRx()
        loadFile()
    End Sub

    ''' <summary>
    ''' Rebuilds the file into logical rows. For example, "  1:  J P[1] 100% FINE" followed by "   :
    ''' ACC100 ;" becomes "  1:  J P[1] 100% FINE ACC100 ;". A read error is only shown in a message
    ''' box; processing then goes on with whatever lines were read, which may be none.
    ''' </summary>
    Public Sub loadFile()
        Dim lines As New List(Of String)
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim newLines As List(Of String)
        Dim i As Integer
        Try
            fs = New FileStream(mFileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, Encoding.Default)
            While sr.Peek() <> -1
                lines.Add(sr.ReadLine())
            End While
            sr.Close()
            fs.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        newLines = New List(Of String)
        i = 0
        ' Copies the header up to and including the first line that contains "/MN". If no such
        ' line exists, every line is copied and the later loops do not run.
        For i = 0 To lines.Count - 1
            newLines.Add(lines(i))
            If lines(i).Contains("/MN") Then
                Exit For
            End If
        Next

        ' Exit For leaves i on the "/MN" line, which is already added, so this step moves past it.
        i += 1
        Dim row As String
        Dim fullRow As String
        Dim colonPos As Integer
        Dim rest As String
        For i = i To lines.Count - 1
            row = lines(i)
            fullRow = row
            ' Blank lines in the main section are dropped, not copied.
            If fullRow.Trim().Length <> 0 Then
                If fullRow.Contains("/POS") Then
                    newLines.Add(fullRow)
                    ' Exit For skips the loop's own increment, so this step moves i past the
                    ' "/POS" line. Without it, the third loop would add that line a second time.
                    i += 1
                    Exit For
                End If
                ' Keeps joining lines until the row ends in ";" or the last line of the file is
                ' reached. A final row without ";" is added as it stands.
                Do While Not fullRow.EndsWith(";") And i < lines.Count - 1
                    i += 1
                    row = lines(i)
                    colonPos = row.IndexOf(":")
                    ' Only the text after the first colon of a continuation line is appended. A
                    ' continuation line with no colon, or with the colon at index 0, is consumed
                    ' but adds nothing.
                    If colonPos > 0 Then
                        rest = row.Substring(colonPos + 1)
                        fullRow = fullRow.TrimEnd() & " " & rest.Trim()
                    End If
                Loop
                newLines.Add(fullRow)
            End If
        Next

        ' Everything after "/POS" is copied line by line without joining or dropping blank lines.
        For i = i To lines.Count - 1
            newLines.Add(lines(i))
        Next

        createMovUnits(newLines)
        mIsExtTool = isExtTool()
        ' A failed point check only shows a warning; the loaded units are kept.
        If Not checkPointsRegular() Then
            MsgBox(MyLocals.PUIntegrity)
        End If
    End Sub

    ''' <summary>
    ''' Builds a new "/POS" unit that holds one copy of each point reference, in row order. For
    ''' example, rows "J P[5]" and "C P[2] P[7]" give copies of P[5], P[2] and P[7], and
    ''' renumAllPoints is then called. PR-based moves and non-motion rows add nothing. A point used
    ''' twice is copied twice.
    ''' </summary>
    Public Sub makeRegularPoints()
        ' "P\s*\[" needs "[" right after P and optional spaces, so "J PR[1]" does not match.
        Dim rxJL As New Regex(":\s*(//)*J\s*P\s*\[|:\s*(//)*L\s*P\s*\[")
        Dim rxC As New Regex(":\s*(//)*C\s*P\s*\[")
        Dim newPosUnit As SrcUnitF
        Try
            newPosUnit = New SrcUnitF("/POS")
            For Each unit As SrcUnitBase In mMovSrcUnit.mSrcUnits
                If rxJL.IsMatch(unit.mStartLine) Then
                    Dim secondNo As String = ""
                    Dim pointNo As String = getPointNo(unit.mStartLine, secondNo)
                    Dim pointUnit As SrcUnitF = getPointUnit(pointNo)
                    If pointUnit IsNot Nothing Then
                        Dim copyUnit As SrcUnitF = CType(pointUnit.copySrcUnit(), SrcUnitF)
                        newPosUnit.addSrcUnit(copyUnit)
                    Else
                        ' Any exception, including this one, skips the assignment below, so
                        ' mPosSrcUnit stays as it was.
                        Throw New Exception(MyLocals.PUKoordNotFound & pointNo)
                    End If
                ElseIf rxC.IsMatch(unit.mStartLine) Then
                    Dim endNo As String = ""
                    ' The first number is the via point; endNo is passed in, and the second
                    ' number, the end point, is read back from it.
                    Dim viaNo As String = getPointNo(unit.mStartLine, endNo)
                    ' There is no Nothing check on this call. A missing circle point ends in an
                    ' exception from the call on Nothing, which the same handler reports.
                    Dim copyUnit As SrcUnitF = CType(getPointUnit(viaNo).copySrcUnit(), SrcUnitF)
                    newPosUnit.addSrcUnit(copyUnit)
                    copyUnit = CType(getPointUnit(endNo).copySrcUnit(), SrcUnitF)
                    newPosUnit.addSrcUnit(copyUnit)
                End If
            Next
            ' The new unit is installed only after every referenced point has been copied without
            ' error.
            mPosSrcUnit = newPosUnit
            renumAllPoints()
            If mFolgeTextBox IsNot Nothing Then
                ' Sets the cleared flag and the dirty state on the text box.
                mFolgeTextBox.mCleared = True
                mFolgeTextBox.setDirtyFlag()
            End If
        Catch ex As Exception
            MsgBox(MyLocals.PUNoClearing & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds all three regex lists from their string arrays. Each list is cleared first, so
    ''' calling this again does not add duplicates, and index i in each list matches index i in its
    ''' string array. No RegexOptions are given, so every pattern is case-sensitive, and "call" will
    ''' not match the CALL entry.
    ''' </summary>
    Private Sub renewRx()
        mRowtypeRx.Clear()
        Dim i As Integer = 0
        Dim rowRx As Regex
        For i = 0 To mRxStrings.Length - 1
            rowRx = New Regex(mRxStrings(i))
            mRowtypeRx.Add(rowRx)
        Next

        rxMovOpts.Clear()
        i = 0
        Dim optRx As Regex
        For i = 0 To mrxMovOptStrings.Length - 1
            optRx = New Regex(mrxMovOptStrings(i))
            rxMovOpts.Add(optRx)
        Next

        rxMakros.Clear()
        For i = 0 To mrxMakroStrings.Length - 1
            Dim makroRx As New Regex(mrxMakroStrings(i))
            rxMakros.Add(makroRx)
        Next
    End Sub

End Class
