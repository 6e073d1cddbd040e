''' <summary>
''' Registry helpers on key paths such as "HKLM\SOFTWARE\Microsoft" (a trailing "\" is allowed).
''' A Boolean call returns False and any other Nothing where the root is unknown, the key does
''' not open or the registry raises an error: no exception leaves this class.
''' </summary>
Public Class Reg

    ''' <summary>
    ''' Opens a key path, creating it where Create is True. Nothing for an unknown root.
    ''' </summary>
    Private Shared Function OpenKey(ByVal KeyPath As String, ByVal Writable As Boolean, ByVal Create As Boolean) As RegistryKey
        Dim Parts() As String = KeyPath.TrimEnd("\"c).Split(New Char() {"\"c}, 2)
        Dim Root As RegistryKey
        Select Case Reg_LittleName(Parts(0))
            Case "HKLM"
                Root = Registry.LocalMachine
            Case "HKCU"
                Root = Registry.CurrentUser
            Case "HKCR"
                Root = Registry.ClassesRoot
            Case "HKU"
                Root = Registry.Users
            Case "HKCC"
                Root = Registry.CurrentConfig
            Case Else
                Return Nothing
        End Select
        If Parts.Length = 1 Then Return Root
        If Create Then Return Root.CreateSubKey(Parts(1))
        Return Root.OpenSubKey(Parts(1), Writable)
    End Function

    ''' <summary>
    ''' Runs Action on the opened key. Failed where the root is unknown, the key does not open or
    ''' the registry raises an error.
    ''' </summary>
    Private Shared Function OnKey(Of T)(ByVal KeyPath As String, ByVal Writable As Boolean, ByVal Failed As T, ByVal Action As Func(Of RegistryKey, T), Optional ByVal Create As Boolean = False) As T
        Try
            Using Key As RegistryKey = OpenKey(KeyPath, Writable, Create)
                If Key Is Nothing Then Return Failed
                Return Action(Key)
            End Using
        Catch
            Return Failed
        End Try
    End Function

    Public Shared Function Reg_KeyExist(ByVal KeyPath As String) As Boolean
        Return OnKey(KeyPath, False, False, Function(Key) True)
    End Function

    Public Shared Function Reg_ValueExist(ByVal KeyPath As String, ByVal ValueName As String) As Boolean
        Return OnKey(KeyPath, False, False, Function(Key) Key.GetValue(ValueName) IsNot Nothing)
    End Function

    Public Shared Function Reg_SetOrCreateValue(ByVal KeyPath As String, ByVal ValueName As String, ByVal Data As Object, ByVal Kind As RegistryValueKind) As Boolean
        Return OnKey(KeyPath, True, False,
            Function(Key)
                Key.SetValue(ValueName, Data, Kind)
                Return True
            End Function, True)
    End Function

    Public Shared Function Reg_CreateSubKey(ByVal KeyPath As String, ByVal SubKeyName As String) As Boolean
        Return OnKey(KeyPath, True, False,
            Function(Key)
                Key.CreateSubKey(SubKeyName).Close()
                Return True
            End Function)
    End Function

    ''' <summary>
    ''' The value's data. DoNotExpand keeps the %VARIABLES% of an ExpandString as stored; AsString
    ''' gives text: a MultiString's strings joined by vbCrLf, Binary as hex bytes, others by CStr.
    ''' </summary>
    Public Shared Function Reg_GetDataValue(ByVal KeyPath As String, ByVal ValueName As String, ByVal DoNotExpand As Boolean, ByVal AsString As Boolean) As Object
        Return OnKey(Of Object)(KeyPath, False, Nothing,
            Function(Key)
                Dim Data As Object = Key.GetValue(ValueName, Nothing, If(DoNotExpand, RegistryValueOptions.DoNotExpandEnvironmentNames, RegistryValueOptions.None))
                If Not AsString OrElse Data Is Nothing Then Return Data
                If TypeOf Data Is String() Then Return Join(DirectCast(Data, String()), vbCrLf)
                If TypeOf Data Is Byte() Then Return BitConverter.ToString(DirectCast(Data, Byte()))
                Return CStr(Data)
            End Function)
    End Function

    Public Shared Function Reg_GetListValueName(ByVal KeyPath As String, ByVal Separator As String) As String
        Return OnKey(KeyPath, False, Nothing, Function(Key) Join(Key.GetValueNames(), Separator))
    End Function

    ''' <summary>
    ''' The value's RegistryValueKind, or its name ("DWord") where AsName is True; Nothing where the
    ''' value is missing.
    ''' </summary>
    Public Shared Function Reg_GetValueKind(ByVal KeyPath As String, ByVal ValueName As String, ByVal AsName As Boolean) As Object
        Return OnKey(Of Object)(KeyPath, False, Nothing,
            Function(Key)
                If Key.GetValue(ValueName) Is Nothing Then Return Nothing
                Dim Kind As RegistryValueKind = Key.GetValueKind(ValueName)
                If AsName Then Return Kind.ToString()
                Return Kind
            End Function)
    End Function

    Public Shared Function Reg_GetSubKeyNames(ByVal KeyPath As String, ByVal Separator As String) As String
        Return OnKey(KeyPath, False, Nothing, Function(Key) Join(Key.GetSubKeyNames(), Separator))
    End Function

    Public Shared Function Reg_DeleteValue(ByVal KeyPath As String, ByVal ValueName As String) As Boolean
        Return OnKey(KeyPath, True, False,
            Function(Key)
                Key.DeleteValue(ValueName)
                Return True
            End Function)
    End Function

    ''' <summary>
    ''' Without Tree, deletes only a subkey that has no subkeys of its own; with Tree, the subkey
    ''' and all below it.
    ''' </summary>
    Public Shared Function Reg_DeleteSubKey(ByVal KeyPath As String, ByVal SubKeyName As String, ByVal Tree As Boolean) As Boolean
        Return OnKey(KeyPath, True, False,
            Function(Key)
                If Tree Then
                    Key.DeleteSubKeyTree(SubKeyName)
                Else
                    Key.DeleteSubKey(SubKeyName)
                End If
                Return True
            End Function)
    End Function

    ''' <summary>
    ''' The short name of a root's long name (HKEY_LOCAL_MACHINE gives HKLM); any other name comes
    ''' back as given.
    ''' </summary>
    Public Shared Function Reg_LittleName(ByVal RootName As String) As String
        Select Case RootName
            Case "HKEY_LOCAL_MACHINE"
                Return "HKLM"
            Case "HKEY_CURRENT_USER"
                Return "HKCU"
            Case "HKEY_CLASSES_ROOT"
                Return "HKCR"
            Case "HKEY_USERS"
                Return "HKU"
            Case "HKEY_CURRENT_CONFIG"
                Return "HKCC"
            Case Else
                Return RootName
        End Select
    End Function
End Class
