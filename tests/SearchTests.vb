Imports System.IO
Imports System.Reflection
Imports MDIIxrario
Imports Xunit

Public Class SearchTests

    Private Shared Sub datei(ByVal aRoot As String, ByVal aName As String, ByVal ParamArray aZeilen() As String)
        Dim lPfad As String = Path.Combine(aRoot, aName.Replace("\", "/"))
        Directory.CreateDirectory(Path.GetDirectoryName(lPfad))
        File.WriteAllLines(lPfad, aZeilen)
    End Sub

    Private Shared Function feld(ByVal o As Object, ByVal aName As String) As Object
        Const b As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p As PropertyInfo = o.GetType.GetProperty(aName, b)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType.GetField(aName, b).GetValue(o)
    End Function

    <Fact>
    Public Sub SucheFindetKommentarImUpOrdner()
        Dim lMdi As MDIParent1 = Hauptfenster()
        Dim v As String = Path.Combine(Path.GetTempPath(), "h3search", "v")
        If Directory.Exists(v) Then Directory.Delete(v, True)
        Const cV As String = "&PARAM TPVW_VERSION = 5.5"
        datei(v, "KRC\R1\System\vw.src", cV, "DEF VW()", "END")
        datei(v, "KRC\R1\System\$config.dat", cV, "DEFDAT $CONFIG", "INT P_TYPE=5", "ENDDAT")
        datei(v, "KRC\R1\Folgen\folge1.src", cV, "&COMMENT Testfolge", "DEF FOLGE1()", ";FOLD PTP P1 VB=100% VE=0% ACC=100% Wzg=1 SPSTrig=0[1/100s];%{PE}%MKUKATPVW,%CMOVE,%VPTP,%P 1:PTP, 2:1, 17:1, 18:%", "$BWDSTART=FALSE", ";ENDFOLD", "END")
        datei(v, "KRC\R1\Folgen\folge1.dat", cV, "DEFDAT FOLGE1", "DECL E6POS P1={X 100.0,Y 200.0,Z 300.0,A 0.0,B 90.0,C 0.0,S 6,T 27,E1 0.0}", "ENDDAT")
        datei(v, "KRC\R1\UPs\up12.src", cV, "&COMMENT Greifer pruefen", "DEF UP12()", "END")
        datei(v, "KRC\R1\Makros\makro3.src", cV, "&COMMENT Makro drei", "DEF MAKRO3()", "END")
        datei(v, "KRC\R1\VW_User\vw_user.src", cV, "DEF VW_USER(A:IN,B:IN,C:IN,D:IN,E:IN,F:IN,G:IN,H:IN,I:IN)", "END")
        datei(v, "C\KRC\Roboter\Init\vw_user.ini", "TITEL = Greifer", "[UNTERGRUPPE1]", "NAME = Zange", "[P1]", "NAME = Nr", "1=eins", "[P2]", "[P3]", "[P4]", "[P5]", "[P6]", "[P7]")
        datei(v, "KRC\R1\MADA\$machine.dat", "DEFDAT $MACHINE", "ENDDAT")
        datei(v, "KRC\STEU\Mada\$custom.dat", "DEFDAT $CUSTOM", "ENDDAT")
        datei(v, "KRC\STEU\Mada\$option.dat", "DEFDAT $OPTION", "ENDDAT")
        datei(v, "KRC\STEU\Mada\$machine.dat", "DEFDAT $MACHINE", "ENDDAT")
        Dim lMain As New MainFormExt(lMdi.mSettings.mFont, v, "", "", "")
        lMain.MdiParent = lMdi
        lMain.Show()
        lMdi.mSettings.Suchtext = "Greifer"
        lMain.Suchen()
        Dim lDlg As Object = feld(lMain, "mSuchDlg")
        CType(feld(lDlg, "OK_Button"), Button).PerformClick()
        Dim lItems As ListView.ListViewItemCollection = CType(feld(lDlg, "ListView1"), ListView).Items
        Assert.Equal(1, lItems.Count)
        Assert.Equal("up12.src", lItems(0).Text)
        Assert.Equal("&COMMENT Greifer pruefen", lItems(0).SubItems(2).Text)
    End Sub

End Class
