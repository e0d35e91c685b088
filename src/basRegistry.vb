' Writes values and file-type associations into the Windows registry, using advapi32 declarations
' and the WScript.Shell object. EcritureRegistre resolves a root through HandleReel and creates or
' opens the subkey. It then hands that handle to EcritureValeurReg for the typed write, closes it
' and reports any failure in a message box. Inserer registers two document classes for the
' program's executable by calling Associer, which writes the extension, icon and open-command keys
' and then notifies the shell. HandleReel reads the private NetRegHandles structure to redirect
' the predefined roots.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Module basRegistry

    'Registre
    Public Const ERROR_SUCCESS As Short = 0
    Public Const ERROR_NONE As Short = 0
    ''' <summary>
    ''' Full access rights (&amp;H3F) requested when the key is created or opened, so the returned
    ''' handle can set values.
    ''' </summary>
    Public Const KEY_ALL_ACCESS As Short = &H3F

    ''' <summary>
    ''' Called after the association keys are written so the shell reloads extension-to-class
    ''' mappings and icons. Both item arguments are passed as zero.
    ''' </summary>
    Private Declare Sub SHChangeNotify Lib "shell32.dll" (ByVal wEventId As Integer, ByVal uFlags As Integer, ByRef dwItem1 As Integer, ByRef dwItem2 As Integer)
    Private Const SHCNE_ASSOCCHANGED As Integer = &H8000000
    Private Const SHCNF_IDLIST As Integer = &H0

    'Ecriture registre
    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal HKey As Integer) As Integer
    Public Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal HKey As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpSubKey As String, ByVal Reserved As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
    Public Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal HKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer

    ''' <summary>
    ''' The three query declarations alias the same RegQueryValueExA and differ only in how lpData
    ''' is marshaled: as a string buffer, as an Integer by reference, or as a raw Integer pointer by
    ''' value.
    ''' </summary>
    Public Declare Function RegQueryValueExString Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal HKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Public Declare Function RegQueryValueExLong Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal HKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
    Public Declare Function RegQueryValueExNULL Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal HKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer

    ''' <summary>
    ''' cbData must count the terminating null, as EcritureValeurReg passes it.
    ''' </summary>
    Public Declare Function RegSetValueExString Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal HKey As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpValue As String, ByVal cbData As Integer) As Integer
    Public Declare Function RegSetValueExLong Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal HKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpValue As Integer, ByVal cbData As Integer) As Integer

    Public Enum RegTypeNames
        REG_NONE = (0)
        REG_SZ = (1)
        REG_EXPAND_SZ = (2)
        REG_BINARY = (3)
        REG_DWORD = (4)
        ''' <summary>
        ''' Same value as REG_DWORD; both names map to 4.
        ''' </summary>
        REG_DWORD_LITTLE_ENDIAN = (4)
        REG_DWORD_BIG_ENDIAN = (5)
        REG_LINK = (6)
        REG_MULTI_SZ = (7)
        REG_RESOURCE_LIST = (8)
        REG_FULL_RESOURCE_DESCRIPTOR = (9)
        REG_RESOURCE_REQUIREMENTS_LIST = (10)
    End Enum

    Public Enum hKeyNames
        ''' <summary>
        ''' These hex literals exceed Integer's positive range, so each is stored as a negative
        ''' Integer. HandleReel passes it on unchanged unless NetRegHandles overrides it.
        ''' </summary>
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_CURRENT_CONFIG = &H80000005
        HKEY_DYN_DATA = &H80000006
    End Enum

    Public Structure TypeNetRegHandles
        Dim Users As Integer
        Dim CurrentUser As Integer
        Dim LocalMachine As Integer
    End Structure '= TypeNetRegHandles

    ''' <summary>
    ''' Holds replacement handles for three roots. A zero field means the predefined root is used as
    ''' is.
    ''' </summary>
    Private NetRegHandles As TypeNetRegHandles

    Private Const EWX_LOGOFF As Short = 0
    Private Const EWX_SHUTDOWN As Short = 1
    Private Const EWX_REBOOT As Short = 2
    Private Const EWX_FORCE As Short = 4

    Public Declare Function ExitWindowsEx Lib "user32" (ByVal uFlags As Integer, ByVal dwReserved As Integer) As Integer
    Public Const REG_OPTION_NON_VOLATILE As Short = 0

    ''' <summary>
    ''' EcritureValeurReg converts Setting according to TypeSetting. Failures are shown to the user,
    ''' not returned to the caller.
    ''' </summary>
    Public Sub EcritureRegistre(ByRef HKeyParam As hKeyNames, ByRef Path As String, ByRef Key As String, ByRef TypeSetting As RegTypeNames, ByRef Setting As Object)
        Dim Res As Integer, hKey As Integer, Msg As String
        Dim Disp As Integer
        Dim vRet As Integer, Handle As Integer

        Disp = 0
        vRet = 0

        Handle = HandleReel(HKeyParam)

        ' Creates the subkey, or opens it if it already exists. Disp receives which of the two
        ' happened but is not examined.
        Res = RegCreateKeyEx(Handle, Path, 0, Nothing, REG_OPTION_NON_VOLATILE, KEY_ALL_ACCESS, 0, hKey, Disp)
        vRet = EcritureValeurReg(hKey, Key, TypeSetting, Setting)

        'Fermeture du Registre
        RegCloseKey(hKey)

        ' A creation error takes precedence: when both steps fail, only Res is reported.
        If Res <> ERROR_SUCCESS Then 'Erreur dans l'ouverture de la base des registres
            Msg = "ERREUR DE CREATION DE CLEF" & CrLf & CrLf & "Clef : " & Path & "\" & Key & CrLf & CrLf & "Code d'erreur : " & CStr(Res)
            MsgBox(Msg, MsgBoxStyle.Critical, "Erreur d'écriture de la Base des registres")
        ElseIf vRet <> ERROR_SUCCESS Then 'Erreur dans l'écriture de la clef
            Msg = "ERREUR D'ECRITURE DE CLEF" & CrLf & CrLf & "Clef : " & Path & "\" & Key & CrLf & CrLf & "Code d'erreur : " & CStr(vRet)
            MsgBox(Msg, MsgBoxStyle.Critical, "Erreur d'écriture de la Base des registres")
        End If
    End Sub
    ''' <summary>
    ''' Returns the Win32 status code of the write, where 0 means success.
    ''' </summary>
    Friend Function EcritureValeurReg(ByVal HKey As Integer, ByRef sValueName As String, ByRef lType As Integer, ByRef vValue As Object) As Integer
        Dim Res As Integer
        Select Case lType
            Case RegTypeNames.REG_SZ
                Dim strData As String
                ' Appends a null terminator and counts it in the length: "abc" becomes 4
                ' characters, so cbData is 4.
                strData = vValue & vbNullChar
                Res = RegSetValueExString(HKey, sValueName, 0, lType, strData, Len(strData))
            Case RegTypeNames.REG_DWORD
                Dim lData As Integer
                ' Option Strict Off lets the Object convert to Integer at run time. A value that
                ' cannot convert raises an exception here.
                lData = vValue
                Res = RegSetValueExLong(HKey, sValueName, 0, lType, lData, 4)
        End Select
        Return Res
    End Function
    ''' <summary>
    ''' Maps a predefined root to the handle actually used: the constant itself, unless the matching
    ''' NetRegHandles field is non-zero.
    ''' </summary>
    Public Function HandleReel(ByRef HKey As hKeyNames) As Integer
        Dim rv As Integer
        rv = HKey
        Select Case HKey
            Case hKeyNames.HKEY_USERS
                If NetRegHandles.Users <> 0 Then
                    'quand il y a plusieurs profils par exemple
                    rv = NetRegHandles.Users
                End If

            Case hKeyNames.HKEY_CURRENT_USER
                If NetRegHandles.CurrentUser <> 0 Then
                    'la version réseau de la Base des registres
                    rv = NetRegHandles.CurrentUser
                End If

            Case hKeyNames.HKEY_LOCAL_MACHINE
                If NetRegHandles.LocalMachine <> 0 Then
                    'la version réseau de la Base des registres
                    rv = NetRegHandles.LocalMachine
                End If

            ' HKEY_CLASSES_ROOT and the other unlisted roots reach this branch. They show a
            ' message and still return the constant unchanged.
            Case Else
                MsgBox("HandleReel : clef non prévue : " & CStr(HKey))
        End Select
        Return rv
    End Function
    Private Function Associer(ByRef AdApp As String, ByRef AdIcon As String, ByRef Extention As Object, ByRef NomDuFichier As String) As Boolean

        ' On any error a message shows it, the function returns False, and the remaining writes are
        ' skipped. Keys already written stay in the registry.
        On Error GoTo fin

        ' Late-bound, so RegWrite is resolved at run time on the Wscript.Shell object.
        Dim ws
        Dim i As Object
        Dim ClefClasse As String

        ws = CreateObject("Wscript.Shell")

        ' Extention must be an array whose elements name extensions without the dot. For example,
        ' "EDU" sets the default value of HKEY_CLASSES_ROOT\.EDU to NomDuFichier.
        For i = LBound(Extention) To UBound(Extention)


            ' The trailing backslash makes RegWrite set the key's default value rather than a
            ' named value.
            ws.RegWrite("HKEY_CLASSES_ROOT\." & Extention(i) & "\", NomDuFichier, "REG_SZ")
        Next

        ' NomDuFichier is the class key that every extension above points to, so the icon and open
        ' command written below apply to all of them.
        ClefClasse = "HKEY_CLASSES_ROOT\" & NomDuFichier & "\"
        ws.RegWrite(ClefClasse, NomDuFichier & " General", "REG_SZ")
        ws.RegWrite(ClefClasse & "DefaultIcon\", AdIcon, "REG_SZ")
        ' The quotes keep the application's path and the opened file's path (%1) intact when they
        ' hold spaces. The shell replaces %1 with the path of the file being opened.
        ws.RegWrite(ClefClasse & "Shell\open\command\", """" & AdApp & """ ""%1""", "REG_SZ")

        SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_IDLIST, 0, 0)

        Associer = True
        Exit Function
fin:
        ' Reached only through the error handler. The function's return value stays at its default
        ' False.
        MsgBox("ERREUR D'ASSOCIATION DES TYPES DE FICHIERS" & CrLf & CrLf & "Classe : " & NomDuFichier & CrLf & CrLf & Err.Description, MsgBoxStyle.Critical, "Erreur d'écriture de la Base des registres")
    End Function
    ''' <summary>
    ''' Registers two classes with three extensions each. Both open with WinEleve.exe from the
    ''' application folder but use different icons. Associer's result is ignored, so the second
    ''' registration runs even if the first fails.
    ''' </summary>
    Public Sub Inserer()
        Dim Adapp, AdIcon As String
        Dim Extention As Object
        Dim NomDuFichier As String

        Extention = New Object() {"EDU", "kh0", "kh9"}

        Adapp = My.Application.Info.DirectoryPath & "\WinEleve.exe"
        AdIcon = My.Application.Info.DirectoryPath & "\SIGLE.bmp"
        ' Used verbatim as the class key name under HKEY_CLASSES_ROOT and, with " General"
        ' appended, as that key's default value.
        NomDuFichier = "قاعدة البيانات الخاصة بالممتاز و المواظب"

        Associer(Adapp, AdIcon, Extention, NomDuFichier)
        Extention = New Object() {"ARCH", "k0", "k9"}

        Adapp = My.Application.Info.DirectoryPath & "\WinEleve.exe"
        AdIcon = My.Application.Info.DirectoryPath & "\ARCH.BMP"
        NomDuFichier = "أرشيف لقواعد بيانات الخاصة بالممتاز و المواظب"

        Associer(Adapp, AdIcon, Extention, NomDuFichier)
    End Sub

End Module
