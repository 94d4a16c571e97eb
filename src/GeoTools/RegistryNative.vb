' Reads numeric settings from a per-user registry key through ANSI advapi32 declarations.
' FillValue calls ReadValues, which opens the key DefaultPath under HKEY_CURRENT_USER for reading,
' copies its values into a name-to-text dictionary and closes the key. FillValue then looks up
' each name of NameTable through NumberOf and stores the number at the same position of
' FirstIndexes. DefaultPath and the tables are filled from EmbeddedResources when the module is
' first used, so FillValue has to run before FirstIndexes holds stored numbers.
Namespace GeoTools
Module RegistryNative

    Friend DefaultPath As String = EmbeddedResources.GetString(63228)
    ''' <summary>
    ''' Twenty-one entries (indexes 0 to 20), one for each NameTable name. FillValue overwrites
    ''' every entry and leaves 0 where no number is stored.
    ''' </summary>
    Friend FirstIndexes(20) As Integer
    Friend SecondIndexes(10) As Integer
    ''' <summary>
    ''' FillValue uses these value names by position, so NameTable(i) feeds FirstIndexes(i). This
    ''' table needs at least as many entries as FirstIndexes, and both hold 21. Repeated ids give
    ''' repeated names, and those positions then receive the same number.
    ''' </summary>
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
    ''' Predefined root key handles in the form the native registry calls expect. Of these,
    ''' ReadValues uses only HKeyCurrentUser.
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
    ''' The ANSI ByRef String parameters let the call write the value name and data into
    ''' preallocated buffers. The two count arguments go in as buffer sizes and come back as the
    ''' lengths that were written.
    ''' </summary>
    Public Declare Ansi Function RegEnumValue Lib "advapi32.dll" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByRef lpValueName As String, ByRef lpcbValueName As Integer, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As String, ByRef lpcbData As Integer) As Integer

    Public Declare Ansi Function RegOpenKeyEx Lib "advapi32" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByRef lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer

    Public Declare Ansi Function RegSetValueEx Lib "advapi32" Alias "RegSetValueExA" (ByVal hKey As Integer, ByRef lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef szData As String, ByVal cbData As Integer) As Integer

    Public Declare Ansi Function RegCloseKey Lib "advapi32" Alias "RegCloseKey" (ByVal hKey As Integer) As Integer

    Public Declare Ansi Function RegCreateKeyEx Lib "advapi32" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByRef lpSubKey As String, ByVal Reserved As Integer, ByRef lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer

    ''' <summary>
    ''' This layout is passed to RegCreateKeyEx, so the field order and types must match the native
    ''' structure.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecurityDescriptor As Integer
        Public bInheritHandle As Boolean
    End Structure

    ''' <summary>
    ''' Fills FirstIndexes: entry i is the number stored under the value named NameTable(i) of the
    ''' key DefaultPath under HKEY_CURRENT_USER. Without that key, or where the native calls fail,
    ''' the entries stay 0. Nothing is written.
    ''' </summary>
    Public Sub FillValue()
        Dim values As Dictionary(Of String, String) = ReadValues()
        For i As Integer = 0 To FirstIndexes.Length - 1
            ' Example: if the key holds a value named NameTable(3) with the text "42",
            ' FirstIndexes(3) becomes 42. A missing name, or text such as "4x", gives 0.
            FirstIndexes(i) = NumberOf(values, NameTable(i))
        Next
    End Sub

    ''' <summary>The number stored under sName, 0 when absent or not a number.</summary>
    Friend Function NumberOf(ByVal values As Dictionary(Of String, String), ByVal sName As String) As Integer
        Dim sData As String = Nothing
        Dim iValue As Integer
        ' TryGetValue handles a missing name, and Integer.TryParse handles non-numeric or
        ' out-of-range text, so neither throws. Both cases fall through to 0.
        If values.TryGetValue(sName, sData) AndAlso Integer.TryParse(sData, iValue) Then Return iValue
        Return 0
    End Function

    ''' <summary>
    ''' The string values of the key DefaultPath under HKEY_CURRENT_USER, read through the
    ''' declarations above. Empty when the key is absent or empty, or when the native calls fail
    ''' (there is no advapi32 under Mono). The key is only opened for reading.
    ''' </summary>
    Friend Function ReadValues() As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        ' With no key path there is nothing to open, so the empty dictionary is returned before
        ' any native call.
        If DefaultPath = "" Then Return values
        Dim hKey As Integer
        Try
            ' A nonzero status means the key was not opened. Returning here skips the inner
            ' Finally, so RegCloseKey runs only on a handle that was actually opened.
            If RegOpenKeyEx(HKeyCurrentUser, DefaultPath, 0, KeyRead, hKey) <> 0 Then Return values
            Try
                Dim index As Integer = 0
                Do
                    ' The buffers and sizes are reset on every pass because RegEnumValue lowers
                    ' cbName and cbData to the lengths it wrote, and the next call needs the full
                    ' sizes again.
                    Dim sName As String = New String(" "c, 256)
                    Dim sData As String = New String(" "c, 1024)
                    Dim cbName As Integer = 256
                    Dim cbData As Integer = 1024
                    Dim iType As Integer
                    ' Any nonzero status, including the one for no more values, ends the
                    ' enumeration. Values read before that point are kept.
                    If RegEnumValue(hKey, index, sName, cbName, 0, iType, sData, cbData) <> 0 Then Exit Do
                    ' cbName is the name length without its terminator. For string data, cbData
                    ' includes the trailing null, so one is subtracted, and Math.Max keeps an
                    ' empty value at length 0. Example: a name "Size" (cbName 4) with data "12"
                    ' (cbData 3) stores "Size" -> "12". A repeated name overwrites the earlier
                    ' text.
                    values(Left(sName, cbName)) = Left(sData, Math.Max(cbData - 1, 0))
                    index += 1
                Loop
            Finally
                ' This Finally runs even when enumeration throws, so the opened handle is released
                ' either way.
                RegCloseKey(hKey)
            End Try
        Catch ex As Exception
            ' DllNotFoundException or EntryPointNotFoundException where advapi32 is absent.
        End Try
        Return values
    End Function

    ''' <summary>KEY_READ access for RegOpenKeyEx.</summary>
    Private Const KeyRead As Integer = &H20019

End Module
End Namespace
