' Classifies robot program source rows by motion or statement type and turns a row into its
' parameter list, updating the shared source unit along the way. getMovType picks the type from
' the upper-cased row using anchored patterns tested in a fixed order. parseMovValues reads the
' type from mMovType and dispatches to a type-specific parser. For motion types it then fills
' mSrcUnit.mParas and sets the VE and switch-point flags in mSrcUnit.mSpsFlags, bracketed by
' getMovValuesOfSrcUnit and setMovValuesOfSrcUnit. getFirstFooterLines supplies a fixed block of
' generated initialisation rows.
Imports System.Text.RegularExpressions


''' <summary>
''' Extends MovUnit83 by recognising spline rows, which parseMovValues rejects with an exception,
''' and by overriding the generated footer lines.
''' </summary>
Public Class MovUnit85
    Inherits MovUnit83

#Region " Methods "

    ''' <summary>
    ''' Adds no state of its own; the source unit, main form and archive type all go to the base
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aArchivType As Globals.ArchivTypes)

        MyBase.New(aSrcUnit, aMainForm, aArchivType)

    End Sub

    ''' <summary>
    ''' Each pattern allows leading blanks and any number of ";FOLD" prefixes; motion patterns also
    ''' allow a digit run before the keyword. Because the patterns are anchored only at the start, a
    ''' keyword that is a prefix of a longer one also matches the longer one. For that reason the
    ''' order of the ElseIf chain decides the result.
    ''' </summary>
    Public Overrides Function getMovType(ByVal aRow As String) As movTypes

        Dim tmpRegex As Regex

        tmpRegex = New Regex("^\s*(;\s*FOLD)*\s*GOT")
        Dim tmpRegexLabel As Regex = New Regex("^\s*(;\s*FOLD)*\s*LAB")
        Dim tmpRegexComment As Regex = New Regex("^\s*(;\s*FOLD)*\s*--")
        Dim tmpRegexPtp As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*PTP")
        Dim tmpRegexLinSuchen As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*LIN SUCHEN")
        Dim tmpRegexLin As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*LIN")
        Dim tmpRegexCirc As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*CIR")
        Dim tmpRegexKptp As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*KPTP")
        Dim tmpRegexKlin As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*KLIN")
        Dim tmpRegexKcirc As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*KCIR")
        Dim tmpRegexFolgenstart As Regex = New Regex("^\s*(;\s*FOLD)*\s*WARTE AUF FOLGENSTART")
        Dim tmpRegexExpert As Regex = New Regex("VEXPERT")
        Dim tmpRegexSptp As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*SPTP ")
        Dim tmpRegexSpline As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*SPLINE ")
        Dim tmpRegexEndspl As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*ENDSPL ")
        Dim tmpRegexSpl As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*\.*\s*SPL ")
        Dim tmpRegexSlin As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*\.*\s*SLIN ")
        Dim tmpRegexScir As Regex = New Regex("^\s*(;\s*FOLD)*\d*\s*\.*\s*SCIR ")

        ' Matching is done on an upper-cased copy, so keywords are found regardless of case in the
        ' source.
        aRow = aRow.ToUpper()

        ' "  ;FOLD LIN SUCHEN P2" would also match the plain LIN pattern. It comes out as
        ' LinSuchen only because that pattern is tested before tmpRegexLin. Keep that order when
        ' adding types.
        If tmpRegexPtp.IsMatch(aRow) Then

            Return movTypes.Ptp

        ElseIf tmpRegexCirc.IsMatch(aRow) Then

            Return movTypes.Circ

        ElseIf tmpRegexKptp.IsMatch(aRow) Then

            Return movTypes.Kptp

        ElseIf tmpRegexKlin.IsMatch(aRow) Then

            Return movTypes.Klin

        ElseIf tmpRegexKcirc.IsMatch(aRow) Then

            Return movTypes.Kcirc

        ElseIf tmpRegexLinSuchen.IsMatch(aRow) Then

            Return movTypes.LinSuchen

        ElseIf tmpRegexLin.IsMatch(aRow) Then

            Return movTypes.Lin

        ElseIf tmpRegex.IsMatch(aRow) Then

            Return movTypes.Sprung

        ElseIf tmpRegexLabel.IsMatch(aRow) Then

            Return movTypes.Label

        ElseIf tmpRegexComment.IsMatch(aRow) Then

            Return movTypes.Comment

        ElseIf tmpRegexFolgenstart.IsMatch(aRow) Then

            Return movTypes.Folgenstart

        ElseIf tmpRegexExpert.IsMatch(aRow) Then

            Return movTypes.Expert

        ElseIf tmpRegexSptp.IsMatch(aRow) Then

            Return movTypes.SPTP

        ElseIf tmpRegexSpline.IsMatch(aRow) Then

            Return movTypes.SPLINE

        ElseIf tmpRegexEndspl.IsMatch(aRow) Then

            Return movTypes.ENDSPL

        ElseIf tmpRegexSpl.IsMatch(aRow) Then

            Return movTypes.SPL

        ElseIf tmpRegexSlin.IsMatch(aRow) Then

            Return movTypes.SLIN

        ElseIf tmpRegexScir.IsMatch(aRow) Then

            Return movTypes.SCIR

        Else

            Throw New System.Exception("Bewegungstyp nicht erkannt")

        End If

    End Function

    ''' <summary>
    ''' Depends on mMovType already holding the row's type. The result is the full parameter list,
    ''' or for LinSuchen a list reshaped by prepareLinSuchenValues.
    ''' </summary>
    Public Overrides Function parseMovValues(ByVal aRow As String) As List(Of String)

        Dim tmpAllParas As List(Of String) = New List(Of String)
        Dim tmpValues As List(Of String) = New List(Of String)

        Select Case mMovType
            Case movTypes.Ptp
                tmpAllParas = parsePtpValues(aRow)
            Case movTypes.Circ
                tmpAllParas = parseLinCirValues(aRow)
            Case movTypes.Lin
                tmpAllParas = parseLinCirValues(aRow)
            Case movTypes.Klin
                tmpAllParas = parseKlinKcirValues(aRow)
            Case movTypes.Kcirc
                tmpAllParas = parseKlinKcirValues(aRow)
            Case movTypes.LinSuchen
                tmpAllParas = parseLinSuchenValues(aRow)
            Case movTypes.Sprung
                tmpAllParas = parseSprungValues(aRow)
            Case movTypes.Label
                tmpAllParas = parseLabelValues(aRow)
            Case movTypes.Comment
                tmpAllParas = parseCommentValues(aRow)
            ' The result of parseFolgenstart is not kept, so tmpAllParas stays an empty list for
            ' this type.
            Case movTypes.Folgenstart
                parseFolgenstart(aRow)
            Case movTypes.Expert
                tmpAllParas = parseExpertRow(aRow)
            Case movTypes.Kptp
                tmpAllParas = parseKptpValues(aRow)
            ' Spline row types are recognised but cannot be translated. Each one aborts parsing
            ' with an exception naming the keyword.
            Case movTypes.SPTP
                Throw New Exception("Programm enthält nicht übersetzbare Funktion: SPTP")
            Case movTypes.SPLINE
                Throw New Exception("Programm enthält nicht übersetzbare Funktion: SPLINE")
            Case movTypes.ENDSPL
                Throw New Exception("Programm enthält nicht übersetzbare Funktion: ENDSPL")
            Case movTypes.SPL
                Throw New Exception("Programm enthält nicht übersetzbare Funktion: SPL")
            Case movTypes.SLIN
                Throw New Exception("Programm enthält nicht übersetzbare Funktion: SLIN")
            Case movTypes.SCIR
                Throw New Exception("Programm enthält nicht übersetzbare Funktion: SCIR")
        End Select

        ' Runs before mParas and the flags are changed. setMovValuesOfSrcUnit runs after all
        ' changes, so every write to the source unit falls between these two calls.
        getMovValuesOfSrcUnit()

        ' Alle anderen Werte der Quell-Unit ( mPara[0...49] ) auslesen und zwischenspeichern
        If (mMovType And mBewegungen) Then
            ' Copies every entry except the last two into mParas at the same index. For example, 8
            ' parsed values overwrite mParas(0) to mParas(5). With fewer than 3 values, nothing is
            ' copied.
            For i As Integer = 0 To tmpAllParas.Count - 3
                'Header-Flags aus allen Bewegungen nach mPara[0...2] kopieren
                mSrcUnit.mParas(i) = tmpAllParas(i)
            Next

            ' VE-Flag für nachfolgende Bewegung setzen, wenn in Bewegung ein Wert
            ' für VE vorliegt, das heißt, wenn die Bewegung einen Punkt mit einem
            ' Verschliffs-Radius ungleich 0 anfährt

            ' Flag auch nach LinSuchen weitergeben, da bei diesem Bewegungstyp in der originalen
            ' Unit statt VE der Dämpfungsfilter-Wert steht
            If mMovType <> movTypes.LinSuchen Then
                ' When mHasNotVeEnabled is set, mParas(5) is forced to "0" before the test below.
                ' This makes mVeFlag False even if a VE value was parsed.
                If mSrcUnit.mSpsFlags.mHasNotVeEnabled Then
                    'mpara(5) Die beiden Werte sind die Belegung von Ve in unterschiedlichen Momenten
                    'In mParas(5) wird VE reingeschrieben und mSrcUnit.mSPSFlags.mHasNotVeEnabled ist dann auf
                    'true, wenn Verschleifkriterium bei einer line sucht-Bewegung in einer Folgebewegung angemkert ist
                    '(dann wird es als NOTVE behandelt)
                    mSrcUnit.mParas(5) = "0"
                End If
                If mSrcUnit.mParas(5) <> "0" Then
                    mSrcUnit.mSpsFlags.mVeFlag = True
                Else
                    mSrcUnit.mSpsFlags.mVeFlag = False
                End If
            End If

            ' In Spsunits berechnen, ob Ausgabe der E/A zur nachfolgenden Bewegung
            ' erlaubt ist (mSchaltpktFlag) und ob es sich um einen Schaltpkt zuerst handelt

            If mMovType = movTypes.Ptp Then
                mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.keine
            ElseIf mMovType = movTypes.Kptp Then
                mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.keine
            ElseIf mMovType = movTypes.Circ Then
                If mSrcUnit.mSpsFlags.mVeFlag = False Then
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.moeglich
                Else
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.erlaubt
                End If
            ElseIf mMovType = movTypes.Lin Then
                If mSrcUnit.mSpsFlags.mVeFlag = False Then
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.moeglich
                Else
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.erlaubt
                End If
            ElseIf mMovType = movTypes.Klin Then
                If mSrcUnit.mSpsFlags.mVeFlag = False Then
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.moeglich
                Else
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.erlaubt
                End If
            ElseIf mMovType = movTypes.Kcirc Then
                If mSrcUnit.mSpsFlags.mVeFlag = False Then
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.moeglich
                Else
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.erlaubt
                End If
            ElseIf mMovType = movTypes.LinSuchen Then
                mSrcUnit.mSpsFlags.mSchaltpktErlaubt = schaltpktTypes.erlaubt
            End If


        Else
            ' For non-motion rows the whole list is replaced rather than copied by index. mParas
            ' then refers to the same List object that is returned below, so a later change
            ' through either reference shows in both.
            mSrcUnit.mParas = tmpAllParas
        End If

        setMovValuesOfSrcUnit()

        If mMovType = movTypes.LinSuchen Then
            tmpValues = prepareLinSuchenValues(tmpAllParas)
        Else
            tmpValues = tmpAllParas
        End If

        Return tmpValues

    End Function
    ''' <summary>
    ''' Builds a new list on each call, in this fixed order. The INTERRUPT DECL rows for 10 and 99
    ''' come before the INTERRUPT ON rows that enable them. The leading spaces are part of each
    ''' emitted line.
    ''' </summary>
    Public Overrides Function getFirstFooterLines() As List(Of SrcUnitBase)

        Dim res As List(Of SrcUnitBase) = New List(Of SrcUnitBase)
        Dim tmpUnit As SrcUnit

        tmpUnit = New SrcUnit("        SPS_FERTIG = FALSE")
        res.Add(tmpUnit)

        tmpUnit = New SrcUnit("         INTERRUPT DECL 10 WHEN $CYCFLAG[254]==FALSE DO VW(#FB_STOP,TRUE)")
        res.Add(tmpUnit)
        tmpUnit = New SrcUnit("         INTERRUPT DECL 99 WHEN $SPL_BLOCK_LINE_SELECT==TRUE DO VW(#MPARA_LOGIC,TRUE,,,,,FALSE)")
        res.Add(tmpUnit)
        tmpUnit = New SrcUnit("         INTERRUPT ON 10")
        res.Add(tmpUnit)
        tmpUnit = New SrcUnit("         INTERRUPT ON 99")
        res.Add(tmpUnit)
        tmpUnit = New SrcUnit("        INT10 = TRUE")
        res.Add(tmpUnit)
        tmpUnit = New SrcUnit("         VW(#VW_INIT,TRUE)")
        res.Add(tmpUnit)
        tmpUnit = New SrcUnit("         VW_USR_R (#USR_INIT)")
        res.Add(tmpUnit)
        ' The trigger is the last row added, so it ends the generated footer block.
        tmpUnit = New SrcUnit("         TRIGGER  WHEN DISTANCE=1 DELAY=-0.1 DO P0_MERKER=TRUE")
        res.Add(tmpUnit)

        Return res

    End Function
#End Region

End Class
