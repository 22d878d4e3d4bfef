''' <summary>
''' User dialog for VW_USER folds with seven parameters (vw_user.ini). The parameter layout is the
''' one of the macro dialog, so its form and code serve unchanged.
''' </summary>
Public Class vw_user_spsDialog
    Inherits vw_user_spsDialog8

    Public Sub New(ByVal aUserIniFile As UserIniFile, ByVal aUserSpsUnit As UserSpsUnit)
        MyBase.New(aUserIniFile, aUserSpsUnit)
    End Sub

    Public ReadOnly Property mUserSpsUnit As UserSpsUnit
        Get
            Return mUserSpsUnit8
        End Get
    End Property
End Class
