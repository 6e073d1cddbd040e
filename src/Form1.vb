' Runs a step-by-step exercise of the RegControl Reg helpers from one button, against the Run key
' under HKLM. Each click raises Counter and runs the matching step, then shows the helper's result
' in a message box. Later steps depend on earlier ones: they read and delete the Test value and
' the MyNewSubKey tree that steps 3 and 5 create. So the steps are meant to be clicked in order.
Imports RegControl

Public Class Form1
    ''' <summary>
    ''' Holds which step the next click runs and keeps its value between clicks; Case Else sets it
    ''' back to 0.
    ''' </summary>
    Dim Counter As Short = 0

    Private Sub BtTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtTest.Click
        Counter += 1
        BtTest.Text = "Test : " & CStr(Counter)

        ' Counter is numeric while the cases are string literals, so each case is converted for
        ' comparison: Counter = 1 matches "1".
        Select Case Counter
            Case "1"
                MsgBox(Reg.Reg_KeyExist("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"))
            Case "2"
                MsgBox(Reg.Reg_ValueExist("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "Test"))
            Case "3"
                ' Step 3 creates the Test value, which steps 4, 6 and 8 read and step 10 deletes.
                MsgBox(Reg.Reg_SetOrCreateValue("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "Test", "123", Microsoft.Win32.RegistryValueKind.DWord))
            Case "4"
                MsgBox(Reg.Reg_ValueExist("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "Test"))
            Case "5"
                ' MyNewSubKey must exist before its children 1, 2 and 3 are added, and steps 9 and
                ' 11 to 14 work on this tree.
                MsgBox(Reg.Reg_CreateSubKey("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "MyNewSubKey"))
                Reg.Reg_CreateSubKey("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\MyNewSubKey", "1")
                Reg.Reg_CreateSubKey("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\MyNewSubKey", "2")
                Reg.Reg_CreateSubKey("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\MyNewSubKey", "3")
            Case "6"
                MsgBox(Reg.Reg_GetDataValue("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "Test", False, False))
            Case "7"
                MsgBox(Reg.Reg_GetListValueName("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "/-/"))
                Dim StrList() As String
                ' The separator passed to Reg_GetListValueName and the one Split uses must match.
                StrList = Split(Reg.Reg_GetListValueName("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "/-/"), "/-/")
                Dim i As Integer
                ' Split on an empty string returns one empty element, so an empty result still
                ' adds one blank row to LV1.
                For i = 0 To UBound(StrList)
                    LV1.Items.Add(StrList(i))
                Next
            Case "8"
                MsgBox(Reg.Reg_GetValueKind("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "Test", False))
                MsgBox(Reg.Reg_GetValueKind("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "Test", True))
            Case "9"
                MsgBox(Reg.Reg_GetSubKeyNames("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "---"))
                MsgBox(Reg.Reg_GetSubKeyNames("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\MyNewSubKey", "---"))
            Case "10"
                MsgBox(Reg.Reg_DeleteValue("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "Test"))
            Case "11"
                MsgBox(Reg.Reg_DeleteSubKey("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\MyNewSubKey", "3", False))
            Case "12"
                MsgBox(Reg.Reg_DeleteSubKey("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "MyNewSubKey", False))
            Case "13"
                MsgBox(Reg.Reg_DeleteSubKey("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "MyNewSubKey", True))
            Case "14"
                MsgBox(Reg.Reg_DeleteSubKey("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "MyNewSubKey", True))
            Case "15"
                MsgBox(Reg.Reg_LittleName("HKEY_USER"))
            Case Else
                ' The 16th click lands here, so the 17th click starts again at step 1.
                Counter = 0
                BtTest.Text = "Test / Clic one by one"
        End Select
    End Sub
End Class
