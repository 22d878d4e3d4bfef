' Reads the Interbus ini file of an unpacked archive into a string array and exposes its entries
' as PropertyGrid properties grouped by Category. Three parallel arrays share one index:
' mInterBusStrings holds the key prefix searched for, mInterBusData the value found, and
' mInterBusFieldNames a display label. The constructor fills the data through loadData. Each
' property then reads or writes its slot directly, while a few return fixed text and ignore
' assignments. Edits stay in memory; nothing here writes them back to the file.
Imports System.IO
Imports System.ComponentModel
Imports System.Text.RegularExpressions



Public Class MadaInterbusPropertyClass

    ''' <summary>
    ''' Index i of this table decides which mInterBusData slot a matched line fills. "Dummy" sits at
    ''' 0, 1, 3, 4 and 15, whose properties return constants instead of reading the array.
    ''' </summary>
    Dim mInterBusStrings() As String = New String() {"Dummy", "Dummy", "BOARDNUMBER=", "Dummy", "Dummy", "ID=", "WATCHDOG=", "MASTERRING=", _
                                                     "SLAVERING=", "MASTER_TO_SLAVE_OK =", "LOGFILE=", "SWAP_MASTER_BYTES=", _
                                                     "SWAP_SLAVE_BYTES=", "CONTINUE_WITH_WARNING=", "PASSIVE_UPDATE=", "Dummy", _
                                                     "CMD_FILE=", "BAUDRATE=", "EXTERN_START=", "STATUS=", "PARAMETER1=", _
                                                     "AUTORESTART=", "RESET="}


    ''' <summary>
    ''' One label per index of mInterBusStrings; both arrays have 23 entries.
    ''' </summary>
    Public mInterBusFieldNames() As String = New String() {"Card-Type", "I/O Adress", "Boardnumber", "MemoryBase", "Card IRQ", _
                                                           "SlaveID", "Watchdog", "Mastering", "Slavering", "Lokalmaster Ok", _
                                                           "IB Log File", "Swap MA Bytes", "Swap SL Bytes", "Continue with Warning", _
                                                           "Passive Update", "BOF Error Output", "CMD-File", "Baudrate", "Externstart", "Status", "Parameter", "Auto Restart", "Reset"}

    ''' <summary>
    ''' Sized from mInterBusStrings, so that field must stay declared first; slots 0 to 22 start as
    ''' Nothing until a key is matched.
    ''' </summary>
    Public mInterBusData(mInterBusStrings.Length - 1) As String

    Public Sub New(ByVal unzippedFolder As String)
        loadData(unzippedFolder)
    End Sub

    ''' <summary>
    ''' Returns True once the file has been scanned and False on any exception; the constructor
    ''' ignores the result. Values read before a failure remain in mInterBusData.
    ''' </summary>
    Function loadData(ByVal unzippedFolder As String) As Boolean

        Dim reg As New Regex(";N\d+=")


        Dim mInterbusFile As FileStream
        Dim mInterbusStRead As StreamReader

        Try
            ' The archive root is joined with a fixed relative path. The file is opened for reading
            ' only, so a missing file ends in False.
            mInterbusFile = New FileStream(unzippedFolder & "\C\KRC\Roboter\Init\ibspci1.ini", FileMode.Open, FileAccess.Read)
            mInterbusStRead = New StreamReader(mInterbusFile)

            Dim location As Integer
            Dim Count As Integer = 1

            ' Peek returns -1 at end of stream, which ends the scan.
            Do While (mInterbusStRead.Peek <> -1) And (Count <= 6)
                ' Leading blanks are stripped so an indented key still starts at position 0;
                ' trailing text is kept.
                Dim tStr As String = mInterbusStRead.ReadLine.TrimStart

                ' The first key in table order that starts the line wins. For example, "  ID=5"
                ' trims to "ID=5" and matches index 5, while "SLAVEID=5" gives IndexOf 5, not 0,
                ' and is skipped.
                For i As Integer = 0 To mInterBusStrings.Length - 1
                    location = tStr.IndexOf(mInterBusStrings(i))
                    If location = 0 Then
                        ' Everything after the key becomes the value. Because of +=, a key seen
                        ' twice concatenates: WATCHDOG=1 then WATCHDOG=0 yields "10". A Nothing
                        ' slot counts as empty here.
                        mInterBusData(i) += tStr.Substring(location + mInterBusStrings(i).Length)
                        Exit For
                    End If
                Next
            Loop

            ' Close the filestream
            mInterbusStRead.Close()
            mInterbusFile.Close()

            ' file read failed

        Catch ex As Exception

            ' A missing folder or file, or a read error, ends here.
            Return False

        End Try


        Return True
    End Function

    ''' <summary>
    ''' CategoryAttribute sets the PropertyGrid group and ReadOnlyAttribute(False) leaves the row
    ''' editable. This value is always "PCI" and the setter discards input.
    ''' </summary>
    <CategoryAttribute("Interbus"), ReadOnlyAttribute(False)> Property CardType() As String
        Get
            Return "PCI"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Always empty; the setter does nothing, as with Memory_Base, Card_IRQ and BOF_Error_Output.
    ''' </summary>
    <CategoryAttribute("Interbus"), ReadOnlyAttribute(False)> Property IOAdress() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Slot 2 is filled from "BOARDNUMBER=". Assigning replaces the value rather than appending as
    ''' loadData does.
    ''' </summary>
    <CategoryAttribute("Interbus"), ReadOnlyAttribute(False)> Property Boardnumber() As String
        Get
            Return mInterBusData(2)
        End Get
        Set(ByVal Value As String)
            mInterBusData(2) = Value
        End Set
    End Property

    <CategoryAttribute("Interbus"), ReadOnlyAttribute(False)> Property Memory_Base() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    <CategoryAttribute("Interbus"), ReadOnlyAttribute(False)> Property Card_IRQ() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Slot 5 comes from the "ID=" key, the only property in the Slave group.
    ''' </summary>
    <CategoryAttribute("Slave"), ReadOnlyAttribute(False)> Property SlaveID() As String
        Get
            Return mInterBusData(5)
        End Get
        Set(ByVal Value As String)
            mInterBusData(5) = Value
        End Set
    End Property

    ''' <summary>
    ''' The Konfiguration properties map to slots 6 to 14, each matching the key at the same index
    ''' of mInterBusStrings.
    ''' </summary>
    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property Watchdog() As String
        Get
            Return mInterBusData(6)
        End Get
        Set(ByVal Value As String)
            mInterBusData(6) = Value
        End Set
    End Property

    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property Masterring() As String
        Get
            Return mInterBusData(7)
        End Get
        Set(ByVal Value As String)
            mInterBusData(7) = Value
        End Set
    End Property

    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property Slavering() As String
        Get
            Return mInterBusData(8)
        End Get
        Set(ByVal Value As String)
            mInterBusData(8) = Value
        End Set
    End Property

    ''' <summary>
    ''' Slot 9 is keyed by "MASTER_TO_SLAVE_OK =", with a space before "=", so only a line with that
    ''' exact spacing fills it.
    ''' </summary>
    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property Lokalmaster_OK() As String
        Get
            Return mInterBusData(9)
        End Get
        Set(ByVal Value As String)
            mInterBusData(9) = Value
        End Set
    End Property

    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property IB_Log_File() As String
        Get
            Return mInterBusData(10)
        End Get
        Set(ByVal Value As String)
            mInterBusData(10) = Value
        End Set
    End Property

    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property Swap_MA_Bytes() As String
        Get
            Return mInterBusData(11)
        End Get
        Set(ByVal Value As String)
            mInterBusData(11) = Value
        End Set
    End Property

    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property Swap_SL_Bytes() As String
        Get
            Return mInterBusData(12)
        End Get
        Set(ByVal Value As String)
            mInterBusData(12) = Value
        End Set
    End Property

    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property Continue_With_Warning() As String
        Get
            Return mInterBusData(13)
        End Get
        Set(ByVal Value As String)
            mInterBusData(13) = Value
        End Set
    End Property

    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property Passive_Update() As String
        Get
            Return mInterBusData(14)
        End Get
        Set(ByVal Value As String)
            mInterBusData(14) = Value
        End Set
    End Property

    <CategoryAttribute("Konfiguration"), ReadOnlyAttribute(False)> Property BOF_Error_Output() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' The CMD-Konfiguration properties use slots 16 to 22; slot 15 belongs to BOF_Error_Output.
    ''' </summary>
    <CategoryAttribute("CMD-Konfiguration"), ReadOnlyAttribute(False)> Property CMD_File() As String
        Get
            Return mInterBusData(16)
        End Get
        Set(ByVal Value As String)
            mInterBusData(16) = Value
        End Set
    End Property

    <CategoryAttribute("CMD-Konfiguration"), ReadOnlyAttribute(False)> Property Baudrate() As String
        Get
            Return mInterBusData(17)
        End Get
        Set(ByVal Value As String)
            mInterBusData(17) = Value
        End Set
    End Property

    <CategoryAttribute("CMD-Konfiguration"), ReadOnlyAttribute(False)> Property Externstart() As String
        Get
            Return mInterBusData(18)
        End Get
        Set(ByVal Value As String)
            mInterBusData(18) = Value
        End Set
    End Property

    <CategoryAttribute("CMD-Konfiguration"), ReadOnlyAttribute(False)> Property Status() As String
        Get
            Return mInterBusData(19)
        End Get
        Set(ByVal Value As String)
            mInterBusData(19) = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the "PARAMETER1=" key.
    ''' </summary>
    <CategoryAttribute("CMD-Konfiguration"), ReadOnlyAttribute(False)> Property Parameter() As String
        Get
            Return mInterBusData(20)
        End Get
        Set(ByVal Value As String)
            mInterBusData(20) = Value
        End Set
    End Property

    <CategoryAttribute("CMD-Konfiguration"), ReadOnlyAttribute(False)> Property Auto_Restart() As String
        Get
            Return mInterBusData(21)
        End Get
        Set(ByVal Value As String)
            mInterBusData(21) = Value
        End Set
    End Property

    ''' <summary>
    ''' Slot 22 is the last index of the 23-slot array.
    ''' </summary>
    <CategoryAttribute("CMD-Konfiguration"), ReadOnlyAttribute(False)> Property Reset() As String
        Get
            Return mInterBusData(22)
        End Get
        Set(ByVal Value As String)
            mInterBusData(22) = Value
        End Set
    End Property

End Class
