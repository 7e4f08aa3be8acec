' Adds and removes per-file-type entries in the Windows right-click menu by writing under
' HKEY_CLASSES_ROOT. Each entry lives at <fileType>\shell\<shellKeyName>. Rejestruj writes the
' entry's caption and command, Rejestruj_ico adds an icon value to the same key, and UsunRejestr
' deletes the key along with everything below it.
Imports Microsoft.Win32
Imports System.Security

Public Class Shell_context

    Public Sub Rejestruj(ByVal fileType As String, ByVal shellKeyName As String, ByVal menuText As String, ByVal menuCommand As String)
        Debug.Assert(fileType IsNot Nothing, shellKeyName IsNot Nothing, menuText IsNot Nothing, menuCommand IsNot Nothing)

        ' For fileType "txtfile" and shellKeyName "Backup" this gives txtfile\shell\Backup; all
        ' three methods build the path the same way, so they must get identical arguments to act
        ' on one entry.
        Dim menuItemRegPath As String = String.Format("{0}\shell\{1}", fileType, shellKeyName)

        Using menuItemKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(menuItemRegPath)
            menuItemKey.SetValue(Nothing, menuText)
        End Using

        ' The default value of this command subkey is the command line the shell runs when the
        ' menu item is chosen.
        Using commandKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(String.Format("{0}\command", menuItemRegPath))
            commandKey.SetValue(Nothing, menuCommand)
        End Using
    End Sub

    Public Sub UsunRejestr(ByVal fileType As String, ByVal shellKeyName As String)
        Debug.Assert(fileType IsNot Nothing, shellKeyName IsNot Nothing)

        Dim menuItemRegPath As String = String.Format("{0}\shell\{1}", fileType, shellKeyName)
        ' Also removes the command subkey and any Icon value, and raises an error if the entry was
        ' never created.
        Registry.ClassesRoot.DeleteSubKeyTree(menuItemRegPath)
    End Sub

    ' rejestruje ikony pokazywane w menu right-click
    Public Sub Rejestruj_ico(ByVal fileType As String, ByVal shellKeyName As String, ByVal menuText As String)
        Debug.Assert(fileType IsNot Nothing, shellKeyName IsNot Nothing, menuText IsNot Nothing)

        Dim menuItemRegPath As String = String.Format("{0}\shell\{1}", fileType, shellKeyName)

        Using menuItemKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(menuItemRegPath)
            menuItemKey.SetValue("Icon", menuText)
        End Using
    End Sub

End Class
