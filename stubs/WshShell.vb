' Stand-in for Windows' WScript.Shell COM object, for Mono where there is no COM: CreateObject("Wscript.Shell")
' makes this class. Its one member, RegWrite, writes through basRegistry's own functions, so the value lands
' in the registry that the program uses, and throws where a call fails, as the real object does.
<ProgId("Wscript.Shell")>
Public Class WshShell

    Public Sub RegWrite(ByVal Name As String, ByVal Value As Object, ByVal Type As String)
        Dim Racine, Fin As Integer, hKey As Integer, Disp As Integer, Res As Integer

        ' HKEY_CLASSES_ROOT\.EDU\ is the root, the key's path .EDU, and the value's name after the last
        ' backslash, empty here: the key's default value.
        Racine = InStr(Name, "\")
        Fin = InStrRev(Name, "\")
        Res = RegCreateKeyEx([Enum].Parse(GetType(hKeyNames), Left(Name, Racine - 1)), Mid(Name, Racine + 1, Fin - Racine - 1), 0, Nothing, REG_OPTION_NON_VOLATILE, KEY_ALL_ACCESS, 0, hKey, Disp)
        If Res = ERROR_SUCCESS Then
            Res = EcritureValeurReg(hKey, Mid(Name, Fin + 1), [Enum].Parse(GetType(RegTypeNames), Type), Value)
            RegCloseKey(hKey)
        End If
        If Res <> ERROR_SUCCESS Then Throw New System.ComponentModel.Win32Exception(Res)
    End Sub
End Class
