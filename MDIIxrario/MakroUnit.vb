''' <summary>
''' Edits the list of source units held by a wrapped SrcUnit, treating it as a macro. It can trim
''' the list, look up units by position, set or insert a comment line, and insert new fold entries
''' built from fixed template lines. A private SpsUnit, created without source, is used only to
''' classify start lines and to name SPS types. mAnfangSpsIndex is the state shared between the
''' comment logic and insertion: setComment raises it when it adds a comment unit, and insertSpsUnit
''' adds it to every insertion position. As a result, insertions made after an added comment land
''' one slot further down.
''' </summary>
Public Class MakroUnit
    Public mSrcUnit As SrcUnit
    Public mSpsUnit As SpsUnit
    Public mMainForm As MainFormExt
    ''' <summary>
    ''' Offset added to caller indices in insertSpsUnit; it starts at 0 and is raised by one each
    ''' time setComment inserts a new comment unit.
    ''' </summary>
    Public mAnfangSpsIndex As Integer = 0
    Public mArchivType As Globals.ArchivTypes
    Enum MakroRowTypes
        rowTypeSps
        rowTypeAnfang
    End Enum
    Public Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aKrcType As Globals.ArchivTypes)
        ' The helper SpsUnit gets no source of its own; this class uses it to classify lines
        ' through getSpsTypeM and to look up type names for messages.
        mSpsUnit = New SpsUnit(Nothing, aMainForm, aKrcType)
        mArchivType = aKrcType
        mMainForm = aMainForm
        mSrcUnit = aSrcUnit
    End Sub

    Public Function clearSps() As Boolean
        ' Builds a new list holding the units up to and including the first whose start line
        ' classifies as type 35, then appends the current last unit; the result replaces
        ' mSrcUnit.mSrcUnits.
        Dim SrcUnits As New List(Of SrcUnitBase)
        For Each lUnit As SrcUnit In mSrcUnit.mSrcUnits
            SrcUnits.Add(lUnit)
            If mSpsUnit.getSpsTypeM(lUnit.mStartLine) = 35 Then
                Exit For
            End If
        Next
        ' The last unit of the old list is added after the cut so the tail of the macro stays in
        ' place.
        SrcUnits.Add(mSrcUnit.mSrcUnits.Item(mSrcUnit.mSrcUnits.Count - 1))
        mSrcUnit.mSrcUnits = SrcUnits
    End Function

    Public Function getSpsSrcUnitAt(ByVal spsIndex As Integer) As SrcUnit
        ' The index is used as given, without the mAnfangSpsIndex offset that insertSpsUnit
        ' applies; positions at or past the count return Nothing rather than throwing.
        If spsIndex < mSrcUnit.mSrcUnits.Count Then
            getSpsSrcUnitAt = CType(mSrcUnit.mSrcUnits.Item(spsIndex), SrcUnit)
        Else
            getSpsSrcUnitAt = Nothing
        End If
    End Function

    '------------------------------------------------------------------------------------------
    Public Function setComment(ByVal aComment As String) As Boolean
        ' The argument must carry the prefix with its trailing space, while the search below only
        ' checks the trimmed start line for the prefix without the space.
        If aComment.StartsWith("&COMMENT ") = False Then
            Throw New Exception("'&&COMMENT ' erwartet")
        End If
        Dim lFound As Boolean = False
        ' Only the first matching unit is replaced; any later comment units stay as they are.
        For Each Src As SrcUnit In mSrcUnit.mSrcUnits
            If Src.mStartLine.Trim.StartsWith("&COMMENT") Then
                Src.mStartLine = aComment
                lFound = True
                Exit For
            End If
        Next
        If lFound = False Then
            Dim SrcUnit1 As SrcUnit = New SrcUnit(aComment)
            ' A new comment unit goes in at position 2, so the list needs at least two units; the
            ' offset is raised so later inserts keep their relative place behind it.
            mSrcUnit.mSrcUnits.Insert(2, SrcUnit1)
            mAnfangSpsIndex += 1
        End If
        Return True
    End Function
    '------------------------------------------------------------------------------------------
    Public Function insertSpsUnit(ByVal spsType As SpsUnit.SpsTypes, ByVal spsIndex As Integer) As SrcUnit
        Dim lSpsSrcUnit As SrcUnit = Nothing
        ' Each case builds a template fold line with placeholder operands for the chosen type; the
        ' end line is set after the Select, once a unit exists.
        Select Case spsType
            Case SpsUnit.SpsTypes.OutType
                lSpsSrcUnit = New SrcUnit("   ;FOLD A100 = EIN ;%{E}%MKUKATPVW %CVW_SPS %VBOASG %P 2:A100 = EIN,3:BOASG")
            Case SpsUnit.SpsTypes.flagType
                lSpsSrcUnit = New SrcUnit("   ;FOLD F1 = EIN ;%{E}%MKUKATPVW %CVW_SPS %VBOASG %P 2:F1 = EIN,3:BOASG")
            Case SpsUnit.SpsTypes.warteBisType
                lSpsSrcUnit = New SrcUnit("   ;FOLD WARTE BIS E100 ;%{E}%MKUKATPVW %CVW_SPS %VWBOASG %P 2:WARTE BIS E100,3:WBOASG")
            Case SpsUnit.SpsTypes.timerType
                lSpsSrcUnit = New SrcUnit("   ;FOLD t1 ( E1 ) = ana1[1/10Sek] ;%{E}%MKUKATPVW %CVW_SPS %VTASG %P 2:t1 ( E1 ) = ana1[1/10Sek],3:TASG")
            Case SpsUnit.SpsTypes.binType
                lSpsSrcUnit = New SrcUnit("   ;FOLD bin1 ( M1 ) = anain1 ;%{E}%MKUKATPVW %CVW_SPS %VARIASG %P 2:bin1 ( M1 ) = anain1,3:ARIASG")
            Case SpsUnit.SpsTypes.gotoType
                lSpsSrcUnit = New SrcUnit("   ;FOLD GOTO Label 1 = EIN ;%{E}%MKUKATPVW,%CCONTROL,%VJUMP,%P 1:GOTO Label, 2:1, 3:=, 4:1, 5:1")
            Case SpsUnit.SpsTypes.repeatMakroType
                lSpsSrcUnit = New SrcUnit("   ;FOLD REPEAT MAKRO1 N= bin1 STOP= EIN ;%{E}%MKUKATPVW %CVW_SPS %VCYCUP %P 2:REPEAT MAKRO1 N= bin1 STOP= EIN,3:CYCUP")
            Case SpsUnit.SpsTypes.commentType
                lSpsSrcUnit = New SrcUnit("   ;FOLD --  Kommentar -- ;%{E}%MKUKATPVW %CVW_COM %VCOMMENT %P 2:--  Kommentar --,3:VW_COMMENT")
            Case SpsUnit.SpsTypes.makroType
                lSpsSrcUnit = New SrcUnit("   ;FOLD SPSMAKRO1 = EIN ;%{E}%MKUKATPVW %CVW_SPS %VMAKRO %P 2:SPSMAKRO1 = EIN,3:MAKRO")
            Case SpsUnit.SpsTypes.labelType
                lSpsSrcUnit = New SrcUnit("   ;FOLD Label 1 ;%{E}%MKUKATPVW,%CCONTROL,%VLABEL,%P 1:Label, 2:1")
            Case SpsUnit.SpsTypes.tStopType
                lSpsSrcUnit = New SrcUnit("   ;FOLD t1 ( A1 ) = STOP ;%{E}%MKUKATPVW %CVW_SPS %VTSTOP %P 2:t1 ( A1 ) = STOP,3:TSTOP")
            Case SpsUnit.SpsTypes.merkerType
                lSpsSrcUnit = New SrcUnit("   ;FOLD M1 = EIN ;%{E}%MKUKATPVW %CVW_SPS %VBOASG %P 2:M1 = EIN,3:BOASG")
            Case SpsUnit.SpsTypes.counterType
                lSpsSrcUnit = New SrcUnit("   ;FOLD i1 ( EIN ) = 1 ;%{E}%MKUKATPVW %CVW_SPS %VARIASG %P 2:i1 ( EIN ) = 1,3:ARIASG")
            Case SpsUnit.SpsTypes.zangeType
                lSpsSrcUnit = New SrcUnit("   ;FOLD ZANGE1 AUF = EIN ;%{E}%MKUKATPVW %CVW_SPS %VZASG %P 2:ZANGE1 AUF = EIN,3:ZASG")
            Case SpsUnit.SpsTypes.posFlagType
                lSpsSrcUnit = New SrcUnit("   ;FOLD F1 = AXIS_1 > bin20 [o];%{E}%MKUKATPVW %CVW_SPS %VPOSCMP %P 2:F1 = AXIS_1 > bin20 [o],3: POSCMP")
            Case SpsUnit.SpsTypes.vergleichType
                lSpsSrcUnit = New SrcUnit("   ;FOLD F1 = 1 > 3 ;%{E}%MKUKATPVW %CVW_SPS %VBOCMP %P 2:F1 = 1 > 3,3:BOCMP")
            Case SpsUnit.SpsTypes.pulsType
                lSpsSrcUnit = New SrcUnit("   ;FOLD Puls A1 = Pegel: EIN Zeit:1 [1/10Sek] ;%{E}%MKUKATPVW %CVW_SPS %VPULS %P 2:Puls A1 = Pegel: EIN Zeit:1 [1/10Sek],3:PULS")
            Case SpsUnit.SpsTypes.warteZeitType
                lSpsSrcUnit = New SrcUnit("   ;FOLD WARTE ( EIN ) ZEIT 1 [1/10Sek] ;%{E}%MKUKATPVW %CVW_SPS %VWTASG %P 2:WARTE ( EIN ) ZEIT 1 [1/10Sek],3:WTASG")
            Case SpsUnit.SpsTypes.verriegelungeinType
                lSpsSrcUnit = New SrcUnit("   ;FOLD VERR. 1 : ROB : EIN Warte bis E1 dann A1= AUS Prio: 1 ;%{E}%MKUKATPVW %CVW_SPS %VVERR %P 2:VERR. 1 : ROB : EIN Warte bis E1 dann A1= AUS Prio: 1,3:VERR")
            Case SpsUnit.SpsTypes.anaKonstType
                lSpsSrcUnit = New SrcUnit("   ;FOLD ana1 ( EIN ) = KONST: 1[mV] ;%{E}%MKUKATPVW %CVW_SPS %VANAKONST %P 2:ana1 ( EIN ) = KONST: 1[mV],3:ANAKONST")
            Case SpsUnit.SpsTypes.anaVpropType
                lSpsSrcUnit = New SrcUnit("   ;FOLD ana1 ( EIN ) = VPROP: 1 [mm/Sek] OFFS: 0[mV] ;%{E}%MKUKATPVW %CVW_SPS %VANAVPROP %P 2:ana1 ( EIN ) = VPROP: 1 [mm/Sek] OFFS: 0[mV],3:ANAVPROP")
            Case SpsUnit.SpsTypes.anaKstpType
                lSpsSrcUnit = New SrcUnit("   ;FOLD ana1 ( EIN ) = KST+P: 1 [mV] PENDEL: 1[mV] ;%{E}%MKUKATPVW %CVW_SPS %VANAKST_P %P 2:ana1 ( EIN ) = KST+P: 1 [mV] PENDEL: 1[mV],3:ANAKST_P")
            Case SpsUnit.SpsTypes.iBusAlternativ
                lSpsSrcUnit = New SrcUnit("   ;FOLD IBG 1 . 1 EIN ;%{E}%MKUKATPVW %CVW_SPS %VIBG  %P 2:IBG 1 . 1 EIN,3:IBG")
            Case SpsUnit.SpsTypes.verriegelungausType
                lSpsSrcUnit = New SrcUnit("   ;FOLD VERR. 1 : ROB : AUS ;%{E}%MKUKATPVW %CVW_SPS %VVERR %P 2:VERR. 1 : ROB : AUS,3:VERR")
            Case SpsUnit.SpsTypes.makroanfang
                ' No unit is created and the list is left unchanged.
                Return Nothing
            Case SpsUnit.SpsTypes.servozange
                lSpsSrcUnit = New SrcUnit("   ;FOLD SERVOZANGE PRG. bin1 = 1 ;%{E}%MKUKATPVW %CVW_SPS %VSERVOGUN %P 2:SERVOZANGE PRG. bin1 = 1,3:SERVOGUN")
            Case SpsUnit.SpsTypes.users
                ' For archive types at or above &H100 the user-S macro is not offered and Nothing
                ' is returned.
                If mArchivType >= &H100 Then Return Nothing
                ' The default line comes from the user-S ini setting; if that setting is not a
                ' UserIniFile, for example because it has not been loaded, an exception is raised
                ' instead.
                If TypeOf (mMainForm.mIoSettings.mMakroUserSIniFile8) Is UserIniFile Then
                    lSpsSrcUnit = New SrcUnit(mMainForm.mIoSettings.mMakroUserSIniFile8.getDefaultMakroUserRS)
                Else
                    Throw New Exception("VW_USR_S_Makro.ini Datei wurde noch nicht gewählt")
                End If
            Case SpsUnit.SpsTypes.userr
                ' The archive-type threshold &H100 picks between the two user-R ini settings; the
                ' chosen one must be a UserIniFile, or an exception is raised.
                If mArchivType >= &H100 Then
                    If TypeOf (mMainForm.mIoSettings.mMakroUserRIniFile83) Is UserIniFile Then
                        lSpsSrcUnit = New SrcUnit(mMainForm.mIoSettings.mMakroUserRIniFile83.getDefaultMakroUserRS)
                    Else
                        Throw New Exception("VW_USR_R_Makro.ini Datei 8.3 wurde noch nicht gewählt")
                    End If
                Else
                    If TypeOf (mMainForm.mIoSettings.mMakroUserRIniFile8) Is UserIniFile Then
                        lSpsSrcUnit = New SrcUnit(mMainForm.mIoSettings.mMakroUserRIniFile8.getDefaultMakroUserRS)
                    Else
                        Throw New Exception("VW_USR_R_Makro.ini Datei 8.2 wurde noch nicht gewählt")
                    End If
                End If
            Case SpsUnit.SpsTypes.warteZeit3Type
                lSpsSrcUnit = New SrcUnit("   ;FOLD WARTE ZEIT 1[1/10Sek] ;%{E}%MKUKATPVW %CVW_SPS %VWTASG %P 2:WARTE ZEIT 3[1/10Sek] ,3:WTASG")
            Case SpsUnit.SpsTypes.expertfold
                lSpsSrcUnit = New SrcUnit("   ;FOLD New Expertfold ;%{PSE}%MKUKATPVW,%CUSER,%VEXPERT")
            Case SpsUnit.SpsTypes.endfold
                Return Nothing
            Case Else
                ' Any other type shows a message with the type's name from mSpsTypes, except
                ' leerType, which returns Nothing silently.
                If spsType <> SpsUnit.SpsTypes.leerType Then
                    MsgBox(MyLocals.MUSpsInvalid & ": " & mSpsUnit.mSpsTypes(spsType))
                End If
                Return Nothing
        End Select
        If lSpsSrcUnit Is lSpsSrcUnit Then lSpsSrcUnit.mEndLine = "   ;ENDFOLD"
        ' Example: with mAnfangSpsIndex 0, spsIndex 0 inserts at position 1; after setComment has
        ' added a comment and the offset is 1, the same call inserts at position 2.
        mSrcUnit.mSrcUnits.Insert(spsIndex + Me.mAnfangSpsIndex + 1, lSpsSrcUnit)
        ' The created unit is returned so callers can edit it further; Nothing means nothing was
        ' inserted.
        Return lSpsSrcUnit
    End Function

End Class
