' A first-person camera that keeps a world position and an orientation quaternion, and builds a
' DirectX view matrix from them only when asked. Move, Strafe and Up go through applyTranslation,
' and Pitch, Roll and Yaw go through applyRotate; both scale their input and set mNeedUpdated.
' getViewMatix rebuilds the matrix through Update only while that flag is set. Translation
' directions are read from the cached view matrix, so they follow the orientation as of the last
' rebuild. Until Init or the setters run, speed and RPM are zero, so moves and turns have no
' effect.
Imports Microsoft.DirectX
Imports System.Math

Public Class Camera
    Enum eOrient : cePitch = 0 : ceRoll = 1 : ceYaw = 2 : End Enum
    Enum eDir : ceMove : ceStraf : ceUp : End Enum

    '============================================================================== Declarations
    Private mVectPosition As Vector3
    Private mVectCamOffset As Vector3
    Private mQuatOrientation As Quaternion
    Private mMatView As Matrix
    Private mNeedUpdated As Boolean
    Private mSlerpSpeed As Single
    Private mSpeed As Single
    Private mRPM As Single


    Public Sub Move(ByVal fDistance As Single)
        applyTranslation(fDistance, eDir.ceMove)
    End Sub
    Public Sub Strafe(ByVal fDistance As Single)
        applyTranslation(fDistance, eDir.ceStraf)
    End Sub
    Public Sub Up(ByVal fDistance As Single)
        applyTranslation(fDistance, eDir.ceUp)
    End Sub

    Public Sub Pitch(ByVal fAngle As Single)
        applyRotate(fAngle, eOrient.cePitch)
    End Sub
    Public Sub Roll(ByVal fAngle As Single)
        applyRotate(fAngle, eOrient.ceRoll)
    End Sub
    Public Sub Yaw(ByVal fAngle As Single)
        applyRotate(fAngle, eOrient.ceYaw)
    End Sub

    Private vDefCamOffset As Vector3
    Public Sub Init()
        mSlerpSpeed = 0.1
        mSpeed = 10
        mRPM = 60

        ' Shifts the position back by the stored camera offset, as setCameraOffset does; with a
        ' zero offset the position is unchanged.
        mVectPosition = mVectPosition - mVectCamOffset
        mQuatOrientation = Quaternion.Identity
        mMatView = Matrix.Identity
        mNeedUpdated = True
    End Sub
    Public Sub SetPos(ByVal vNewPos As Vector3)
        mVectPosition = vNewPos
        mNeedUpdated = True
    End Sub

    Public Sub setSpeed(ByVal fSpeed As Single)
        ' Negative speeds clamp to zero rather than reversing the direction of movement.
        If fSpeed < 0 Then
            mSpeed = 0
        Else
            mSpeed = fSpeed
        End If
    End Sub
    Public Sub SetRPM(ByVal fRPM As Single)
        If fRPM < 0 Then
            mRPM = 0
        Else
            mRPM = fRPM
        End If
    End Sub
    Public Sub setSlerpSpeed(ByVal fSlerpSpeed As Single)
        ' Values outside 0 to 1 are ignored and the previous slerp speed is kept.
        If fSlerpSpeed >= 0 And fSlerpSpeed <= 1 Then
            mSlerpSpeed = fSlerpSpeed
        End If
    End Sub

    ''' <summary>
    ''' Reads the first column of the view matrix's rotation part, which is the camera's right axis
    ''' in world space. No Update is run here, so a pending change is not yet reflected.
    ''' </summary>
    Public Function getAxisX() As Vector3
        Dim vVect As Vector3
        vVect.X = mMatView.M11
        vVect.Y = mMatView.M21
        vVect.Z = mMatView.M31
        Return vVect
    End Function
    Public Function getAxisY() As Vector3
        Dim vVect As Vector3
        vVect.X = mMatView.M12
        vVect.Y = mMatView.M22
        vVect.Z = mMatView.M32
        Return vVect
    End Function

    Public Function getAxisZ() As Vector3
        Dim vVect As Vector3
        vVect.X = mMatView.M13
        vVect.Y = mMatView.M23
        vVect.Z = mMatView.M33
        Return vVect
    End Function

    ''' <summary>
    ''' Lazy rebuild: several moves or turns between frames cost only one Update.
    ''' </summary>
    Public Function getViewMatix() As Matrix
        If mNeedUpdated Then Update()
        Return mMatView
    End Function

    ''' <summary>
    ''' Builds the view as a translation by minus the position followed by the conjugate rotation,
    ''' which is the inverse for a unit quaternion. DirectX uses row vectors, so the translation is
    ''' applied first.
    ''' </summary>
    Private Sub Update()
        Dim mTrans As Matrix, mRot As Matrix
        mTrans = Matrix.Translation(-mVectPosition.X, -mVectPosition.Y, -mVectPosition.Z)
        Dim qConjugate As New Quaternion(-mQuatOrientation.X, -mQuatOrientation.Y, -mQuatOrientation.Z, mQuatOrientation.W)
        mRot = Matrix.RotationQuaternion(qConjugate)
        mMatView = Matrix.Multiply(mTrans, mRot)
        mNeedUpdated = False
    End Sub

    ''' <summary>
    ''' LookAtLH already returns the inverse camera transform. Negating x, y and z turns the
    ''' extracted rotation back into the camera's own orientation, which Update later inverts again.
    ''' </summary>
    Public Sub setLookAt(ByVal vFrom As Vector3, ByVal vTo As Vector3, ByVal vUp As Vector3)
        Dim mMatLookAt As Matrix
        mMatLookAt = Matrix.LookAtLH(vFrom, vTo, vUp)
        mVectPosition = vFrom
        Dim qLook As Quaternion = Quaternion.RotationMatrix(mMatLookAt)
        mQuatOrientation = New Quaternion(-qLook.X, -qLook.Y, -qLook.Z, qLook.W)
        mNeedUpdated = True
    End Sub

    Private Sub setCameraOffset(ByVal vOffset As Vector3)
        mVectCamOffset = vOffset
        mVectPosition = mVectPosition - vOffset
        mNeedUpdated = True
    End Sub

    Private Sub setOrientation(ByVal quatOrient As Quaternion)
        mQuatOrientation = quatOrient
        mNeedUpdated = True
    End Sub

    Private Sub applyTranslation(ByVal fDist As Single, ByVal ceDir As eDir)
        Dim vTranslate As Vector3
        Select Case ceDir
            Case eDir.ceStraf
                vTranslate = getAxisX()
            Case eDir.ceUp
                vTranslate = getAxisY()
            Case eDir.ceMove
                vTranslate = getAxisZ()
        End Select

        ' For example, fDist 0.5 with mSpeed 10 moves 5 units along the chosen axis.
        mVectPosition += vTranslate * fDist * mSpeed
        mNeedUpdated = True
    End Sub

    Private Sub applyRotate(ByVal fAngle As Single, ByVal oeOrient As eOrient)
        ' At the default 60 RPM the factor is 1, and at 120 the angle doubles. The angle is then
        ' passed on as radians.
        fAngle *= mRPM / 60     'convert rpm -> ds
        Select Case oeOrient
            Case eOrient.cePitch
                rotateXAxis(fAngle)
            Case eOrient.ceYaw
                rotateYAxis(fAngle)
            Case eOrient.ceRoll
                rotateZAxis(fAngle)
        End Select
        ' Renormalizing stops repeated multiplication from drifting off unit length, which would
        ' make the conjugate in Update no longer the inverse.
        mQuatOrientation = Quaternion.Normalize(mQuatOrientation)

        Console.WriteLine("Ox:" & mQuatOrientation.X & " Oy:" & mQuatOrientation.Y & " Oz:" & mQuatOrientation.Z)

        mNeedUpdated = True
    End Sub

    ''' <summary>
    ''' Takes local X into world space through the current orientation, then multiplies the
    ''' orientation by a rotation about that world axis. It always returns True.
    ''' </summary>
    Private Function rotateXAxis(ByVal fAngle As Single) As Boolean
        Dim vAxis As Vector3
        vAxis = TransformVector(mQuatOrientation, (New Vector3(1, 0, 0)))
        Dim qRotate As Quaternion
        qRotate = Quaternion.RotationAxis(vAxis, fAngle)
        mQuatOrientation *= qRotate
        Return True
    End Function

    Private Function rotateYAxis(ByVal fAngle As Single) As Boolean
        Dim vAxis As Vector3
        vAxis = TransformVector(mQuatOrientation, (New Vector3(0, 1, 0)))
        Dim qRotate As Quaternion
        qRotate = Quaternion.RotationAxis(vAxis, fAngle)
        mQuatOrientation *= qRotate
        Return True
    End Function

    Private Function rotateZAxis(ByVal fAngle As Single) As Boolean
        Dim vAxis As Vector3
        vAxis = TransformVector(mQuatOrientation, (New Vector3(0, 0, 1)))
        Dim qRotate As Quaternion
        qRotate = Quaternion.RotationAxis(vAxis, fAngle)
        mQuatOrientation *= qRotate
        Return True
    End Function

    ''' <summary>
    ''' Multiplies the axis as a row vector by the rotation matrix. M41 to M43 are zero for a pure
    ''' rotation, so no translation is added. The result is also written back through the ByRef
    ''' parameter.
    ''' </summary>
    Private Function TransformVector(ByVal pOrientation As Quaternion, ByRef pAxis As Vector3) As Vector3
        Dim mMatRotate As Matrix
        mMatRotate = Matrix.RotationQuaternion(pOrientation)
        Dim vResult As Vector3
        vResult.X = pAxis.X * mMatRotate.M11 + pAxis.Y * mMatRotate.M21 + pAxis.Z * mMatRotate.M31 + mMatRotate.M41
        vResult.Y = pAxis.X * mMatRotate.M12 + pAxis.Y * mMatRotate.M22 + pAxis.Z * mMatRotate.M32 + mMatRotate.M42
        vResult.Z = pAxis.X * mMatRotate.M13 + pAxis.Y * mMatRotate.M23 + pAxis.Z * mMatRotate.M33 + mMatRotate.M43
        pAxis = vResult
        Return vResult
    End Function
End Class
