''' <summary>
''' Reads and rewrites the parameter declaration held in the wrapped SrcUnit's mStartLine.
''' getParaValuePairsOfSrcUnit parses the braced comma-separated "NAME VALUE" list into
''' ParaValuePair objects. setParaValuesOfSrcUnit reuses that parse, overwrites all seven values
''' from a 19-entry list, and rebuilds the line in place.
''' </summary>
Public Class ParaUnit

    Public mSrcUnit As SrcUnit
    Public Sub New(ByRef aSrcUnit As SrcUnit)
        mSrcUnit = aSrcUnit
    End Sub


    Public Function getParaValuePairsOfSrcUnit() As List(Of ParaValuePair)
        Dim parArr As New List(Of ParaValuePair)
        ' An empty line gives back an empty list after the message, so callers see a count of
        ' zero.
        If mSrcUnit.mStartLine = "" Then
            MsgBox("Error: Paraline is empty")
            Return parArr
        End If
        'DECL PROG_MPARA_TYP AKT_MPARA_TYP = {I_ACH_MIN 80,LE_ACH_MIN 2251,WS_ACH_MIN 201,WS_I_ACH_MIN -1,WS_I_ACH_MAX 1340}
        'DECL PROG_MPARA_TYP AKT_MPARA_TYP = {SDTEST 1.000000,KVO false,SK_ACH false,LFS_ID 1}

        Dim dims As String = mSrcUnit.mStartLine.Split("="c)(1)
        ' Keeps the text between the first "{" and the first "}", e.g. "{SDTEST 1.000000,KVO
        ' false}" becomes "SDTEST 1.000000,KVO false".
        dims = dims.Substring(dims.IndexOf("{") + 1, dims.IndexOf("}") - (dims.IndexOf("{") + 1))

        'NAME 	WERT
        Dim items() As String = dims.Split(","c)
        ' Second word of the last item, e.g. "1" from "LFS_ID 1", is given to every pair.
        Dim parArrListName As String = items(items.Length - 1).Trim().Split(" "c)(1)

        Dim value() As String
        For Each item As String In items
            ' Splits on single spaces; an item without a space throws an IndexOutOfRangeException
            ' at value(1).
            value = item.Trim().Split(" "c)
            Dim aParaValuePair As New ParaValuePair(parArrListName, value(0), value(1))
            parArr.Add(aParaValuePair)
        Next
        Return parArr


    End Function
    Public Function createParaLine(ByRef NewParaValues As ArrayList) As String
        Return ""

    End Function
    Public Function setParaValuesOfSrcUnit(ByVal newMovParas As List(Of String)) As Boolean


        Dim ok As Boolean = True
        If Not mSrcUnit.mStartLine.Trim().StartsWith("DECL") Then
            MsgBox("Missing Data at ParaUnit")
            Return False
        End If

        ' Exactly 19 entries are required because indices up to 18 are read below.
        If newMovParas.Count <> 19 Then
            MsgBox("newParaValues at setParaValuesOfSrcUnit must be 19")
            Return False
        End If


        Dim newStartLine As String

        Dim newValues As List(Of ParaValuePair) = Me.getParaValuePairsOfSrcUnit()

        ' A mismatch here throws, unlike the earlier checks, which return False.
        If newValues.Count <> 7 Then
            Throw New Exception("Wrong number of Paras at VW_MPARA_TYP")
        End If
        ' Pairs are overwritten by position, so the parsed line's order must match these slots.
        newValues(0).mValue = newMovParas(11) 'VEL
        newValues(1).mValue = newMovParas(13) 'VEL_OR
        newValues(2).mValue = newMovParas(2) 'ACC
        newValues(3).mValue = newMovParas(5) 'GAD
        newValues(4).mValue = newMovParas(8) 'STW
        newValues(5).mValue = newMovParas(15) 'WE_OFFSET
        newValues(6).mValue = newMovParas(18) 'VEL_ZUS

        ' Keeps everything before the first "{" and reuses the parsed names, so only values
        ' change.
        newStartLine = mSrcUnit.mStartLine.Split("{"c)(0)
        newStartLine += "{"
        For Each newpv As ParaValuePair In newValues

            ' ok serves as a first-item flag, so a comma goes before every pair except the first.
            If Not ok Then
                newStartLine += ","
            End If
            ok = False
            newStartLine += newpv.mName
            newStartLine += " "
            newStartLine += newpv.mValue
        Next
        newStartLine += "}"
        mSrcUnit.mStartLine = newStartLine
        Return True

    End Function
End Class
