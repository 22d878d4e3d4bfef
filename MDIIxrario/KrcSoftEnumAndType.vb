''' <summary>
''' Shared enumerations, value structures and one interface used across the program. The enums
''' classify I/O kinds, file kinds, calculation modes, move types, form events and switching-point
''' permissions. The structures group Boolean flags, strings for load and position data, and
''' calculation records. Each calculation record pairs a Double value with an Integer mode, and each
''' dialog record holds one such pair per coordinate or axis.
''' </summary>
Public Enum IoTypes
    digitOut
    digitIn
    digitM
    digitF
    timerFlag
    anai
    anat
    anain
    anaout
    procp
    binin
    binout
    makro
    up
    numreg
    posreg
    ''' <summary>
    ''' none is the last member, with value 16, so a zero or default IoTypes value reads as
    ''' digitOut, not none.
    ''' </summary>
    none
End Enum

Public Enum FileTypes
    ''' <summary>
    ''' Here none is the first member and so equals zero, so an unset FileTypes value reads as none.
    ''' </summary>
    none
    noteditable
    fileTypeElse
    fileTypeFolge
    fileTypeMov
    fileTypeUp
    fileTypeVkrcMakro
    fileTypeCommon
    fileTypeKrc
    fileTypeFolgeKrc
    fileTypeFProg
    fileTypeSchritt
    fileTypeTrigger
    fileTypeMakroSps
    fileTypeAbb
    fileTypekfd
End Enum

Public Structure SpsFlags
    ''' <summary>
    ''' Kept as Integer rather than schaltpktTypes, so any integer fits and a value outside 0 to 2
    ''' is not rejected.
    ''' </summary>
    Dim mSchaltpktErlaubt As Integer
    Dim mHasNotVeEnabled As Boolean
    Dim mHasOnl As Boolean
    Dim mHasSpsTrig As Boolean
    Dim mHasMakro As Boolean
    Dim mHasRepeatMakro As Boolean
    Dim mHasVerriegelungEin As Boolean
    Dim mHasWarteOnl As Boolean
    Dim mHasFbOnl As Boolean
    Dim mHasUsr As Boolean
    Dim mHasPendeln As Boolean
    Dim mHasBs As Boolean
    Dim mHasAnaDelay As Boolean
    Dim mHasF As Boolean
    Dim mHasP As Boolean
    Dim mHasU As Boolean
    Dim mVeFlag As Boolean
    Dim mHasServozange As Boolean
    Dim mHasIbgn As Boolean
    Dim mIsHP As Boolean
    Dim mIsZP As Boolean
End Structure

Public Structure payloaddata
    Dim mPBez As String
    Dim mPGew As String
    Dim mP_X As String
    Dim mP_Y As String
    Dim mP_Z As String
    Dim mPIX As String
    Dim mPIY As String
    Dim mPIZ As String
End Structure

Public Structure E6Pos
    ''' <summary>
    ''' Every coordinate is held as a String, so a fresh E6Pos has all fields Nothing until each is
    ''' filled.
    ''' </summary>
    Dim _Base As String
    Dim _Wzg As String
    Dim _X As String
    Dim _Y As String
    Dim _Z As String
    Dim _A As String
    Dim _B As String
    Dim _C As String
    Dim _S As String
    Dim _T As String
    Dim _E1 As String
    Dim _E2 As String
    Dim _E3 As String
    Dim _E4 As String
    Dim _E5 As String
    Dim _E6 As String
End Structure

Public Structure Calrec
    Dim value As Double
    Dim mode As Integer
End Structure

''' <summary>
''' Same layout as Calrec but a distinct type, so values must be copied field by field between the
''' two.
''' </summary>
Public Structure CalrecF
    Dim value As Double
    Dim mode As Integer

End Structure

Public Structure CalDlgRecF
    Dim xdat As CalrecF
    Dim ydat As CalrecF
    Dim zdat As CalrecF
    Dim wdat As CalrecF
    Dim pdat As CalrecF
    Dim rdat As CalrecF
    Dim g1E1 As CalrecF
    Dim g1E2 As CalrecF
    Dim g1E3 As CalrecF
    Dim g2dat As CalrecF
    Dim g3dat As CalrecF
    Dim g4dat As CalrecF
    Dim g5dat As CalrecF
End Structure

Public Structure CalDlgRec
    Dim xdat As Calrec
    Dim ydat As Calrec
    Dim zdat As Calrec
    Dim adat As Calrec
    Dim bdat As Calrec
    Dim cdat As Calrec
    Dim sdat As Calrec
    Dim tdat As Calrec
    Dim e1dat As Calrec
    Dim e2dat As Calrec
    Dim e3dat As Calrec
    Dim e4dat As Calrec
    Dim e5dat As Calrec
    Dim e6dat As Calrec
End Structure

Public Interface ITextBoxInterface
    Sub replaceAll(ByVal aRegExpression As String, ByVal replacetext As String)
End Interface

''' <summary>
''' How CalDlg changes a coordinate: the dialog's list position of a mode is its value.
''' </summary>
Public Enum CalMode
    ''' <summary>
    ''' Values run 0 to 3 in this order and match CalcMode member for member.
    ''' </summary>
    cmNone
    cmAbs
    cmPlus
    cmNeg
End Enum

''' <summary>
''' CalMode under the names Kuka.vb uses.
''' </summary>
Public Enum CalcMode
    ''' <summary>
    ''' none=0, set=1, add=2, switchsign=3, so an integer cast maps each member onto the CalMode
    ''' member at the same position.
    ''' </summary>
    none
    [set]
    add
    switchsign
End Enum

''' <summary>
''' Move types as MovUnit.movTypes numbers them.
''' </summary>
Public Enum MTEnum
    ''' <summary>
    ''' Each value is a distinct power of two, so several move types fit in one integer as bits,
    ''' e.g. Ptp plus Lin gives 3.
    ''' </summary>
    MTPtp = 1
    MTLin = 2
    MTCirc = 4
    MTKlin = 16
    MTKcirc = 32
    MTBckLin = 64
End Enum

Public Enum EnumEvents
    ''' <summary>
    ''' The members after this one count up from 1, so treeElementAdded=2, formClosed=3,
    ''' mainGotFocus=4 and mainLostFocus=5.
    ''' </summary>
    formInitialized = 1
    treeElementAdded
    formClosed
    mainGotFocus
    mainLostFocus
End Enum

''' <summary>
''' SpsFlags.mSchaltpktErlaubt: whether a switching point may follow the move.
''' </summary>
Public Enum schaltpktTypes
    keine
    moeglich
    erlaubt
End Enum
