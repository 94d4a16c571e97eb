Namespace GeoTools
Module RegistryNative

    Friend DefaultPath As String = EmbeddedResources.GetString(63228)
    ''' <summary>
    ''' Array bounds are upper indexes. FirstIndexes therefore holds 21 entries, the same count as
    ''' NameTable and TypeTable, and SecondIndexes holds 11.
    ''' </summary>
    Friend FirstIndexes(20) As Integer
    Friend SecondIndexes(10) As Integer
    Friend NameTable As String() = New String() { _
        EmbeddedResources.GetString(63259), EmbeddedResources.GetString(63262), EmbeddedResources.GetString(49314), _
        EmbeddedResources.GetString(63265), EmbeddedResources.GetString(63268), EmbeddedResources.GetString(63268), _
        EmbeddedResources.GetString(51214), EmbeddedResources.GetString(1911), EmbeddedResources.GetString(44436), _
        EmbeddedResources.GetString(63271), EmbeddedResources.GetString(63265), EmbeddedResources.GetString(63262), _
        EmbeddedResources.GetString(63274), EmbeddedResources.GetString(63265), EmbeddedResources.GetString(49314), _
        EmbeddedResources.GetString(63259), EmbeddedResources.GetString(51214), EmbeddedResources.GetString(63274), _
        EmbeddedResources.GetString(63274), EmbeddedResources.GetString(63277), EmbeddedResources.GetString(63280)}
    Friend TypeTable As String() = New String() { _
        EmbeddedResources.GetString(63283), EmbeddedResources.GetString(63262), EmbeddedResources.GetString(63286), _
        EmbeddedResources.GetString(63265), EmbeddedResources.GetString(63289), EmbeddedResources.GetString(63274), _
        EmbeddedResources.GetString(49317), EmbeddedResources.GetString(49314), EmbeddedResources.GetString(63277), _
        EmbeddedResources.GetString(63292), EmbeddedResources.GetString(63295), EmbeddedResources.GetString(63262), _
        EmbeddedResources.GetString(63289), EmbeddedResources.GetString(63298), EmbeddedResources.GetString(1911), _
        EmbeddedResources.GetString(63259), EmbeddedResources.GetString(63271), EmbeddedResources.GetString(63301), _
        EmbeddedResources.GetString(63304), EmbeddedResources.GetString(63277), EmbeddedResources.GetString(63307)}

    ''' <summary>
    ''' Predefined root keys. Written as &amp;H8000000x in an Integer they are negative, which
    ''' matches the signed 32-bit hKey parameters below.
    ''' </summary>
    Public Const HKeyClassesRoot As Integer = &H80000000
    Public Const HKeyCurrentUser As Integer = &H80000001
    Public Const HKeyLocalMachine As Integer = &H80000002
    Public Const HKeyUsers As Integer = &H80000003
    Public Const AccessMask As Integer = 63
    Public Const ValueNone As Short = 0
    Public Const ValueOne As Integer = 1
    Public Const ValueTwo As Integer = 2
    Public Const ResultNone As Short = 0
    Public Const ResultOne As Short = 1

    ''' <summary>
    ''' The A aliases with Ansi marshal strings as ANSI. Handles are 32-bit Integers, so these
    ''' declarations assume a 32-bit process. lpcbValueName and lpcbData are in/out sizes and must
    ''' be reset before each call in an enumeration loop.
    ''' </summary>
    Public Declare Ansi Function RegEnumValue Lib "advapi32.dll" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByRef lpValueName As String, ByRef lpcbValueName As Integer, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As String, ByRef lpcbData As Integer) As Integer

    Public Declare Ansi Function RegOpenKeyEx Lib "advapi32" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByRef lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer

    ''' <summary>
    ''' cbData is a byte count, and for string data it includes the terminating null.
    ''' </summary>
    Public Declare Ansi Function RegSetValueEx Lib "advapi32" Alias "RegSetValueExA" (ByVal hKey As Integer, ByRef lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef szData As String, ByVal cbData As Integer) As Integer

    ''' <summary>
    ''' Every handle from RegOpenKeyEx or RegCreateKeyEx needs one matching RegCloseKey. These calls
    ''' return 0 on success.
    ''' </summary>
    Public Declare Ansi Function RegCloseKey Lib "advapi32" Alias "RegCloseKey" (ByVal hKey As Integer) As Integer

    Public Declare Ansi Function RegCreateKeyEx Lib "advapi32" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByRef lpSubKey As String, ByVal Reserved As Integer, ByRef lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer

    ''' <summary>
    ''' nLength must be set to the structure size before the structure is passed.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecurityDescriptor As Integer
        Public bInheritHandle As Boolean
    End Structure

End Module
End Namespace
