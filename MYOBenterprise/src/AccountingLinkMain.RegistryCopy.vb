' Copies a registry key tree, with its values and subkeys, to a new location, and can rename a key
' by copying it under a new name and then deleting the source tree. CopyKey opens the source,
' creates the destination and passes both to RecurseCopyKey, which walks the tree depth first.
' RenameSubKey depends on CopyKey finishing before it deletes anything.
Imports System.Xml.XPath

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    Private WithEvents MYOBTest_worker As System.ComponentModel.BackgroundWorker

    Public Function backup_registry()
        Return True
    End Function

    Public Function CopyKey(ByVal ParentKey As Microsoft.Win32.RegistryKey, ByVal NewParentKey As Microsoft.Win32.RegistryKey, ByVal keyNameToCopy As String, ByVal newKeyName As String)

        'Create new key
        Dim newKey As Microsoft.Win32.RegistryKey = NewParentKey.CreateSubKey(newKeyName)

        'Open key you want to copy
        Dim keyToCopy As Microsoft.Win32.RegistryKey = ParentKey.OpenSubKey(keyNameToCopy)

        RecurseCopyKey(keyToCopy, newKey)
        keyToCopy.Close()
        newKey.Close()

        Return True

    End Function

    Public Function RenameSubKey(ByVal ParentKey As Microsoft.Win32.RegistryKey, ByVal newParentKey As Microsoft.Win32.RegistryKey, ByVal subKeyName As String, ByVal newSubKeyName As String)

        CopyKey(ParentKey, newParentKey, subKeyName, newSubKeyName)

        ' The delete runs only after the copy returns. If the copy throws, the exception skips
        ' this line and the source tree stays in place.
        ParentKey.DeleteSubKeyTree(subKeyName)

        Return True

    End Function

    Public Function RecurseCopyKey(ByVal sourceKey As Microsoft.Win32.RegistryKey, ByVal destinationKey As Microsoft.Win32.RegistryKey)

        'Copy current level values
        For Each name As String In sourceKey.GetValueNames()

            ' DoNotExpandEnvironmentNames keeps a value such as %SystemRoot%\x unexpanded. With
            ' the kind read on the next line, SetValue writes back an expandable string rather
            ' than a fixed path.
            Dim objValue As Object = sourceKey.GetValue(name, Nothing, Microsoft.Win32.RegistryValueOptions.DoNotExpandEnvironmentNames)
            Dim valKind As Microsoft.Win32.RegistryValueKind = sourceKey.GetValueKind(name)
            destinationKey.SetValue(name, objValue, valKind)
        Next

        'Recurse through subkeys - current level subkeys
        For Each keyNames As String In sourceKey.GetSubKeyNames()
            Dim subSourceKey As Microsoft.Win32.RegistryKey = sourceKey.OpenSubKey(keyNames)
            Dim subDestinationKey As Microsoft.Win32.RegistryKey = destinationKey.CreateSubKey(keyNames)


            ' Each subkey is copied completely before its two handles are closed, so the number of
            ' open handles grows only with the depth of the tree.
            RecurseCopyKey(subSourceKey, subDestinationKey)
            subSourceKey.Close()
            subDestinationKey.Close()
        Next

        Return True

    End Function

End Class
