''' <summary>
''' Holds one name/value pair from a *.dat file and validates it when it is constructed, using
''' limits that depend on the motion type passed with it. The constructor stores the arguments and
''' calls isValid, which chooses the limits by motion type and name and checks numeric values
''' through isValidInteger. mValid keeps the result, and a message box reports a rejected pair.
''' Motion types other than the three handled ones accept any pair.
''' </summary>
Public Class ParaValuePair
    Public mName As String
    Public mValue As String
    Public mValid As Boolean = True
    Private mMoveType As String
    Private ValueNames As String() = {"TOOL_NO", "BASE_NO", "VB", "VE", "ACC", "TRG_TIME", "MOVE_TYPE"}
    Private moveTypes As String = "#PATH_MOTION#PTP_MOTION#GLUE_MOTION"

    Public Sub New(ByVal aMoveType As String, ByVal aName As String, ByVal aValue As String)
        ' Comparing a String with = Nothing is also true for an empty string, so empty input is
        ' rejected as well, and mName and mValue stay unset.
        If aName = Nothing Or aValue = Nothing Then
            mValid = False
            MsgBox("Invalid Parameter in *.dat-File: " + aName)
        Else
            mMoveType = aMoveType
            mName = aName
            mValue = aValue
            mValid = isValid()
            If Not mValid Then
                MsgBox("Invalid Parameter in *.dat-File: " + aName + "= " + aValue)
            End If
        End If
    End Sub

	''' <summary>
	''' Bounds are inclusive: with 0 and 32, "32" passes and "33" fails. Text that Int32.Parse
	''' cannot read, including values outside the 32-bit range, returns False through the catch.
	''' </summary>
	Function isValidInteger(ByVal aValue As String, ByVal ugr As Integer, ByVal ogr As Integer) As Boolean
		Dim res As Boolean = False
		Dim z As Integer
		Try
			z = Int32.Parse(aValue)
		Catch ex As Exception
			Return False
		End Try
		If z >= ugr And z <= ogr Then
			res = True
		End If
		Return res
	End Function
	Function isValid() As Boolean
		mValid = True
		' Each motion-type case starts at False, so a name not in ValueNames stays invalid. The
		' cases differ only for VB and VE: for example, VB "2000" passes under #PATH_MOTION but
		' not under #PTP_MOTION, where the limit is 100, and VE reaches 5000 only under
		' #GLUE_MOTION.
		Select Case mMoveType
			Case "#PATH_MOTION"
                mValid = False
                With Me
                    If mName = ValueNames(0) Then mValid = isValidInteger(mValue, 0, 32)
                    If mName = ValueNames(1) Then mValid = isValidInteger(mValue, 0, 32)
                    If mName = ValueNames(2) Then mValid = isValidInteger(mValue, 0, 2000)
                    If mName = ValueNames(3) Then mValid = isValidInteger(mValue, 0, 100)
                    If mName = ValueNames(4) Then mValid = isValidInteger(mValue, 0, 100)
                    If mName = ValueNames(5) Then mValid = isValidInteger(mValue, 0, 100)
                    If mName = ValueNames(6) Then
                        ' Contains tests for a substring of moveTypes, so "PTP_MOTION" without the
                        ' leading "#" is accepted too.
                        If moveTypes.Contains(mValue) Then mValid = True
                    End If
                End With
			Case "#PTP_MOTION"
                mValid = False
                With Me
                    If mName = ValueNames(0) Then mValid = isValidInteger(mValue, 0, 32)
                    If mName = ValueNames(1) Then mValid = isValidInteger(mValue, 0, 32)
                    If mName = ValueNames(2) Then mValid = isValidInteger(mValue, 0, 100)
                    If mName = ValueNames(3) Then mValid = isValidInteger(mValue, 0, 100)
                    If mName = ValueNames(4) Then mValid = isValidInteger(mValue, 0, 100)
                    If mName = ValueNames(5) Then mValid = isValidInteger(mValue, 0, 100)
                    If mName = ValueNames(6) Then
                        If moveTypes.Contains(mValue) Then mValid = True
                    End If
                End With
			Case "#GLUE_MOTION"
                mValid = False
                With Me
                    If mName = ValueNames(0) Then mValid = isValidInteger(mValue, 0, 32)
                    If mName = ValueNames(1) Then mValid = isValidInteger(mValue, 0, 32)
                    If mName = ValueNames(2) Then mValid = isValidInteger(mValue, 0, 2000)
                    If mName = ValueNames(3) Then mValid = isValidInteger(mValue, 0, 5000)
                    If mName = ValueNames(4) Then mValid = isValidInteger(mValue, 0, 100)
                    If mName = ValueNames(5) Then mValid = isValidInteger(mValue, 0, 100)
                    If mName = ValueNames(6) Then
                        If moveTypes.Contains(mValue) Then mValid = True
                    End If
                End With
			Case Else
                mValid = True
        End Select
        Return mValid
    End Function
End Class
