' Supplies default content for the program-control rows of SpsUnit, keyed by the SpsTypes enum.
' getDefaultSpsSrcUnit builds a new SrcUnit from a fixed fold header line, stamps its mSpsType and
' gives it an ENDFOLD closing line. getSpsText returns only the display text for a row and may
' warn the user through message boxes. Both return Nothing for types they do not handle, so
' callers must test the result. SpsTypes also carries alias members that share numeric values with
' earlier members, and Actions reuses SpsTypes values so that one can be compared with the other.
Partial Public Class SpsUnit



    ''' <summary>Gibt die Defaultwerte eines bestimmten SPS-Units zurück</summary>
    Public Function getDefaultSpsSrcUnit(ByVal spsType As SpsTypes) As SrcUnit

        ' Stays Nothing for any type without a case below, for example posFlagType, makroanfang or
        ' expertfold, and the method then returns Nothing.
        Dim tmp As SrcUnit = Nothing

        ' Each case passes one whole fold header line to the SrcUnit constructor. The row text
        ' after ';FOLD' (without a leading number such as '4:') is repeated after '%P 2:', and the
        ' word after '%V' is repeated after '3:'. Editing one copy without the other makes the two
        ' disagree.
        Select Case spsType
            Case SpsUnit.SpsTypes.OutType
                ' mSpsType is set explicitly after construction, so the unit carries the requested
                ' type regardless of anything the constructor sets.
                tmp = New SrcUnit("      ;FOLD 4: A1 = EIN ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:A1 = EIN,3:BOASG")
                tmp.mSpsType = SpsUnit.SpsTypes.OutType
            Case SpsUnit.SpsTypes.flagType
                ' flagType shares the BOASG token with OutType and merkerType, so only the row
                ' text and mSpsType tell these units apart.
                tmp = New SrcUnit("      ;FOLD 4: F1 = EIN ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:F1 = EIN,3:BOASG")
                tmp.mSpsType = SpsUnit.SpsTypes.flagType
            Case SpsUnit.SpsTypes.fbSpsType
                tmp = New SrcUnit("      ;FOLD 4: FB PSPS = EIN ;%{SE}%MKUKATPVW %CVW_SPS %VFBPSPS %P 2:FB PSPS = EIN,3:FBPSPS")
                tmp.mSpsType = SpsUnit.SpsTypes.fbSpsType
            Case SpsUnit.SpsTypes.warteBisType
                ' warteBisType and warteOnlType both use the WBOASG token and differ only in their
                ' text.
                tmp = New SrcUnit("      ;FOLD 4: WARTE BIS E100 ;%{SE}%MKUKATPVW %CVW_SPS %VWBOASG %P 2:WARTE BIS E100,3:WBOASG")
                tmp.mSpsType = SpsUnit.SpsTypes.warteBisType
            Case SpsUnit.SpsTypes.timerType
                tmp = New SrcUnit("      ;FOLD 4: t1 ( E1 ) = ana1[1/10Sek] ;%{SE}%MKUKATPVW %CVW_SPS %VTASG %P 2:t1 ( E1 ) = ana1[1/10Sek],3:TASG")
                tmp.mSpsType = SpsUnit.SpsTypes.timerType
            Case SpsUnit.SpsTypes.repeatUpType
                ' repeatUpType and repeatMakroType both use the CYCUP token (UP1 versus MAKRO1 in
                ' the text), so mSpsType is what separates them.
                tmp = New SrcUnit("      ;FOLD REPEAT UP1 N= 999 STOP= EIN ;%{SE}%MKUKATPVW %CVW_SPS %VCYCUP %P 2:REPEAT UP1 N= 999 STOP= EIN,3:CYCUP")
                tmp.mSpsType = SpsUnit.SpsTypes.repeatUpType
            Case SpsUnit.SpsTypes.upType
                tmp = New SrcUnit("      ;FOLD UP1 = E1 ;%{SE}%MKUKATPVW %CVW_SPS %VUP %P 2:UP1 = E1,3:UP")
                tmp.mSpsType = SpsUnit.SpsTypes.upType
            Case SpsUnit.SpsTypes.binType
                tmp = New SrcUnit("      ;FOLD 4: bin1 ( M1 ) = anain1 ;%{SE}%MKUKATPVW %CVW_SPS %VARIASG %P 2:bin1 ( M1 ) = anain1,3:ARIASG")
                tmp.mSpsType = SpsUnit.SpsTypes.binType
            Case SpsUnit.SpsTypes.gotoType
                tmp = New SrcUnit("      ;FOLD 4: GOTO SPSLabel 1 = EIN ;%{SE}%MKUKATPVW %CCONTROL %VJUMP %P 2:GOTO SPSLabel 1 = EIN,3:JUMP")
                tmp.mSpsType = SpsUnit.SpsTypes.gotoType
            Case SpsUnit.SpsTypes.repeatMakroType
                tmp = New SrcUnit("      ;FOLD 4: REPEAT MAKRO1 N= 999 STOP= EIN ;%{SE}%MKUKATPVW %CVW_SPS %VCYCUP %P 2:REPEAT MAKRO1 N= 999 STOP= EIN,3:CYCUP")
                tmp.mSpsType = SpsUnit.SpsTypes.repeatMakroType
            Case SpsUnit.SpsTypes.commentType
                tmp = New SrcUnit("      ;FOLD 4: --  Kommentar -- ;%{SE}%MKUKATPVW %CVW_COM %VCOMMENT %P 2:--  Kommentar --,3:VW_COMMENT")
                tmp.mSpsType = SpsUnit.SpsTypes.commentType
            Case SpsUnit.SpsTypes.makroType
                tmp = New SrcUnit("      ;FOLD 4: SPSMAKRO1 = EIN ;%{SE}%MKUKATPVW %CVW_SPS %VMAKRO %P 2:SPSMAKRO1 = EIN,3:MAKRO")
                tmp.mSpsType = SpsUnit.SpsTypes.makroType
            Case SpsUnit.SpsTypes.userType
                tmp = New SrcUnit("      ;FOLD 4: USER_Teil_1.UGR1 P1= 1 P2= 1 P3= 1 P4= 1 P5= 1 P6= 1 P7=EIN P8=101 ;%{SE}%MKUKATPVW %CVW_SPS %VUSER %P 2:USER_Teil_1.UGR1 P1= 1 P2= 1 P3= 1 P4= 1 P5= 1 P6= 1 P7=EIN P8=101,3:USER")
                tmp.mSpsType = SpsUnit.SpsTypes.userType
            Case SpsUnit.SpsTypes.labelType
                tmp = New SrcUnit("      ;FOLD 4: SPSLabel 1 ;%{SE}%MKUKATPVW %CCONTROL %VLABEL %P 2:SPSLabel 1,3:LABEL")
                tmp.mSpsType = SpsUnit.SpsTypes.labelType
            Case SpsUnit.SpsTypes.tStopType
                tmp = New SrcUnit("      ;FOLD 3: t1 ( A1 ) = STOP ;%{SE}%MKUKATPVW %CVW_SPS %VTSTOP %P 2:t1 ( A1 ) = STOP,3:TSTOP")
                tmp.mSpsType = SpsUnit.SpsTypes.tStopType
            Case SpsUnit.SpsTypes.leerType
                ' The empty row has only the '1:' prefix and no %C, %V or %P part.
                tmp = New SrcUnit("      ;FOLD 1: ;%{SE}%MKUKATPVW")
                tmp.mSpsType = SpsUnit.SpsTypes.leerType
            Case SpsUnit.SpsTypes.merkerType
                ' Same token as OutType and flagType; only the text ('M1') and the stored type
                ' differ.
                tmp = New SrcUnit("      ;FOLD 4: M1 = EIN ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:M1 = EIN,3:BOASG")
                tmp.mSpsType = SpsUnit.SpsTypes.merkerType
            Case SpsUnit.SpsTypes.counterType
                tmp = New SrcUnit("      ;FOLD 1: i1 ( EIN ) = 1 ;%{SE}%MKUKATPVW %CVW_SPS %VARIASG %P 2:i1 ( EIN ) = 1,3:ARIASG")
                tmp.mSpsType = SpsUnit.SpsTypes.counterType
            Case SpsUnit.SpsTypes.zangeType
                tmp = New SrcUnit("      ;FOLD 2: ZANGE1 AUF = EIN ;%{SE}%MKUKATPVW %CVW_SPS %VZASG %P 2:ZANGE1 AUF = EIN,3:ZASG")
                tmp.mSpsType = SpsUnit.SpsTypes.zangeType
            Case SpsUnit.SpsTypes.vergleichType
                tmp = New SrcUnit("      ;FOLD 3: F1 = 1 > 2 ;%{SE}%MKUKATPVW %CVW_SPS %VBOCMP %P 2:F1 = 1 > 2,3:BOCMP")
                tmp.mSpsType = SpsUnit.SpsTypes.vergleichType
            Case SpsUnit.SpsTypes.pulsType
                tmp = New SrcUnit("      ;FOLD 4: Puls A1 = Pegel: EIN Zeit:1 [1/10Sek] ;%{SE}%MKUKATPVW %CVW_SPS %VPULS %P 2:Puls A1 = Pegel: EIN Zeit:1 [1/10Sek],3:PULS")
                tmp.mSpsType = SpsUnit.SpsTypes.pulsType
            Case SpsUnit.SpsTypes.fbOnlType
                tmp = New SrcUnit("      ;FOLD FB ONL = EIN ;%{SE}%MKUKATPVW %CVW_SPS %VFB %P 2:FB ONL = EIN,3:FB")
                tmp.mSpsType = SpsUnit.SpsTypes.fbOnlType
            Case SpsUnit.SpsTypes.warteOnlType
                tmp = New SrcUnit("      ;FOLD WARTE ONL EIN ;%{SE}%MKUKATPVW %CVW_SPS %VWBOASG %P 2:WARTE ONL EIN,3:WBOASG")
                tmp.mSpsType = SpsUnit.SpsTypes.warteOnlType
            Case SpsUnit.SpsTypes.warteZeitType
                tmp = New SrcUnit("      ;FOLD 1: WARTE ( EIN ) ZEIT 1 [1/10Sek] ;%{SE}%MKUKATPVW %CVW_SPS %VWTASG %P 2:WARTE ( EIN ) ZEIT 1 [1/10Sek],3:WTASG")
                tmp.mSpsType = SpsUnit.SpsTypes.warteZeitType
            Case SpsUnit.SpsTypes.verriegelungeinType
                ' Switching an interlock on and off (verriegelungausType) share the VERR token;
                ' the 'on' form adds the wait condition, output and priority to the text.
                tmp = New SrcUnit("      ;FOLD VERR. 1 : ROB : EIN Warte bis E1 dann A1= AUS Prio: 1 ;%{SE}%MKUKATPVW %CVW_SPS %VVERR %P 2:VERR. 1 : ROB : EIN Warte bis E1 dann A1= AUS Prio: 1,3:VERR")
                tmp.mSpsType = SpsUnit.SpsTypes.verriegelungeinType
            Case SpsUnit.SpsTypes.anaKonstType
                tmp = New SrcUnit("      ;FOLD 6: ana1 ( EIN ) = KONST: 1[mV] ;%{SE}%MKUKATPVW %CVW_SPS %VANAKONST %P 2:ana1 ( EIN ) = KONST: 1[mV],3:ANAKONST")
                tmp.mSpsType = SpsUnit.SpsTypes.anaKonstType
            Case SpsUnit.SpsTypes.anaVpropDelayType
                ' anaVpropDelayType and anaVpropType share the ANAVPROP token; only the delay form
                ' has the DELAY part, here -300 ms.
                tmp = New SrcUnit("      ;FOLD ana2 ( EIN ) = VPROP: 400 [mm/Sek] OFFS: 0 [mV] DELAY:-300[ms] ;%{SE}%MKUKATPVW %CVW_SPS %VANAVPROP %P 2:ana2 ( EIN ) = VPROP: 400 [mm/Sek] OFFS: 0 [mV] DELAY:-300[ms],3:ANAVPROP")
                tmp.mSpsType = SpsUnit.SpsTypes.anaVpropDelayType
            Case SpsUnit.SpsTypes.anaVpropType
                tmp = New SrcUnit("      ;FOLD 7: ana1 ( EIN ) = VPROP: 1 [mm/Sek] OFFS: 0[mV] ;%{SE}%MKUKATPVW %CVW_SPS %VANAVPROP %P 2:ana1 ( EIN ) = VPROP: 1 [mm/Sek] OFFS: 0[mV],3:ANAVPROP")
                tmp.mSpsType = SpsUnit.SpsTypes.anaVpropType
            Case SpsUnit.SpsTypes.anaKstpType
                tmp = New SrcUnit("      ;FOLD 8: ana1 ( EIN ) = KST+P: 1 [mV] PENDEL: 1[mV] ;%{SE}%MKUKATPVW %CVW_SPS %VANAKST_P %P 2:ana1 ( EIN ) = KST+P: 1 [mV] PENDEL: 1[mV],3:ANAKST_P")
                tmp.mSpsType = SpsUnit.SpsTypes.anaKstpType
            Case SpsUnit.SpsTypes.pendelnType
                tmp = New SrcUnit("      ;FOLD Pendeln EIN Figur: 1 Amplitude: 1 [mm] Periode: 1 [mm] Ebene: 0[o] ;%{SE}%MKUKATPVW %CVW_SPS %VWEAV %P 2:Pendeln EIN Figur: 1 Amplitude: 1 [mm] Periode: 1 [mm] Ebene: 0[o],3:WEAV")
                tmp.mSpsType = SpsUnit.SpsTypes.pendelnType
            Case SpsUnit.SpsTypes.bsType
                tmp = New SrcUnit("      ;FOLD BS A1 ( EIN ) = EIN Schaltpkt: 0 [mm]: 0[ms] ;%{SE}%MKUKATPVW %CVW_SPS %VBSBO %P 2:BS A1 ( EIN ) = EIN Schaltpkt: 0 [mm]: 0[ms],3:BSBO")
                tmp.mSpsType = SpsUnit.SpsTypes.bsType
            Case SpsUnit.SpsTypes.bsanaType
                tmp = New SrcUnit("      ;FOLD BS ana_vprop1 ( S1 ) = ana3 Schaltpkt: 0 [mm]: 0[ms] ;%{SE}%MKUKATPVW %CVW_SPS %VBSARI %P 2:BS ana_vprop1 ( S1 ) = ana3 Schaltpkt: 0 [mm]: 0[ms],3:BSARI")
                tmp.mSpsType = SpsUnit.SpsTypes.bsanaType
            Case SpsUnit.SpsTypes.verriegelungausType
                tmp = New SrcUnit("      ;FOLD 9: VERR. 1 : ROB : AUS ;%{SE}%MKUKATPVW %CVW_SPS %VVERR %P 2:VERR. 1 : ROB : AUS,3:VERR")
                tmp.mSpsType = SpsUnit.SpsTypes.verriegelungausType
            Case SpsUnit.SpsTypes.iBusAlternativ
                tmp = New SrcUnit("      ;FOLD 7: IBG 1 . 1 EIN ;%{SE}%MKUKATPVW %CVW_SPS %VIBG  %P 2:IBG 1 . 1 EIN,3:IBG")
                tmp.mSpsType = SpsUnit.SpsTypes.iBusAlternativ
            Case SpsUnit.SpsTypes.servozange
                tmp = New SrcUnit("      ;FOLD 1: SERVOZANGE PRG. bin1 = 1 ;%{SE}%MKUKATPVW %CVW_SPS %VSERVOGUN %P 2:SERVOZANGE PRG. bin1 = 1,3:SERVOGUN")
                tmp.mSpsType = SpsUnit.SpsTypes.servozange
            Case SpsUnit.SpsTypes.warteZeit3Type
                ' This line is indented by three spaces rather than the six used by the other
                ' cases, while its ENDFOLD still gets six.
                tmp = New SrcUnit("   ;FOLD WARTE ZEIT 1[1/10Sek] ;%{SE}%MKUKATPVW %CVW_SPS %VWTASG %P 2:WARTE ZEIT 1[1/10Sek] ,3:WTASG")
                tmp.mSpsType = SpsUnit.SpsTypes.warteZeit3Type
            Case SpsUnit.SpsTypes.schrittist
                tmp = New SrcUnit("      ;FOLD Schritt 5 = A1012  ;%{SE}%MKUKATPVW %CVW_SPS %VST_CON %P 2:Schritt 5 = A1012 , 3: ST_CON")
                tmp.mSpsType = SpsUnit.SpsTypes.schrittist
            Case SpsUnit.SpsTypes.ibgn
                tmp = New SrcUnit("      ;FOLD IBGN ANFANG DateiNr = 1 AUSFUEHRUNG = AUS AUFZEICHNUNG = EIN ;%{SE}%MKUKATPVW %CVW_SPS %VIBGN %P 2:IBGN ANFANG DateiNr = 1 AUSFUEHRUNG = AUS AUFZEICHNUNG = EIN,3:IBGN")
                tmp.mSpsType = SpsUnit.SpsTypes.ibgn
            ' Unlisted types leave tmp as Nothing.
            Case Else
        End Select

        ' TypeOf Nothing Is SrcUnit is False, so the end line is set exactly when a case built a
        ' unit. Every such unit gets the same six-space-indented ENDFOLD.
        If TypeOf (tmp) Is SrcUnit Then
            tmp.mEndLine = "      ;ENDFOLD"
        End If

        Return tmp

    End Function


    ''' <summary>Gibt den defaulttext eines bestimmten SPS-Units zurück</summary>
    Public Function getSpsText(ByVal aSpsType As SpsUnit.SpsTypes) As String

        ' The userr case with a loaded file assigns nothing, so that path returns this initial
        ' value.
        Dim tmp As String = ""
        ' Covers a different set of types than getDefaultSpsSrcUnit. makroanfang, users, userr,
        ' schritt and expertfold appear only here, while fbSpsType, repeatUpType, upType,
        ' userType, fbOnlType, pendelnType, bsType and ibgn fall to Case Else. Several texts also
        ' differ from the default fold text: OutType gives 'A100 = EIN' here but 'A1 = EIN' there,
        ' and vergleichType gives '1 > 3' against '1 > 2'.
        Select Case aSpsType
            Case SpsUnit.SpsTypes.OutType
                tmp = "A100 = EIN"
            Case SpsUnit.SpsTypes.flagType
                tmp = "F1 = EIN"
            Case SpsUnit.SpsTypes.warteBisType
                tmp = "WARTE BIS E100"
            Case SpsUnit.SpsTypes.timerType
                tmp = "t1 ( E1 ) = ana1[1/10Sek]"
            Case SpsUnit.SpsTypes.binType
                tmp = "bin1 ( M1 ) = anain1"
            Case SpsUnit.SpsTypes.gotoType
                tmp = "GOTO Label 1 = EIN"
            Case SpsUnit.SpsTypes.repeatMakroType
                tmp = "REPEAT MAKRO1 N= bin1 STOP= EIN"
            Case SpsUnit.SpsTypes.commentType
                tmp = "--  Kommentar --"
            Case SpsUnit.SpsTypes.makroType
                tmp = "SPSMAKRO1 = EIN"
            Case SpsUnit.SpsTypes.labelType
                tmp = "Label 1"
            Case SpsUnit.SpsTypes.tStopType
                tmp = "t1 ( A1 ) = STOP"
            Case SpsUnit.SpsTypes.merkerType
                tmp = "M1 = EIN"
            Case SpsUnit.SpsTypes.counterType
                tmp = "i1 ( EIN ) = 1"
            Case SpsUnit.SpsTypes.zangeType
                tmp = "ZANGE1 AUF = EIN"
            Case SpsUnit.SpsTypes.vergleichType
                tmp = "F1 = 1 > 3"
            Case SpsUnit.SpsTypes.pulsType
                tmp = "Puls A1 = Pegel: EIN Zeit:1 [1/10Sek]"
            Case SpsUnit.SpsTypes.warteZeitType
                tmp = "WARTE ( EIN ) ZEIT 1 [1/10Sek]"
            Case SpsUnit.SpsTypes.verriegelungeinType
                tmp = "VERR. 1 : ROB : EIN Warte bis E1 dann A1= AUS Prio: 1"
            Case SpsUnit.SpsTypes.anaKonstType
                tmp = "ana1 ( EIN ) = KONST: 1[mV]"
            Case SpsUnit.SpsTypes.anaVpropDelayType
                ' This uses 100 mm/Sek and -100 ms, not the 400 and -300 of the default unit for
                ' the same type.
                tmp = "ana1 ( EIN ) = VPROP: 100 [mm/Sek] OFFS: 0 [mV] DELAY:-100[ms]"
            Case SpsUnit.SpsTypes.anaVpropType
                tmp = "ana1 ( EIN ) = VPROP: 1 [mm/Sek] OFFS: 0[mV]"
            Case SpsUnit.SpsTypes.anaKstpType
                tmp = "ana1 ( EIN ) = KST+P: 1 [mV] PENDEL: 1[mV]"
            Case SpsUnit.SpsTypes.iBusAlternativ
                tmp = "IBG 1 . 1 EIN"

            Case SpsUnit.SpsTypes.verriegelungausType
                tmp = "VERR. 1 : ROB : AUS"

            ' Returns Nothing without a message, as leerType does in Case Else. A Nothing result
            ' therefore does not tell the caller whether the user was already warned.
            Case SpsUnit.SpsTypes.makroanfang
                Return Nothing


            Case SpsUnit.SpsTypes.servozange
                tmp = "SERVOZANGE PRG. bin1 = 1"

            Case SpsUnit.SpsTypes.users
                ' The text is fixed and not read from the file. The check only requires that
                ' mMakroUserSIniFile8 holds a UserIniFile; if it is Nothing, the user sees
                ' MUUserSselect and gets Nothing back.
                If TypeOf (Me.mMainForm.mIoSettings.mMakroUserSIniFile8) Is UserIniFile Then
                    tmp = "KUKA.PN-Docken P1= 1 P2= 1 P3= 0 P4= 0 P5= 0 P6= 0 P7=AUS P8=101"
                Else
                    MsgBox(MUUserSselect)
                    Return Nothing
                End If


            Case SpsUnit.SpsTypes.userr
                ' Only the presence of the R ini file is checked. On success no text is assigned,
                ' and execution falls through to the final Return.
                If Not (TypeOf (Me.mMainForm.mIoSettings.mMakroUserRIniFile8) Is UserIniFile) Then
                    MsgBox(MUUserRSelect)
                    Return Nothing
                End If

            Case SpsUnit.SpsTypes.warteZeit3Type
                tmp = "WARTE ZEIT 1[1/10Sek]"

            Case SpsUnit.SpsTypes.schrittist
                tmp = "Schritt ? = EIN"
            Case SpsUnit.SpsTypes.schritt
                ' The archive type picks the form. For example, 127 gives 'SCHRITT?' and 128 or
                ' more gives 'SCHRITT ? -- --'.
                If mArchivType >= 128 Then
                    tmp = "SCHRITT ? -- --"
                Else
                    tmp = "SCHRITT?"
                End If
            Case SpsUnit.SpsTypes.expertfold
                tmp = "VEXPERT New Expertfold"
            Case Else
                ' An empty row is answered silently. Any other unmatched type, such as
                ' repeatUpType or userType, shows MUSpsInvalid before returning Nothing.
                If aSpsType <> SpsUnit.SpsTypes.leerType Then
                    MsgBox(MUSpsInvalid)
                End If
                Return Nothing
        End Select

        ' Reached only by cases that do not return early, so any string returned here is one of
        ' the literals above or the initial value.
        Return tmp

    End Function


    ''' <summary>
    ''' Members without an explicit value are numbered from 0 in order: OutType = 0, bsType = 1,
    ''' bsanaType = 2, flagType = 3, fbSpsType = 4 and so on. Inserting or reordering a member
    ''' shifts every later value, including the Actions members that name them and any numeric value
    ''' stored elsewhere.
    ''' </summary>
    Public Enum SpsTypes
        OutType

        bsType
        bsanaType

        flagType
        fbSpsType

        warteBisType

        timerType

        repeatUpType
        upType

        binType
        gotoType
        repeatMakroType
        commentType
        makroType
        userType

        labelType

        tStopType

        leerType
        merkerType
        counterType
        zangeType

        posFlagType

        vergleichType
        pulsType

        fbOnlType
        warteOnlType
        warteZeitType

        verriegelungeinType

        anaKonstType
        anaVpropDelayType
        anaVpropType
        anaKstpType

        pendelnType

        verriegelungausType

        iBusAlternativ

        makroanfang

        servozange

        warteZeit3Type

        schrittist
        schritt


        ibgn

        trigger
        users
        userr

        expertfold

        endfold

        UserPara_10
        anadelType
        aproDefType
        ausrColType
        automvlType
        bahnEndType
        bahnStartType
        genKonstType
        ioStartType
        notVeEnabledType
        notVeZustType
        oszillType
        podaType
        resType
        sAnaType
        unknownType
        upDaemonType
        verriegelnOnType
        vsETtype
        warte3OnlType
        warte3Type
        warteOnlPrioType
        warteZeitVeType
        warteZust3Type
        warteZustType
        wcoStartType

        ' The trigger rows, which export their interrupts as GLOBAL.
        exports = trigger
        ' The USER rows under the names of the user definition files.
        VW_USER = userType
        ''' <summary>
        ''' Each alias holds the same value as the member it names, so Select Case cannot tell
        ''' VW_USR_S_Makro from users or Makro_User_S. ToString on such a value yields just one of
        ''' the names.
        ''' </summary>
        VW_USR_S_Makro = users
        VW_USR_R_Makro = userr
        Makro_User_S = users
        Makro_User_R = userr
        ' getSpsType's answer for a row of no known type.
        Undefined = -1
    End Enum

    ''' <summary>
    ''' What handleSpsRow's answer (the row's SpsTypes value) asks of the caller.
    ''' </summary>
    Public Enum Actions
        ''' <summary>
        ''' Each Actions member takes its value from a SpsTypes member: unknown is -1 and none is 0
        ''' (OutType's value). A converted SpsTypes answer can therefore be compared directly with
        ''' these values.
        ''' </summary>
        unknown = SpsTypes.Undefined
        none = SpsTypes.OutType
        ''' <summary>
        ''' label takes the value of gotoType and sprungLabel takes the value of labelType, so both
        ''' move if SpsTypes is reordered.
        ''' </summary>
        label = SpsTypes.gotoType
        sprungLabel = SpsTypes.labelType
        OnlRow = SpsTypes.fbOnlType
        ''' <summary>
        ''' IbgnTrig equals ibgn, so an ibgn row answer matches this action.
        ''' </summary>
        IbgnTrig = SpsTypes.ibgn
    End Enum


End Class

''' <summary>
''' Holds no state or behavior beyond an empty parameterless constructor.
''' </summary>
Public Class SpsUnitKrc
    Public Sub New()

    End Sub


End Class
