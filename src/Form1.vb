' Lets the user view and edit the remote IPv4 address list of a Windows Firewall rule stored as a
' "|"-separated string under the FirewallRules registry key. The rule is either the Remote Desktop
' inbound TCP rule or a custom value name typed by the user. Loading splits the rule into a fixed
' left part, one editable row of controls per RA4 entry, and a fixed right part; saving joins them
' back and writes the result. Per-row comments and dates live in a settings key under
' HKEY_CURRENT_USER, keyed by row index. Hidden labels carry state between handlers (rule parts,
' last row index, next row y), so the load button must run before add or save.
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Public Class Form1
    ''' <summary>
    ''' Reads the chosen rule and rebuilds the rows, storing the text before the first RA4 entry and
    ''' after the last one in labels for btnSave_Click to rejoin.
    ''' </summary>
    Private Sub btnLoadReg_Click(sender As Object, e As EventArgs) Handles btnLoadReg.Click

        Dim ipRow As String
        Dim currentDate As DateTime = Now
        Dim settingsKey As RegistryKey
        ' Opened writable so that a per-location subkey can be created under it further down.
        settingsKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\SekurAliro", True)
        tbDate.Text = currentDate.ToString("yyyy/MM/dd")

        ' Read value for IP Address starting with RA4 in the Registry
        ' See what registry location is required
        If rbRegLocDefault.Checked = True Then
            ipRow = Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", "RemoteDesktop-UserMode-In-TCP", Nothing)
            ' In VB string comparison, Nothing and "" are equal, so this catches both a missing
            ' value and an empty one.
            If ipRow = Nothing Then
                MsgBox("Location of Registry Key NOT found!")
                Exit Sub
            End If
        Else
            If tbRegLocCustom.Text = "" Then
                lblRegLocError.Visible = True
                lblRegLocError.Text = "<--Location of Registry Key CANNOT be blank!"
                MsgBox("Location of Registry Key CANNOT be blank!")
                Exit Sub
            End If
            ' A custom name is checked against the same FirewallRules key, so it must be the exact
            ' value name of an existing rule.
            ipRow = Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", tbRegLocCustom.Text, Nothing)
            If ipRow = Nothing Then
                tbRegLocCustom.ForeColor = Color.Red
                lblRegLocError.Visible = True
                lblRegLocError.Text = "<--Location of Registry Key NOT found!"
                MsgBox("Location of Registry Key NOT found!")
                Exit Sub
            End If

            ' A per-location subkey under the settings key holds the comments and dates for a
            ' custom rule, and it is created the first time that name is loaded.
            ipRow = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\SekurAliro\" & tbRegLocCustom.Text, tbRegLocCustom.Text, Nothing)
            If ipRow = Nothing Then
                settingsKey.CreateSubKey(tbRegLocCustom.Text)
            End If

            ' Re-reads the rule, because ipRow was overwritten by the settings lookup just above.
            ipRow = Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", tbRegLocCustom.Text, Nothing)
        End If



        ' If Controls exist, get rid of them before running
        Dim original_Count As Integer = 0
        For Each ctrl In Me.Controls
            If ctrl.Name Like "lblIP*" Then original_Count += 1
        Next
        Dim i As Integer
        ' The range runs to original_Count inclusive; Find returns an empty array for a missing
        ' name, so (0) throws and the Catch skips to the next index.
        For i = 0 To original_Count
            Try
                Me.Controls.Remove(Me.Controls.Find("lblIP" & CStr(i), True)(0))
                Me.Controls.Remove(Me.Controls.Find("tbIP" & CStr(i), True)(0))
                Me.Controls.Remove(Me.Controls.Find("tbComment" & CStr(i), True)(0))
                Me.Controls.Remove(Me.Controls.Find("tbDate" & CStr(i), True)(0))
            Catch

            Finally

            End Try
        Next


        lblHoldKey.Text = ipRow
        lblHoldKeyLeft.Text = Strings.Left(ipRow, ipRow.IndexOf("|RA4=") + 1)

        ' Split the IP Address Values into several text fields on the form
        Dim entries() As String = ipRow.Split("|"c)
        Dim entry As String

        tbAddIP.Visible = True
        tbAddComment.Visible = True
        tbDate.Visible = True
        btnAddNew.Visible = True


        Dim count As Integer = 0
        ' Rows start at y = 160 and step down 25 pixels each, so the fourth row sits at y = 235.
        Dim ctrlLoc As Integer = 160
        Dim lastAddress As String = Nothing
        If rbRegLocDefault.Checked = True Then
            settingsKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\SekurAliro", True)
        Else
            ' Comments and dates are read from the same per-location subkey that btnSave_Click
            ' writes to.
            settingsKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\SekurAliro\" & tbRegLocCustom.Text, True)
        End If
        For Each entry In entries
            ' Only RA4 entries become rows; every other field stays in the left or right part.
            If Strings.Left(entry, 3) = "RA4" Then
                'Add the label with the item number in front of it
                Dim lblRowNumber As New Label
                lblRowNumber.Name = "lblIP" & count
                lblRowNumber.Location = New Point(10, ctrlLoc + 3)
                lblRowNumber.Size = New Size(20, 20)
                ' Control names are zero-based while the shown number is one-based, so lblIP0
                ' reads "1:".
                lblRowNumber.Text = count + 1 & ":"
                Me.Controls.Add(lblRowNumber)

                Dim tbRowIP As New TextBox
                tbRowIP.Name = "tbIP" & CStr(count)
                tbRowIP.Location = New Point(30, ctrlLoc)
                tbRowIP.Size = New Size(150, 20)

                ' Drops the four-character "RA4=" prefix to leave the address.
                tbRowIP.Text = Strings.Right(entry, Len(entry) - 4)
                ' Entries that are not a single dotted address, such as a range or a subnet, are
                ' shown disabled but are still written back on save because their text is not
                ' empty.
                If IsValidIP(tbRowIP.Text) = False Then tbRowIP.Enabled = False
                Me.Controls.Add(tbRowIP)
                lastAddress = tbRowIP.Text
                Dim tbRowComment As New TextBox
                tbRowComment.Name = "tbComment" & CStr(count)
                tbRowComment.Location = New Point(200, ctrlLoc)
                tbRowComment.Size = New Size(300, 20)
                ' Value ScopeCommentN belongs to row N; a missing value gives Nothing and leaves
                ' the box empty.
                tbRowComment.Text = settingsKey.GetValue("ScopeComment" & CStr(count), Nothing)
                Me.Controls.Add(tbRowComment)

                Dim tbRowDate As New TextBox
                tbRowDate.Name = "tbDate" & CStr(count)
                tbRowDate.Location = New Point(520, ctrlLoc)
                tbRowDate.Size = New Size(100, 20)
                tbRowDate.Text = settingsKey.GetValue("ScopeDate" & CStr(count), Nothing)
                Me.Controls.Add(tbRowDate)
                count += 1
                ' lblCount holds the last row index, not the row count; btnAddNew_Click adds one
                ' to it to name the next row.
                lblCount.Text = count - 1

                ctrlLoc = ctrlLoc + 25

            End If

        Next
        ' Next free y position, where btnAddNew_Click places its row.
        lblholdY.Text = CStr(ctrlLoc)

        ' The last entry is found with its "RA4=" prefix, so the same text in an RA6 entry after it
        ' is not taken for it.
        Dim lastEntryEnd As Integer = InStrRev(ipRow, "RA4=" & lastAddress) + Len("RA4=" & lastAddress)
        lblHoldKeyRight.Text = Strings.Right(ipRow, Len(ipRow) - lastEntryEnd)

        ' Enable the Save button
        btnSave.Enabled = True

    End Sub


    ''' <summary>
    ''' Choosing a custom name hides the add fields until the rule is loaded again.
    ''' </summary>
    Private Sub rbRegLocCustom_CheckedChanged(sender As Object, e As EventArgs) Handles rbRegLocCustom.CheckedChanged
        tbRegLocCustom.Enabled = True
        tbAddIP.Visible = False
        tbAddComment.Visible = False
        tbDate.Visible = False
        btnAddNew.Visible = False


    End Sub

    Private Sub rbRegLocDefault_CheckedChanged(sender As Object, e As EventArgs) Handles rbRegLocDefault.CheckedChanged
        tbRegLocCustom.Enabled = False
        tbRegLocCustom.ForeColor = Color.Black
        lblRegLocError.Visible = False
        tbAddIP.Visible = False
        tbAddComment.Visible = False
        tbDate.Visible = False
        btnAddNew.Visible = False

        Dim original_Count As Integer = 0
        For Each ctrl In Me.Controls
            If ctrl.Name Like "lblIP*" Then original_Count += 1
        Next
        Dim i As Integer
        ' Unlike the other removal loops, this one leaves the handler at the first index where any
        ' of the four controls is not found.
        For i = 0 To original_Count
            Try
                Me.Controls.Remove(Me.Controls.Find("lblIP" & CStr(i), True)(0))
                Me.Controls.Remove(Me.Controls.Find("tbIP" & CStr(i), True)(0))
                Me.Controls.Remove(Me.Controls.Find("tbComment" & CStr(i), True)(0))
                Me.Controls.Remove(Me.Controls.Find("tbDate" & CStr(i), True)(0))
            Catch
                Exit Sub
            Finally

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Writes the location choice, rebuilds the RA4 list from the non-empty rows, stores comments
    ''' and dates under new compact indexes, writes the rejoined rule to HKEY_LOCAL_MACHINE, then
    ''' clears the rows.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If tbAddIP.Text <> "" Then
            If MsgBox("There is data in the Add Scope Field that hasn't been added yet and won't be saved!", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        End If
        Dim k As Integer
        Dim i As Integer
        Dim groupString As String = ""
        Dim strIP As String
        Dim settingsKey As RegistryKey
        settingsKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\SekurAliro", True)
        ' Stored whatever the radio choice is, and Form1_Load puts it back in the box when
        ' RegLocation is "1".
        settingsKey.SetValue("CustomPort", tbRegLocCustom.Text)
        lblRegLocError.Visible = False

        ' Set Registry flag to show whether the default location or custom is used

        If rbRegLocDefault.Checked = True Then
            settingsKey.SetValue("RegLocation", "0")
        Else    ' RegLocation Custom was selected
            settingsKey.SetValue("RegLocation", "1")
            settingsKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\SekurAliro" & "\" & tbRegLocCustom.Text, True)
        End If

        ' Get the ending sub-key if more than one
        Dim original_Count As Integer = 0
        For Each ctrl In Me.Controls
            If ctrl.Name Like "lblIP*" Then
                original_Count += 1
            End If
        Next
        ' Nothing was loaded, so there are no left and right parts to rejoin and the handler
        ' stops.
        If original_Count = 0 Then Exit Sub

        ' Loop through the subkeys and put new values in the registry
        For i = 0 To CInt(lblCount.Text)
            Try
                settingsKey.DeleteValue("ScopeComment" & CStr(i))
                settingsKey.DeleteValue("ScopeDate" & CStr(i))
            Catch

            Finally
            End Try

        Next
        k = 0
        For i = 0 To (original_Count - 1)

            Try
                ' The Controls indexer gives Nothing for a missing name, so .Text throws and that
                ' index is skipped.
                If Me.Controls("tbIP" & CStr(i)).Text <> "" Then
                    strIP = Me.Controls("tbIP" & CStr(i)).Text
                    groupString = groupString & "RA4=" & strIP & "|"
                    lblCount.Text = CStr(k)
                    ' k counts only kept rows, so if rows 0, 1 and 2 are loaded and row 1 is
                    ' blank, rows 0 and 2 are saved as indexes 0 and 1.
                    settingsKey.SetValue("ScopeComment" & CStr(k), Me.Controls("tbComment" & CStr(i)).Text)
                    settingsKey.SetValue("ScopeDate" & CStr(k), Me.Controls("tbDate" & CStr(i)).Text)
                    k += 1
                End If
            Catch

            Finally

            End Try
        Next
        lblCount.Text = CStr(original_Count - 1)

        If k = 0 Then
            MsgBox("No IP addresses to change!")
            Exit Sub
        End If
        lblHoldScope.Text = groupString
        Dim newRule = lblHoldKeyLeft.Text & lblHoldScope.Text & lblHoldKeyRight.Text
        Dim rulesKey As RegistryKey
        If rbRegLocDefault.Checked = True Then
            rulesKey = Registry.LocalMachine.OpenSubKey("SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", True)
            rulesKey.SetValue("RemoteDesktop-UserMode-In-TCP", newRule)
        Else    ' RegLocation Custom was selected
            rulesKey = Registry.LocalMachine.OpenSubKey("SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", True)
            rulesKey.SetValue(tbRegLocCustom.Text, newRule)
        End If
        MsgBox("Saved!")
        lblCount.Text = "0"

        tbAddIP.Visible = False
        tbAddComment.Visible = False
        tbDate.Visible = False
        btnAddNew.Visible = False

        ' Count the number of IP Controls so we can delete (remove) them. We re-load them later.
        Dim original_count2 As Integer = 0
        For Each ctrl In Me.Controls
            If ctrl.Name Like "lblIP*" Then original_count2 += 1
        Next
        For i = 0 To original_count2
            Try
                Me.Controls.Remove(Me.Controls.Find("lblIP" & CStr(i), True)(0))
                Me.Controls.Remove(Me.Controls.Find("tbIP" & CStr(i), True)(0))
                Me.Controls.Remove(Me.Controls.Find("tbComment" & CStr(i), True)(0))
                Me.Controls.Remove(Me.Controls.Find("tbDate" & CStr(i), True)(0))
            Catch

            Finally

            End Try
        Next

        'Disable the Save button
        btnSave.Enabled = False

    End Sub

    ''' <summary>
    ''' Copies the current Remote Desktop rule text into BackupOriginalManual, a value apart from
    ''' the BackupOriginal written on first run.
    ''' </summary>
    Private Sub btnBackup_Click(sender As Object, e As EventArgs) Handles btnBackup.Click
        Dim settingsKey As RegistryKey
        settingsKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\SekurAliro", True)

        lblRegLocError.Visible = False
        Dim backupString As String
        backupString = Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", "RemoteDesktop-UserMode-In-TCP", Nothing)
        If backupString Is Nothing Then
            MsgBox("Location of Registry Key NOT found!")
            Exit Sub
        End If
        settingsKey.SetValue("BackupOriginalManual", backupString)
    End Sub

    Private Sub btnRestore_Click(sender As Object, e As EventArgs) Handles btnRestore.Click
        Dim backupString As String

        ' Restore always targets the default Remote Desktop rule, whatever location is selected.
        backupString = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\SekurAliro", "BackupOriginalManual", Nothing)

        ' A missing value gives Nothing, which VB compares as equal to "", so it also reaches the
        ' "No Backup found!" branch.
        If backupString <> "" Then
            If MsgBox("Are you sure you want to restore the previous registry key?", vbQuestion + vbYesNo, "Quit") = MsgBoxResult.Yes Then
                Dim rulesKey As RegistryKey
                rulesKey = Registry.LocalMachine.OpenSubKey("SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", True)
                rulesKey.SetValue("RemoteDesktop-UserMode-In-TCP", backupString)
            End If
        Else
            lblRegLocError.Text = "No Backup found!"
            lblRegLocError.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Creates the settings key with initial values on first run; on later runs it restores the
    ''' saved location choice and custom name.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Check to see if this application has already been run in the Registry

        Dim regFlagRegLocation, backupOriginal As String
        Dim settingsKey As RegistryKey
        settingsKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\SekurAliro", True)
        If settingsKey Is Nothing Then
            settingsKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\SekurAliro")
            backupOriginal = Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", "RemoteDesktop-UserMode-In-TCP", Nothing)

            settingsKey.SetValue("Version", "1.0")
            settingsKey.SetValue("FirstTime", "1")
            settingsKey.SetValue("RegLocation", "0")
            settingsKey.SetValue("CustomPort", "")
            ' If() turns a missing rule into "" so that SetValue gets no null value.
            settingsKey.SetValue("BackupOriginal", If(backupOriginal, ""))
            settingsKey.SetValue("BackupCustom", "")
            settingsKey.SetValue("BackupDefault", "")
        Else
            settingsKey.SetValue("FirstTime", "0")
            regFlagRegLocation = settingsKey.GetValue("RegLocation")

            If regFlagRegLocation = "0" Then
                ' Setting Checked raises the radio button's CheckedChanged handler, which sets the
                ' custom box and the add fields to match.
                rbRegLocDefault.Checked = True
            Else
                rbRegLocCustom.Checked = True
                tbRegLocCustom.Text = settingsKey.GetValue("CustomPort")
            End If

        End If


    End Sub

    ''' <summary>
    ''' Adds one row after the last loaded one, using lblCount for the name and lblholdY for the
    ''' position, so the rule must be loaded first.
    ''' </summary>
    Private Sub btnAddNew_Click(sender As Object, e As EventArgs) Handles btnAddNew.Click
        If tbAddIP.Text = "" Then
            MsgBox("Please add a valid IP Address!")
            Exit Sub
        End If
        If IsValidIP(tbAddIP.Text) = False Then
            MsgBox("Please add a valid IP Address!")
            Exit Sub
        End If
        Dim currentDate As DateTime = Now
        ' After three rows were loaded, lblCount is 2, so the new row uses index 3, shows "4:" and
        ' sits at y = 160 + 3 * 25 = 235.
        Dim countNext = CInt(lblCount.Text) + 1
        Dim newY As Integer = CInt(lblholdY.Text)

        'Add the label with the item number in front of it
        Dim lblRowNumber As New Label
        lblRowNumber.Name = "lblIP" & CStr(countNext)
        lblRowNumber.Location = New Point(10, newY + 3)
        lblRowNumber.Size = New Size(20, 20)
        lblRowNumber.Text = countNext + 1 & ":"
        Me.Controls.Add(lblRowNumber)

        Dim tbRowIP As New TextBox
        tbRowIP.Name = "tbIP" & CStr(countNext)
        tbRowIP.Location = New Point(30, newY)
        tbRowIP.Size = New Size(150, 20)

        tbRowIP.Text = tbAddIP.Text
        Me.Controls.Add(tbRowIP)

        Dim tbRowComment As New TextBox
        tbRowComment.Name = "tbComment" & CStr(countNext)
        tbRowComment.Location = New Point(200, newY)
        tbRowComment.Size = New Size(300, 20)
        tbRowComment.Text = tbAddComment.Text
        Me.Controls.Add(tbRowComment)

        Dim tbRowDate As New TextBox
        tbRowDate.Name = "tbDate" & CStr(countNext)
        tbRowDate.Location = New Point(520, newY)
        tbRowDate.Size = New Size(100, 20)
        ' The date is today's, in the same yyyy/MM/dd form that btnLoadReg_Click shows in tbDate.
        tbRowDate.Text = currentDate.ToString("yyyy/MM/dd")
        Me.Controls.Add(tbRowDate)
        ' Advances the same two labels so that the next added row goes below this one.
        lblCount.Text = CInt(lblCount.Text) + 1
        lblholdY.Text = CInt(lblholdY.Text) + 25
        'Reset the Add Scope fields to blank

        tbAddIP.Text = ""
        tbAddComment.Text = ""
    End Sub

    Function IsValidIP(ByVal ipAddress As String) As Boolean
        Return Regex.IsMatch(ipAddress, "^(25[0-5]|2[0-4]\d|[0-1]?\d?\d)(\.(25[0-5]|2[0-4]\d|[0-1]?\d?\d)){3}$")
    End Function

    ''' <summary>
    ''' Clears the box and resets the red text set by a failed lookup in btnLoadReg_Click.
    ''' </summary>
    Private Sub tbRegLocCustom_Click(sender As Object, e As EventArgs) Handles tbRegLocCustom.Click
        tbRegLocCustom.Text = ""
        tbRegLocCustom.ForeColor = Color.Black
    End Sub

End Class
