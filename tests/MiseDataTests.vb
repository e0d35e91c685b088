''' <summary>
''' Each test points WINSETUP_REGISTRE at a fresh temporary path, drives MiseData or the program's
''' Main, then reads the values back as files under that path. The assertions expect one file per
''' value, holding the type number and then the data, each followed by a line feed.
''' </summary>
<TestFixture>
Public Class MiseDataTests

    ''' <summary>
    ''' Assigned anew in every SetUp; the directory exists only once a value has been written.
    ''' </summary>
    Private Registre As String

    <SetUp>
    Public Sub PointerLeRegistre()
        Registre = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("WINSETUP_REGISTRE", Registre)
    End Sub

    <TearDown>
    Public Sub EffacerLeRegistre()
        ' A test that writes nothing leaves no directory, so the check keeps Delete from throwing.
        If Directory.Exists(Registre) Then Directory.Delete(Registre, True)
    End Sub

    Private Function Valeur(ByVal Clef As String) As String
        ' Backslashes become path separators, so HKEY_CURRENT_USER\Software\Ecole\Dossier maps to
        ' Registre/HKEY_CURRENT_USER/Software/Ecole/Dossier.
        Return File.ReadAllText(Path.Combine(Registre, Clef.Replace("\", "/")))
    End Function

    <Test>
    Public Sub LeProgrammeOuvreMiseData()
        Dim Principale As Form = Nothing
        ' Runs on the first idle after Main shows its startup form, records that form and closes
        ' it so Main returns.
        Dim Fermer As EventHandler = Sub(sender, e)
                                         Principale = Application.OpenForms(0)
                                         Principale.Close()
                                     End Sub
        AddHandler Application.Idle, Fermer
        Try
            WinSetup.My.MyApplication.Main(New String() {})
        Finally
            ' Removed in Finally so the handler cannot fire in later tests, even if Main throws.
            RemoveHandler Application.Idle, Fermer
        End Try
        Assert.IsInstanceOf(Of MiseData)(Principale)
    End Sub

    <Test>
    Public Sub LeBoutonEcritUneChaineEtUnNombre()
        Using Fenetre As New MiseData()
            Fenetre.Show()
            Fenetre.cboRacine.SelectedItem = "HKEY_CURRENT_USER"
            Fenetre.txtChemin.Text = "Software\Ecole"
            Fenetre.txtNom.Text = "Dossier"
            Fenetre.cboType.SelectedItem = "REG_SZ"
            Fenetre.txtValeur.Text = "C:\Ecole\Données"
            Fenetre.cmdEcrire.PerformClick()
            Fenetre.txtNom.Text = "Classes"
            Fenetre.cboType.SelectedItem = "REG_DWORD"
            Fenetre.txtValeur.Text = "12"
            Fenetre.cmdEcrire.PerformClick()
        End Using
        ' REG_SZ is stored as type 1 and REG_DWORD as type 4, with 12 kept as decimal text.
        Assert.AreEqual("1" & vbLf & "C:\Ecole\Données" & vbLf, Valeur("HKEY_CURRENT_USER\Software\Ecole\Dossier"))
        Assert.AreEqual("4" & vbLf & "12" & vbLf, Valeur("HKEY_CURRENT_USER\Software\Ecole\Classes"))
    End Sub

    <Test>
    Public Sub LeBoutonAssocieLesTypesDeFichiers()
        Dim Dossier As String = WinSetup.My.MyProject.Application.Info.DirectoryPath
        Dim Classes As String() = {"قاعدة البيانات الخاصة بالممتاز و المواظب", "أرشيف لقواعد بيانات الخاصة بالممتاز و المواظب"}
        Dim Extensions As String()() = {New String() {"EDU", "kh0", "kh9"}, New String() {"ARCH", "k0", "k9"}}
        Dim Icones As String() = {"SIGLE.bmp", "ARCH.BMP"}
        Using Fenetre As New MiseData()
            Fenetre.Show()
            Fenetre.cmdInserer.PerformClick()
        End Using
        For i As Integer = 0 To 1
            For Each Extension As String In Extensions(i)
                ' A trailing @ names the key's default value; every extension key must point to
                ' its class name.
                Assert.AreEqual("1" & vbLf & Classes(i) & vbLf, Valeur("HKEY_CLASSES_ROOT\." & Extension & "\@"))
            Next
            Assert.AreEqual("1" & vbLf & Classes(i) & " General" & vbLf, Valeur("HKEY_CLASSES_ROOT\" & Classes(i) & "\@"))
            Assert.AreEqual("1" & vbLf & Dossier & "\" & Icones(i) & vbLf, Valeur("HKEY_CLASSES_ROOT\" & Classes(i) & "\DefaultIcon\@"))
            Assert.AreEqual("1" & vbLf & """" & Dossier & "\WinEleve.exe"" ""%1""" & vbLf, Valeur("HKEY_CLASSES_ROOT\" & Classes(i) & "\Shell\open\command\@"))
        Next
    End Sub
End Class
