' Reads, writes and deletes string values under HKEY_LOCAL_MACHINE for the startup checks. GetReg
' returns "" for a missing key, a missing value or an empty value, so callers test for "". SetReg
' creates the key when it is absent.
Option Explicit On

Imports Microsoft.Win32


Module RegAccess
    Public Function GetReg(ByRef key As String, ByRef nm As String) As String
        'パスKEY:key,キーName:nmのReg値の読込
        Dim reg As RegistryKey, strBuffer As String, value As String
        '　キー情報の読込(レジストリのlocalMACHINE)
        reg = Registry.LocalMachine.OpenSubKey(key, False)
        strBuffer = ""
        If reg Is Nothing Then
            'Reg情報が存在しない場合は""を返す。
        Else
            'Reg情報が見つかった場合
            value = reg.GetValue(nm)
            If value <> Nothing Then
                strBuffer = value
            End If
            'キーをクローズ（閉じる）
            reg.Close()
        End If
        GetReg = strBuffer
    End Function

    Public Function SetReg(ByRef key As String, ByRef nm As String, ByRef data As String) As Boolean
        'パスKEY:key,キーName:nmのReg値に値dataをセット
        Dim reg As RegistryKey
        'キーを指定して開く(無ければ作成)
        reg = Registry.LocalMachine.CreateSubKey(key)
        '値の書き込み
        reg.SetValue(nm, data)
        SetReg = True
        'キーをクローズ（閉じる）
        reg.Close()
    End Function

    Public Function DeleteReg(ByRef key As String, ByRef nm As String) As Boolean
        'パスKEY:key,キーName:nmのReg値を削除
        Dim reg As RegistryKey
        'キーを指定して開く
        reg = Registry.LocalMachine.OpenSubKey(key, True)
        ' A missing key leaves nothing to delete.
        If reg Is Nothing Then Return True
        reg.DeleteValue(nm, False)
        ' Also deletes a subkey with the same name. Passing False makes both deletes do nothing
        ' when the item is absent, instead of throwing.
        reg.DeleteSubKey(nm, False)
        DeleteReg = True
        'キーをクローズ（閉じる）
        reg.Close()
    End Function
End Module
