' Wraps the ANSI advapi32 registry functions so callers can create and delete keys, delete values,
' and read or write values as strings under one of the predefined roots in T_KeyClasses. Most
' routines open or create a handle relative to the root, make one API call, and close the handle
' before returning. Only GetRegValue and SetRegValue report results. Reads go through a fixed
' 1024-character null buffer and decode REG_SZ or little-endian REG_DWORD data. Writes first query
' the existing value's type and encode the new text to match it.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Module Registry

    ''' <summary>
    ''' Mirrors the Win32 layout. CreateRegistryKey passes an uninitialised instance, so all three
    ''' fields are zero.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As Integer
        Dim bInheritHandle As Integer
    End Structure

    Private Const SYNCHRONIZE As Integer = &H100000
    Private Const STANDARD_RIGHTS_ALL As Integer = &H1F0000

    Private Const KEY_QUERY_VALUE As Integer = &H1
    Private Const KEY_SET_VALUE As Integer = &H2
    Private Const KEY_CREATE_LINK As Integer = &H20
    Private Const KEY_CREATE_SUB_KEY As Integer = &H4
    Private Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
    Private Const KEY_EVENT As Integer = &H1
    Private Const KEY_NOTIFY As Integer = &H10

    Private Const READ_CONTROL As Integer = &H20000

    Private Const STANDARD_RIGHTS_READ As Integer = &H20000
    Private Const STANDARD_RIGHTS_WRITE As Integer = &H20000

    Private Const KEY_ALL_ACCESS As Boolean = True

    ''' <summary>
    ''' Works out to &amp;H20000 Or &amp;H1 Or &amp;H8 Or &amp;H10 = &amp;H20019; the SYNCHRONIZE
    ''' mask clears nothing here.
    ''' </summary>
    Private Const KEY_READ As Integer = (STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not SYNCHRONIZE)

    Private Const KEY_EXECUTE As Boolean = True

    ''' <summary>
    ''' Works out to &amp;H20000 Or &amp;H2 Or &amp;H4 = &amp;H20006, again unchanged by the
    ''' SYNCHRONIZE mask.
    ''' </summary>
    Private Const KEY_WRITE As Integer = (STANDARD_RIGHTS_WRITE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY) And (Not SYNCHRONIZE)

    ''' <summary>
    ''' The "A" aliases select the ANSI entry points, so String arguments, including the data
    ''' buffers, are marshalled as single-byte text.
    ''' </summary>
    Private Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
    Private Declare Function RegDeleteValue Lib "advapi32.dll" Alias "RegDeleteValueA" (ByVal hKey As Integer, ByVal lpValueName As String) As Integer
    Private Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
    Private Declare Function RegDeleteKey Lib "advapi32.dll" Alias "RegDeleteKeyA" (ByVal hKey As Integer, ByVal lpSubKey As String) As Integer

    ' ---------------------------
    ' the various  HK_* contants
    ' ---------------------------
    Public Enum T_KeyClasses
        ''' <summary>
        ''' These are the predefined root handles, passed straight to the API as the hKey argument.
        ''' </summary>
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_CONFIG = &H80000005
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
    End Enum
    Private Const REG_CREATED_NEW_KEY As Integer = &H1 ' New Registry Key created
    Private Const REG_NOTIFY_CHANGE_ATTRIBUTES As Integer = &H2
    Private Const REG_NOTIFY_CHANGE_LAST_SET As Integer = &H4
    Private Const REG_NOTIFY_CHANGE_NAME As Integer = &H1
    Private Const REG_NOTIFY_CHANGE_SECURITY As Integer = &H8
    Private Const REG_OPTION_BACKUP_RESTORE As Integer = 4
    Private Const REG_OPTION_CREATE_LINK As Integer = 2
    Private Const REG_OPTION_NON_VOLATILE As Integer = 0
    Private Const REG_OPTION_RESERVED As Integer = 0
    Private Const REG_OPTION_VOLATILE As Integer = 1
    Private Const REG_LEGAL_CHANGE_FILTER As Boolean = REG_NOTIFY_CHANGE_NAME Or REG_NOTIFY_CHANGE_ATTRIBUTES Or REG_NOTIFY_CHANGE_LAST_SET Or REG_NOTIFY_CHANGE_SECURITY
    Private Const REG_LEGAL_OPTION As Boolean = REG_OPTION_RESERVED Or REG_OPTION_NON_VOLATILE Or REG_OPTION_VOLATILE Or REG_OPTION_CREATE_LINK Or REG_OPTION_BACKUP_RESTORE
    ' --------------------------------------
    '  possible REG_* datatypes supported
    ' --------------------------------------
    Private Const REG_BINARY As Short = 3 '        Free Form Binary
    ''' <summary>
    ''' REG_DWORD and REG_DWORD_LITTLE_ENDIAN share the value 4; GetRegValue and SetRegValue decode
    ''' or encode only REG_SZ and REG_DWORD.
    ''' </summary>
    Private Const REG_DWORD As Short = 4 '       32-bit number
    Private Const REG_DWORD_BIG_ENDIAN As Short = 5 '        32-bit number
    Private Const REG_DWORD_LITTLE_ENDIAN As Short = 4 '        32-bit number
    Private Const REG_EXPAND_SZ As Short = 2 '        Unicode nul terminated string
    Private Const REG_FULL_RESOURCE_DESCRIPTOR As Short = 9 '        Resource list in the resource map
    Private Const REG_LINK As Short = 6 '        Symbolic Link (unicode)
    Private Const REG_MULTI_SZ As Short = 7 '        Multiple Unicode strings
    Private Const REG_NONE As Short = 0 '        No value type
    Private Const REG_SZ As Short = 1 '        Unicode nul terminated string

    ' --------------------------
    ' public function prototypes
    ' --------------------------
    Public Sub DeleteRegistryKey(ByRef rClass As T_KeyClasses, ByRef Path As String)
        Dim lRetVal As Integer

        ' Deletes the subkey relative to the root without opening a handle; the return code is
        ' discarded, so callers learn nothing about the outcome.
        lRetVal = RegDeleteKey(rClass, Path)
    End Sub

    Public Sub DeleteValue(ByRef rClass As T_KeyClasses, ByRef Path As String, ByRef sKey As String)
        Dim hKey As Integer
        Dim lRetVal As Integer

        ' Return codes are overwritten without being checked, so the sub reports nothing back to
        ' its caller.
        lRetVal = RegOpenKeyEx(rClass, Path, 0, KEY_WRITE, hKey)
        lRetVal = RegDeleteValue(hKey, sKey)
        RegCloseKey(hKey)
    End Sub

    Public Sub CreateRegistryKey(ByRef rClass As T_KeyClasses, ByRef Path As String)
        Dim hNewKey As Integer ' handle to the new key
        Dim lDisposition As Integer ' disposition returned by RegCreateKeyEx
        Dim lRetVal As Integer ' result of the RegCreateKeyEx
        Dim sa As SECURITY_ATTRIBUTES ' SECURITY_ATTRIBUTES structure

        ' RegCreateKeyEx opens the key if it already exists and creates it otherwise; the handle
        ' is closed at once because only the key's existence matters here.
        lRetVal = RegCreateKeyEx(rClass, Path, 0, "", 0, KEY_WRITE, sa, hNewKey, lDisposition)
        RegCloseKey(hNewKey)
    End Sub

    Public Function GetRegValue(ByRef KeyRoot As T_KeyClasses, ByRef Path As String, ByRef sKey As String) As String
        Dim hKey As Integer
        Dim lonDataBuffer As Integer
        Dim lonValueType As Integer
        Dim lRetVal As Integer
        Dim strBuffer As String
        Dim lDataBufferSize As Integer
        Dim StartChar As Short
        Dim sTmp As String

        sTmp = ""


        lRetVal = RegOpenKeyEx(KeyRoot, Path, 0, KEY_READ, hKey)

        If lRetVal = 0 Then
            ' lDataBufferSize is both input and output: it carries the 1024-byte capacity in and
            ' the number of bytes written out. A larger value makes the query fail, and the
            ' function returns "".
            strBuffer = StrDup(1024, Chr(0))

            lDataBufferSize = 1024

            lRetVal = RegQueryValueEx(hKey, sKey, 0, lonValueType, strBuffer, lDataBufferSize)

            If lRetVal = 0 Then

                ' A string's size includes its terminating null, so the last character is dropped:
                ' "abc" returns size 4, Mid at 4 is Chr(0), and Left keeps 3. A DWORD whose high
                ' byte is zero is also cut to three bytes.
                If lDataBufferSize > 0 AndAlso Asc(Mid(strBuffer, lDataBufferSize, 1)) = 0 Then
                    strBuffer = Left(strBuffer, lDataBufferSize - 1)
                Else
                    strBuffer = Left(strBuffer, lDataBufferSize)
                End If

                ' Types other than REG_SZ and REG_DWORD leave sTmp empty, so they return "" even
                ' when the query succeeds.
                Select Case lonValueType

                    Case REG_SZ
                        sTmp = strBuffer

                    Case REG_DWORD

                        ' Walks the bytes from last to first, turning little-endian data into
                        ' big-endian hex with two digits per byte. For 258, stored as 02 01 00 00
                        ' and trimmed to three bytes, the result is "000102".
                        For StartChar = Len(strBuffer) To 1 Step -1
                            sTmp = sTmp & Right("0" & Hex(Asc(Mid(strBuffer, StartChar, 1))), 2)
                        Next
                        ' The hex digits, prefixed with &h, are passed to Support.Format to
                        ' produce the returned text.
                        sTmp = Support.Format("&h" & sTmp)

                End Select

                GetRegValue = sTmp
                RegCloseKey(hKey)
                Exit Function
            End If
        End If

        ' Reached when the open or the query fails; this "" cannot be told apart from an empty
        ' stored value.
        GetRegValue = ""
        RegCloseKey(hKey)
    End Function

    Public Function SetRegValue(ByRef KeyRoot As T_KeyClasses, ByRef Path As String, ByRef sKey As String, ByRef NewValue As String) As Boolean
        Dim lRetVal As Integer
        Dim hKey As Integer
        Dim lValueType As Integer
        Dim StartChar As Short
        Dim Temp As Integer
        Dim sTmp As String
        Dim lDataBufferSize As Integer

        lRetVal = RegOpenKeyEx(KeyRoot, Path, 0, KEY_WRITE, hKey)

        If lRetVal = 0 Then
            sTmp = StrDup(1024, Chr(0))
            lDataBufferSize = 1024

            ' Queries only to learn the existing value's type; the data read into sTmp is replaced
            ' below.
            lRetVal = RegQueryValueEx(hKey, sKey, 0, lValueType, sTmp, lDataBufferSize)

            Select Case lRetVal
                ' A query result equal to this constant's value 2 makes the value be written as
                ' REG_SZ. A result of 0 keeps the stored type, and any other code goes to
                ' SetError.
                Case REG_NOTIFY_CHANGE_ATTRIBUTES
                    lValueType = REG_SZ
                Case 0
                Case Else
                    GoTo SetError
            End Select

            Select Case lValueType
                Case REG_SZ
                    sTmp = NewValue
                Case REG_DWORD
                    ' Val parses the text, and the loop emits four bytes, lowest first: "258"
                    ' becomes Chr(2), Chr(1), Chr(0), Chr(0).
                    Temp = CInt(Val(NewValue))
                    sTmp = ""
                    For StartChar = 0 To 3
                        sTmp = sTmp & Chr(Temp And &HFF)
                        Temp = Temp >> 8
                    Next
            End Select

            ' The size is the string's character length, which is 4 for the DWORD encoding and the
            ' text length for REG_SZ.
            lDataBufferSize = Len(sTmp)
            lRetVal = RegSetValueEx(hKey, sKey, 0&, lValueType, sTmp, lDataBufferSize)

            If lRetVal = 0 Then
                SetRegValue = True
                RegCloseKey(hKey)
                Exit Function
            End If
        End If

' Shared failure exit for open, query and write errors; it returns False and closes the handle.
SetError:

        SetRegValue = False
        RegCloseKey(hKey)

    End Function
End Module
