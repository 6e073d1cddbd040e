Imports RegControl

''' <summary>
''' Each test works on a key of its own under HKCU\Software, created here and removed afterwards.
''' </summary>
Public Class RegTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh GUID per test class instance keeps each test's key apart, and format "N" gives 32
    ''' hex digits with no hyphens, so the path's only separators are the backslashes in the
    ''' literal.
    ''' </summary>
    Private ReadOnly SubPath As String = "Software\RegControlTests\" & Guid.NewGuid().ToString("N")
    ''' <summary>
    ''' The same key with its root prefix, for calls through Reg; SubPath is used for direct calls
    ''' on Registry.CurrentUser.
    ''' </summary>
    Private ReadOnly KeyPath As String = "HKCU\" & SubPath
    ''' <summary>
    ''' Opened writable here so tests can seed values and check Reg's effects without going through
    ''' Reg itself.
    ''' </summary>
    Private ReadOnly Key As RegistryKey = Registry.CurrentUser.CreateSubKey(SubPath)

    ''' <summary>
    ''' Closes the handle before the key and everything the test added below it are deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Key.Close()
        Registry.CurrentUser.DeleteSubKeyTree(SubPath)
    End Sub

    <Fact>
    Public Sub KeyExist_TakesShortAndLongRoots()
        ' OpenKey trims the trailing "\" before splitting.
        Assert.True(Reg.Reg_KeyExist(KeyPath & "\"))
        Assert.True(Reg.Reg_KeyExist("HKEY_CURRENT_USER\" & SubPath))
        ' A root alone splits into one part, so OpenKey hands back the root key itself.
        Assert.True(Reg.Reg_KeyExist("HKCU"))
    End Sub

    <Fact>
    Public Sub ValueExist_FindsValue()
        Key.SetValue("Test", "x")
        Assert.True(Reg.Reg_ValueExist(KeyPath, "Test"))
    End Sub

    <Fact>
    Public Sub SetOrCreateValue_CreatesPathAndStoresKind()
        ' Create is True, so A\B is made on the way; the text "123" is stored as the DWord 123.
        Assert.True(Reg.Reg_SetOrCreateValue(KeyPath & "\A\B\", "Test", "123", RegistryValueKind.DWord))
        Using Created As RegistryKey = Key.OpenSubKey("A\B")
            Assert.Equal(123, Created.GetValue("Test"))
            Assert.Equal(RegistryValueKind.DWord, Created.GetValueKind("Test"))
        End Using
    End Sub

    <Fact>
    Public Sub CreateSubKey_CreatesUnderKey()
        Assert.True(Reg.Reg_CreateSubKey(KeyPath, "New"))
        Assert.True(Reg.Reg_KeyExist(KeyPath & "\New"))
    End Sub

    <Fact>
    Public Sub GetDataValue_GivesData()
        Key.SetValue("Test", 123, RegistryValueKind.DWord)
        Assert.Equal(123, Reg.Reg_GetDataValue(KeyPath, "Test", False, False))
        ' With AsString the Integer 123 goes through CStr and comes back as "123".
        Assert.Equal("123", Reg.Reg_GetDataValue(KeyPath, "Test", False, True))
    End Sub

    <Fact>
    Public Sub GetDataValue_ExpandsAndFormatsAsAsked()
        ' The variable is set in this process so the ExpandString read below can expand it.
        Environment.SetEnvironmentVariable("REGCONTROL_TEST", "abc")
        Key.SetValue("Expand", "%REGCONTROL_TEST%\x", RegistryValueKind.ExpandString)
        Key.SetValue("Multi", New String() {"a", "b"}, RegistryValueKind.MultiString)
        Key.SetValue("Bin", New Byte() {1, 171}, RegistryValueKind.Binary)
        Assert.Equal("abc\x", Reg.Reg_GetDataValue(KeyPath, "Expand", False, False))
        Assert.Equal("%REGCONTROL_TEST%\x", Reg.Reg_GetDataValue(KeyPath, "Expand", True, False))
        Assert.Equal("a" & vbCrLf & "b", Reg.Reg_GetDataValue(KeyPath, "Multi", False, True))
        ' Bytes 1 and 171 format as "01-AB", because 171 is hex AB.
        Assert.Equal("01-AB", Reg.Reg_GetDataValue(KeyPath, "Bin", False, True))
    End Sub

    <Fact>
    Public Sub GetListValueName_JoinsNames()
        Key.SetValue("A", "1")
        Key.SetValue("B", "2")
        ' Value names come in no set order, so they are split on a separator that neither name
        ' holds and sorted before comparing.
        Dim Names() As String = Split(Reg.Reg_GetListValueName(KeyPath, "/-/"), "/-/")
        Array.Sort(Names)
        Assert.Equal({"A", "B"}, Names)
    End Sub

    <Fact>
    Public Sub GetValueKind_GivesKindOrName()
        Key.SetValue("Test", 123, RegistryValueKind.DWord)
        Assert.Equal(RegistryValueKind.DWord, Reg.Reg_GetValueKind(KeyPath, "Test", False))
        Assert.Equal("DWord", Reg.Reg_GetValueKind(KeyPath, "Test", True))
    End Sub

    <Fact>
    Public Sub GetSubKeyNames_JoinsNames()
        Key.CreateSubKey("1").Close()
        Key.CreateSubKey("2").Close()
        Dim Names() As String = Split(Reg.Reg_GetSubKeyNames(KeyPath, "---"), "---")
        Array.Sort(Names)
        Assert.Equal({"1", "2"}, Names)
    End Sub

    <Fact>
    Public Sub DeleteValue_RemovesValue()
        Key.SetValue("Test", "x")
        Assert.True(Reg.Reg_DeleteValue(KeyPath, "Test"))
        ' The test's own open handle sees the deletion made through a separate handle.
        Assert.Null(Key.GetValue("Test"))
    End Sub

    <Fact>
    Public Sub DeleteSubKey_RemovesLeafOrTree()
        Key.CreateSubKey("Leaf").Close()
        Key.CreateSubKey("Tree\Below").Close()
        Assert.True(Reg.Reg_DeleteSubKey(KeyPath, "Leaf", False))
        Assert.True(Reg.Reg_DeleteSubKey(KeyPath, "Tree", True))
        Assert.False(Reg.Reg_KeyExist(KeyPath & "\Leaf"))
        Assert.False(Reg.Reg_KeyExist(KeyPath & "\Tree"))
    End Sub

    <Fact>
    Public Sub LittleName_ShortensRootsOnly()
        Assert.Equal("HKLM", Reg.Reg_LittleName("HKEY_LOCAL_MACHINE"))
        Assert.Equal("HKCU", Reg.Reg_LittleName("HKEY_CURRENT_USER"))
        Assert.Equal("HKCR", Reg.Reg_LittleName("HKEY_CLASSES_ROOT"))
        Assert.Equal("HKU", Reg.Reg_LittleName("HKEY_USERS"))
        Assert.Equal("HKCC", Reg.Reg_LittleName("HKEY_CURRENT_CONFIG"))
        Assert.Equal("HKEY_USER", Reg.Reg_LittleName("HKEY_USER"))
    End Sub

    <Fact>
    Public Sub MissingKeyOrValue_GivesFalseOrNothing()
        Dim Missing As String = KeyPath & "\Missing"
        Assert.False(Reg.Reg_KeyExist(Missing))
        Assert.False(Reg.Reg_ValueExist(KeyPath, "Missing"))
        Assert.False(Reg.Reg_ValueExist(Missing, "Missing"))
        ' Reg_CreateSubKey opens its parent without Create, so a missing parent is not made and
        ' the call gives False.
        Assert.False(Reg.Reg_CreateSubKey(Missing, "New"))
        ' GetValue gives Nothing for a missing value, which is returned before any formatting.
        Assert.Null(Reg.Reg_GetDataValue(KeyPath, "Missing", False, True))
        Assert.Null(Reg.Reg_GetListValueName(Missing, "/-/"))
        Assert.Null(Reg.Reg_GetValueKind(KeyPath, "Missing", True))
        Assert.Null(Reg.Reg_GetSubKeyNames(Missing, "---"))
        ' Deleting a missing value or subkey raises an error in the registry calls, and OnKey
        ' turns that into False.
        Assert.False(Reg.Reg_DeleteValue(KeyPath, "Missing"))
        Assert.False(Reg.Reg_DeleteSubKey(KeyPath, "Missing", False))
        Assert.False(Reg.Reg_DeleteSubKey(KeyPath, "Missing", True))
    End Sub

    <Fact>
    Public Sub DeleteSubKey_WithoutTreeKeepsKeyWithSubkeys()
        Key.CreateSubKey("Tree\Below").Close()
        ' DeleteSubKey raises an error on a key that has subkeys, so nothing is removed and the
        ' call gives False.
        Assert.False(Reg.Reg_DeleteSubKey(KeyPath, "Tree", False))
        Assert.True(Reg.Reg_KeyExist(KeyPath & "\Tree\Below"))
    End Sub

    <Fact>
    Public Sub SetOrCreateValue_RefusesDataTheKindCantTake()
        ' "abc" cannot convert to a DWord, so SetValue raises an error that OnKey turns into
        ' False.
        Assert.False(Reg.Reg_SetOrCreateValue(KeyPath, "Test", "abc", RegistryValueKind.DWord))
    End Sub

    <Fact>
    Public Sub UnknownRoot_GivesFalseOrNothing()
        Assert.False(Reg.Reg_KeyExist("HKEY_USER\Software"))
        ' An unknown root makes OpenKey return Nothing before any key is created.
        Assert.False(Reg.Reg_SetOrCreateValue("HKXX\Software", "Test", "1", RegistryValueKind.String))
        Assert.Null(Reg.Reg_GetDataValue("HKXX\Software", "Test", False, False))
    End Sub
End Class
