' Collects 23 interface settings from two files of an unzipped controller archive and exposes each
' one as a string property for a property grid. The constructor calls loadExtData, which scans
' $config.dat for the eleven keys in mFieldStringsConfig and then $machine.dat for the twelve
' signal prefixes in mFieldStringsMachine. The digits after each match go into mExtData slots 0 to
' 10 and 11 to 22 respectively. Each property reads and writes one slot directly, with no
' conversion or checking.
Imports System.ComponentModel
Imports System.IO

Public Class MadaExtPropertyClass
    ''' <summary>
    ''' Key at position i fills mExtData(i); this order must stay in step with the properties P_TYPE
    ''' through SRB.
    ''' </summary>
    Dim mFieldStringsConfig() As String = {"P_TYPE=", "P_FBIT=", "R_FBIT=", "P_LEN=", "P_OLD=",
                                "RK100=", "WPROZ=", "WSLAV=", "LPKT=", "PF0=", "SRB="}
    ''' <summary>
    ''' Prefix at position i fills mExtData(i + 11). The trailing " $OUT[" or " $IN[" is part of
    ''' each pattern, so "$I_O_ACT $IN[" cannot match a "$I_O_ACTCONF" line, and the digits
    ''' collected are the bit number inside the brackets.
    ''' </summary>
    Dim mFieldStringsMachine() As String = {"SIGNAL $RC_RDY1 $OUT[", "SIGNAL $PR_MODE $OUT[", "SIGNAL $SS_MODE $OUT[",
            "SIGNAL $I_O_ACTCONF $OUT[", "SIGNAL $NEAR_POSRET $OUT[", "SIGNAL $ALARM_STOP_INTERN $OUT[",
            "SIGNAL $DRIVES_ON $IN[", "SIGNAL $EXT_START $IN[", "SIGNAL $MOVE_ENABLE $IN[",
            "SIGNAL $DRIVES_OFF $IN[", "SIGNAL $I_O_ACT $IN[", "SIGNAL $CONF_MESS $IN["}
    ''' <summary>
    ''' Slots 0 to 22, one per property below. A slot stays Nothing when its key is never found; it
    ''' is built by appending characters, with Nothing treated as an empty string.
    ''' </summary>
    Public mExtData(22) As String
    ''' <summary>
    ''' Each of the three public name and comment arrays has 23 entries, the same count as mExtData.
    ''' </summary>
    Public mWertNames() As String = {
        "P_TYPE", "P_FBIT", "R_FBIT", "P_LEN", "P_OLD", "RK100", "WPROZ", "WSLAV", "LPKT",
        "PFO", "SRB", "BEREIT", "RK23", "RK8", "RK9", "SAK", "INotAus", "ANTEIN",
        "EXT_START", "MOVE_ENABLE", "DRIVES_OFF", "I_O_ACT", "CONF_MESS"}
    ''' <summary>
    ''' German descriptions, listed in the same slot order as mExtData.
    ''' </summary>
    Public mKommentare() As String = {
        "Format für Folgenauswahl",
        "Erster Eingang für Folgennummern",
        "Erster Ausgang der Folgenspiegelung",
        "Länge für Folgennummern",
        "Letzte Folgennummer",
        "Freigabe Stellglieder Start",
        "Warte auf Prozesseingang",
        "Warte auf Slaveeingang",
        "letzter Punkt erreicht",
        "Roboter im Nullpunkt der Folge",
        "Folgestart",
        "Steuerung bereit",
        "Programmierbetrieb",
        "Single-Step",
        "Automatik-Extern",
        "Roboter auf der Bahn",
        "Interner Not-Aus",
        "Antriebe EIN in EXT von Betriebsmittelst.",
        "EXTERNER START",
        "FAHRFREIGABE GESAMT",
        "ANTRIEBE AUS",
        "E/A-SCHNITTSTELLE AKTIV",
        "EXTERNE QUITTUNG"}

    ''' <summary>
    ''' Names as written in the two files, in the same slot order.
    ''' </summary>
    Public mFeldNames() As String = {
                                     "P_TYPE", "P_FBIT", "R_FBIT", "P_LEN",
                                     "P_OLD", "RK100", "WPROZ", "WSLAV",
                                     "LPKT", "PF0", "SRB", "$RC_RDY1", "$PR_MODE", "$SS_MODE",
                                     "$IO_ACTCONF", "$NEAR_POSRET", "$ALARM_STOP_INTERN", "$DRIVES_ON",
                                     "$EXT_START", "$MOVE_ENABLE", "$DRIVES_OFF", "I_O_ACT", "$CONF_MESS"}
    ''' <summary>
    ''' The Boolean from loadExtData is dropped. On failure a message box has already been shown and
    ''' the slots not yet read stay Nothing.
    ''' </summary>
    Public Sub New(ByVal unzippedFolder As String)
        loadExtData(unzippedFolder)
    End Sub

    ''' <summary>
    ''' Reads the two files in turn. Each line is tested against the patterns in list order, and
    ''' only the first pattern found anywhere in the line is used. After a match, the characters
    ''' that follow are appended while they are decimal digits. For a line containing "SIGNAL
    ''' $RC_RDY1 $OUT[137]" slot 11 gets "137", stopped by "]". A failure on the config file shows
    ''' its message and returns False before the machine file is tried.
    ''' </summary>
    Private Function loadExtData(ByVal unzippedFolder As String) As Boolean
        ' Only plain digits count here: no sign, decimal point or exponent.
        Dim ziffern As String = "0123456789"
        Dim fileStream As FileStream
        Dim streamReader As StreamReader
        Dim lLine As String
        Dim configFileName As String = unzippedFolder + "\KRC\R1\System\$config.dat"
        Dim machineFileName As String = unzippedFolder + "\KRC\Steu\MADA\$machine.dat"
        Try
            fileStream = New FileStream(configFileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream)
            Do While streamReader.Peek <> -1
                lLine = streamReader.ReadLine
                Dim lGefunden As Boolean = False
                For i As Integer = 0 To mFieldStringsConfig.Length - 1
                    Dim index As Integer = lLine.IndexOf(mFieldStringsConfig(i))
                    If index <> -1 Then
                        lGefunden = True
                        For j As Integer = index + mFieldStringsConfig(i).Length To lLine.Length - 1
                            If ziffern.Contains(lLine(j)) = False Then
                                Exit For
                            End If
                            mExtData(i) += lLine(j)
                        Next
                    End If
                    ' Stops testing further patterns once one has matched, so a line feeds at most
                    ' one slot.
                    If lGefunden Then
                        Exit For
                    End If
                Next
            Loop
            streamReader.Close()
            fileStream.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        ' Reached only when the config file was read without error.
        Try
            fileStream = New FileStream(machineFileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream)
            Do While streamReader.Peek <> -1
                lLine = streamReader.ReadLine
                Dim lGefunden As Boolean = False
                For i As Integer = 0 To mFieldStringsMachine.Length - 1
                    Dim index As Integer = lLine.IndexOf(mFieldStringsMachine(i))
                    If index <> -1 Then
                        lGefunden = True
                        For j As Integer = index + mFieldStringsMachine(i).Length To lLine.Length - 1
                            If ziffern.Contains(lLine(j)) = False Then
                                Exit For
                            End If
                            ' The offset of 11 places the machine signals after the eleven config
                            ' slots.
                            mExtData(i + 11) += lLine(j)
                        Next
                    End If
                    If lGefunden Then
                        Exit For
                    End If
                Next
            Loop
            streamReader.Close()
            fileStream.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' CategoryAttribute groups every property under "Extern" in a property grid, and
    ''' DescriptionAttribute supplies the help text shown there.
    ''' </summary>
    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("Coding of ext. pgno")>
    Public Property P_TYPE() As String
        Get
            Return mExtData(0)
        End Get
        Set(ByVal value As String)
            mExtData(0) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("First bit of ext. pgno input $IN[]")>
    Public Property P_FBIT() As String
        Get
            Return mExtData(1)
        End Get
        Set(ByVal value As String)
            mExtData(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Marked ReadOnly(True), so a property grid shows the value but does not let the user edit it;
    ''' code can still call the setter.
    ''' </summary>
    <CategoryAttribute("Extern"), [ReadOnly](True), DescriptionAttribute("First bit of ext. pgno output $OUT[]")>
    Public Property R_FBIT() As String
        Get
            Return mExtData(2)
        End Get
        Set(ByVal value As String)
            mExtData(2) = value
        End Set
    End Property


    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("Length of ext. pgno (max. 16)")>
    Public Property P_LEN() As String
        Get
            Return mExtData(3)
        End Get
        Set(ByVal value As String)
            mExtData(3) = value
        End Set
    End Property


    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("Old pgno")>
    Public Property P_OLD() As String
        Get
            Return mExtData(4)
        End Get
        Set(ByVal value As String)
            mExtData(4) = value
        End Set
    End Property


    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("user_saf and em_stop")>
    Public Property RK100() As String
        Get
            Return mExtData(5)
        End Get
        Set(ByVal value As String)
            mExtData(5) = value
        End Set
    End Property
    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("Waiting for a IBS-Master-Input")>
    Public Property WPROZ() As String
        Get
            Return mExtData(6)
        End Get
        Set(ByVal value As String)
            mExtData(6) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("Waiting for a IBS-Slave-Input")>
    Public Property WSLAV() As String
        Get
            Return mExtData(7)
        End Get
        Set(ByVal value As String)
            mExtData(7) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("End of program output $OUT[]")>
    Public Property LPKT() As String
        Get
            Return mExtData(8)
        End Get
        Set(ByVal value As String)
            mExtData(8) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("Robot in homeposition")>
    Public Property PF0() As String
        Get
            Return mExtData(9)
        End Get
        Set(ByVal value As String)
            mExtData(9) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("Start program input $IN[]")>
    Public Property SRB() As String
        Get
            Return mExtData(10)
        End Get
        Set(ByVal value As String)
            mExtData(10) = value
        End Set
    End Property

    ''' <summary>
    ''' First machine-file slot, filled from the $RC_RDY1 output pattern.
    ''' </summary>
    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("RC-BETRIEBSBEREIT 1")>
    Public Property BEREIT() As String
        Get
            Return mExtData(11)
        End Get
        Set(ByVal value As String)
            mExtData(11) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("HAND/PROGRAMMIERMODUS")>
    Public Property PrMode() As String
        Get
            Return mExtData(12)
        End Get
        Set(ByVal value As String)
            mExtData(12) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("HAND/SINGLE-STEP")>
    Public Property SSMode() As String
        Get
            Return mExtData(13)
        End Get
        Set(ByVal value As String)
            mExtData(13) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("E/A-SCHNITTSTELLE AKTIV QUITTUNG")>
    Public Property ActConf() As String
        Get
            Return mExtData(14)
        End Get
        Set(ByVal value As String)
            mExtData(14) = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the $NEAR_POSRET output pattern.
    ''' </summary>
    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("ROBOTER IN TOLERANZFENSTER")>
    Public Property SAK() As String
        Get
            Return mExtData(15)
        End Get
        Set(ByVal value As String)
            mExtData(15) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("NOT-STOP INTERN")>
    Public Property INotAus() As String
        Get
            Return mExtData(16)
        End Get
        Set(ByVal value As String)
            mExtData(16) = value
        End Set
    End Property


    ''' <summary>
    ''' Filled from the $DRIVES_ON pattern, the first of the $IN[ prefixes.
    ''' </summary>
    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("ANTRIEBE EIN")>
    Public Property ANTEIN() As String
        Get
            Return mExtData(17)
        End Get
        Set(ByVal value As String)
            mExtData(17) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("EXTERNER START")>
    Public Property EXTSTART() As String
        Get
            Return mExtData(18)
        End Get
        Set(ByVal value As String)
            mExtData(18) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("FAHRREIGABE")>
    Public Property MOVEENABLE() As String
        Get
            Return mExtData(19)
        End Get
        Set(ByVal value As String)
            mExtData(19) = value
        End Set
    End Property

    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("ANTRIEBE AUS")>
    Public Property ANTAUS() As String
        Get
            Return mExtData(20)
        End Get
        Set(ByVal value As String)
            mExtData(20) = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from "$I_O_ACT $IN[", a different slot from ActConf, which the $I_O_ACTCONF output
    ''' fills.
    ''' </summary>
    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("SCHNITTSTELLE AKTIV")>
    Public Property IOAKTIV() As String
        Get
            Return mExtData(21)
        End Get
        Set(ByVal value As String)
            mExtData(21) = value
        End Set
    End Property

    ''' <summary>
    ''' Last slot, filled from the $CONF_MESS input pattern.
    ''' </summary>
    <CategoryAttribute("Extern"), [ReadOnly](False), DescriptionAttribute("EXT QUITT")>
    Public Property EXTQUITT() As String
        Get
            Return mExtData(22)
        End Get
        Set(ByVal value As String)
            mExtData(22) = value
        End Set
    End Property

End Class
