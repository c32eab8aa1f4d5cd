' Drives Form1 as the program runs it: shown, so Form1_Load runs, its controls found by name and
' clicked, its message boxes answered, then the form and the registry read.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Registry.GetValue and SetValue take this full path with its root name, while
    ''' DeleteDefaultRule strips the root so that OpenSubKey gets a path relative to LocalMachine.
    ''' </summary>
    Const RulesKey As String = "HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\FirewallRules"
    Const SettingsKey As String = "HKEY_CURRENT_USER\SOFTWARE\SekurAliro"
    Const DefaultRule As String = "RemoteDesktop-UserMode-In-TCP"
    Const CustomRule As String = "RemoteDesktop-CustomPort-3390-In-TCP"
    ''' <summary>
    ''' The default rule's data is RuleHead, then one "RA4=" entry per scope address, then RuleTail.
    ''' The tests build expected rule strings by joining these three parts.
    ''' </summary>
    Const RuleHead As String = "v2.30|Action=Allow|Active=TRUE|Dir=In|Protocol=6|LPort=3389|"
    Const RuleTail As String = "App=%SystemRoot%\system32\svchost.exe|Svc=termservice|Name=Remote Desktop - User Mode (TCP-In)|"
    ''' <summary>
    ''' This is worked out once per test instance and compared with the date box and with the dates
    ''' the form gives to newly added rows.
    ''' </summary>
    Private ReadOnly TodayText As String = Now.ToString("yyyy/MM/dd")
    Private form As Form1

    ''' <summary>
    ''' Being Shared, this runs once, before the first instance constructor touches Registry, so
    ''' every registry call in the class sees the redirected folder.
    ''' </summary>
    Shared Sub New()
        ' Mono reads HKLM from this folder, so the tests leave the machine's own store alone.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(IO.Path.GetTempPath(), "SekurAliroTests"))
    End Sub

    ' Each test starts as a first run, on the rules of the firewall stand-in in stubs/.
    Public Sub New()
        ' The False argument means no exception is raised when the key is already absent.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\SekurAliro", False)
        ' The path climbs four folders from the build output to reach the values file kept beside
        ' the tests.
        Dim stub = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/registry/LocalMachine/system/controlset001/services/sharedaccess/parameters/firewallpolicy/firewallrules/values.xml")
        ' Each <value> element's name attribute becomes a value name and its text the data.
        ' Rewriting them all here restores any rule that an earlier test changed or deleted.
        For Each rule In XElement.Load(stub).Elements("value")
            Registry.SetValue(RulesKey, rule.@name, rule.Value)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form?.Dispose()
    End Sub

    Private Sub Start()
        ' Disposing the previous form first keeps only one Form1 open, so calling Start twice
        ' models a second run of the program on the same registry.
        form?.Dispose()
        form = New Form1
        form.Show()
    End Sub

    Private Function Find(name As String) As Control
        ' The True argument searches nested containers too. Nothing comes back when no control has
        ' the name, which lets tests use Assert.Null to show that a row was never created.
        Return form.Controls.Find(name, True).FirstOrDefault()
    End Function

    Private Sub Choose(radioName As String, Optional ruleName As String = Nothing)
        ' Setting Checked raises the radio button's CheckedChanged handlers, as a user's click
        ' would.
        DirectCast(Find(radioName), RadioButton).Checked = True
        ' Nothing leaves the name box as it was, while "" writes a blank name, as the blank-name
        ' test needs.
        If ruleName IsNot Nothing Then Find("tbRegLocCustom").Text = ruleName
    End Sub

    ' Clicks a button, answers each message box it shows, and returns their texts.
    Private Function Click(buttonName As String, Optional answer As DialogResult = DialogResult.OK) As String
        Dim texts As New List(Of String)
        ' A WinForms timer ticks on the UI thread even while a modal message box runs its own
        ' loop, so it can answer boxes that PerformClick is blocked on.
        Using timer As New Timer With {.Interval = 20}
            AddHandler timer.Tick,
                Sub()
                    ' ToList takes a copy because answering a box can close it and change
                    ' OpenForms. Skipping forms whose DialogResult is already set avoids recording
                    ' a box twice.
                    For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.DialogResult = DialogResult.None).ToList()
                        texts.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                        ' Setting DialogResult closes the modal box, and the form's
                        ' MessageBox.Show call returns this answer.
                        box.DialogResult = answer
                    Next
                End Sub
            timer.Start()
            ' PerformClick returns only after the handler, and every box it shows, has finished.
            ' The Using block then stops the timer before the next click.
            DirectCast(Find(buttonName), Button).PerformClick()
        End Using
        ' When no box appeared the result is "", which tests assert to show a silent success.
        ' Several boxes come back as "a / b".
        Return String.Join(" / ", texts)
    End Function

    Private Function Row(index As Integer) As String()
        ' Row i reads the controls lblIP{i}, tbIP{i}, tbComment{i} and tbDate{i}. For example,
        ' Row(1) gives label "2:" because labels count from 1.
        Return {"lblIP", "tbIP", "tbComment", "tbDate"}.Select(Function(part) Find(part & index).Text).ToArray()
    End Function

    Private Sub DeleteDefaultRule()
        ' The True argument opens the key for writing. Deleting the value makes the default rule
        ' missing for the form's next load, backup or first run.
        Registry.LocalMachine.OpenSubKey(RulesKey.Replace("HKEY_LOCAL_MACHINE\", ""), True).DeleteValue(DefaultRule)
    End Sub

    Private Function Setting(name As String, Optional subKey As String = "") As Object
        ' subKey starts with a backslash when given, so "\" & CustomRule reads the settings kept
        ' under that rule's own subkey. A missing value gives Nothing.
        Return Registry.GetValue(SettingsKey & subKey, name, Nothing)
    End Function

    <Fact>
    Public Sub FirstStartStoresDefaultsAndLaterStartReturnsToTheSavedCustomRule()
        Start()
        ' A first run writes these four settings as strings, with RegLocation "0" meaning the
        ' default rule.
        Assert.Equal({"1.0", "1", "0", ""}, {"Version", "FirstTime", "RegLocation", "CustomPort"}.Select(Function(n) Setting(n)))
        Assert.Equal(Registry.GetValue(RulesKey, DefaultRule, Nothing), Setting("BackupOriginal"))
        Choose("rbRegLocCustom", CustomRule)
        Click("btnLoadReg")
        Click("btnSave")

        Start()
        Assert.Equal("0", Setting("FirstTime"))
        Assert.True(DirectCast(Find("rbRegLocCustom"), RadioButton).Checked)
        Assert.Equal(CustomRule, Find("tbRegLocCustom").Text)

        ' With the settings wiped and the default rule gone, the run still counts as first but
        ' stores an empty backup.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\SekurAliro")
        DeleteDefaultRule()
        Start()
        Assert.Equal({"1", ""}, {Setting("FirstTime"), Setting("BackupOriginal")})
    End Sub

    <Fact>
    Public Sub LoadShowsOneRowPerDefaultScopeEntryWithItsCommentAndDate()
        Start()
        ' Comments and dates are keyed by zero-based row index, so ScopeComment1 shows on the
        ' second row, labelled "2:".
        Registry.SetValue(SettingsKey, "ScopeComment1", "office")
        Registry.SetValue(SettingsKey, "ScopeDate1", "2026/01/02")
        Click("btnLoadReg")

        Assert.Equal({"1:", "192.0.2.10", "", ""}, Row(0))
        Assert.Equal({"2:", "198.51.100.0/24", "office", "2026/01/02"}, Row(1))
        ' The default rule holds three RA4 entries, giving rows 0 to 2 and no tbIP3.
        Assert.Equal({"3:", "192.0.2.1", "", ""}, Row(2))
        Assert.Null(Find("tbIP3"))
        Assert.True(Find("tbIP0").Enabled)
        Assert.False(Find("tbIP1").Enabled)
        Assert.True(Find("btnSave").Enabled)
        Assert.True(Find("tbAddIP").Visible And Find("btnAddNew").Visible)
        Assert.Equal(TodayText, Find("tbDate").Text)

        DeleteDefaultRule()
        Assert.Equal("Location of Registry Key NOT found!", Click("btnLoadReg"))
    End Sub

    <Fact>
    Public Sub LoadFindsACustomRuleByNameAndReportsBlankOrUnknownNames()
        Start()
        Choose("rbRegLocCustom", "")
        ' A blank name is reported twice: in a message box, and in the error label with a "<--"
        ' prefix.
        Assert.Equal("Location of Registry Key CANNOT be blank!", Click("btnLoadReg"))
        Assert.Equal("<--Location of Registry Key CANNOT be blank!", Find("lblRegLocError").Text)
        Find("tbRegLocCustom").Text = "NoSuchRule"
        Assert.Equal("Location of Registry Key NOT found!", Click("btnLoadReg"))
        Assert.Equal("<--Location of Registry Key NOT found!", Find("lblRegLocError").Text)
        ' A failed load builds no rows.
        Assert.Null(Find("tbIP0"))

        ' This comment sits under the custom rule's subkey, not the main settings key, and it
        ' appears only on that rule's row 1.
        Registry.SetValue(SettingsKey & "\" & CustomRule, "ScopeComment1", "branch")
        Find("tbRegLocCustom").Text = CustomRule
        Assert.Equal("", Click("btnLoadReg"))
        Assert.Equal({"1:", "192.0.2.20", "", ""}, Row(0))
        Assert.Equal({"2:", "203.0.113.40", "branch", ""}, Row(1))
        Assert.Null(Find("tbIP2"))
    End Sub

    <Fact>
    Public Sub AddAppendsAValidAddressAsANewRowAndRefusesOthers()
        Start()
        Click("btnLoadReg")
        ' With the add box empty, the address is refused. With an octet of 256 below, it is
        ' refused too.
        Assert.Equal("Please add a valid IP Address!", Click("btnAddNew"))
        Find("tbAddIP").Text = "192.0.2.256"
        Assert.Equal("Please add a valid IP Address!", Click("btnAddNew"))
        Assert.Null(Find("tbIP3"))

        Find("tbAddIP").Text = "192.0.2.99"
        Find("tbAddComment").Text = "laptop"
        Assert.Equal("", Click("btnAddNew"))
        ' The added address becomes row 3, labelled "4:", with its comment and today's date. The
        ' add boxes are then cleared.
        Assert.Equal({"4:", "192.0.2.99", "laptop", TodayText}, Row(3))
        Assert.Equal("", Find("tbAddIP").Text & Find("tbAddComment").Text)
    End Sub

    <Fact>
    Public Sub SaveRewritesTheRuleFromTheRowsAndDropsEmptiedOnes()
        Start()
        Registry.SetValue(SettingsKey, "ScopeComment0", "gone")
        Registry.SetValue(SettingsKey, "ScopeDate0", "2020/01/01")
        Registry.SetValue(SettingsKey, "ScopeComment1", "office")
        Click("btnLoadReg")
        Find("tbIP0").Text = ""
        Find("tbComment2").Text = "home"
        Find("tbAddIP").Text = "192.0.2.99"
        ' Cancel on this warning stops the save, so the rule below still holds all three original
        ' addresses.
        Assert.Equal("There is data in the Add Scope Field that hasn't been added yet and won't be saved!", Click("btnSave", DialogResult.Cancel))
        Assert.Equal(RuleHead & "RA4=192.0.2.10|RA4=198.51.100.0/24|RA4=192.0.2.1|" & RuleTail, Registry.GetValue(RulesKey, DefaultRule, Nothing))
        Click("btnAddNew")

        Assert.Equal("Saved!", Click("btnSave"))
        Assert.Equal(RuleHead & "RA4=198.51.100.0/24|RA4=192.0.2.1|RA4=192.0.2.99|" & RuleTail, Registry.GetValue(RulesKey, DefaultRule, Nothing))
        ' The surviving rows are renumbered. Old row 1's "office" moves to index 0 with no date,
        ' so the old 2020/01/01 is overwritten with "". "home" moves to index 1, and the added row
        ' takes index 2 with today's date.
        Assert.Equal({"office", "", "home", "", "", TodayText, "0"}, {"ScopeComment0", "ScopeDate0", "ScopeComment1", "ScopeDate1", "ScopeComment2", "ScopeDate2", "RegLocation"}.Select(Function(n) Setting(n)))
        ' After a save the rows are cleared and Save is disabled, so another load is needed before
        ' the next save.
        Assert.Null(Find("tbIP0"))
        Assert.False(Find("btnSave").Enabled)
    End Sub

    <Fact>
    Public Sub SaveWritesACustomRuleUnderItsOwnNameAndRefusesAnEmptyScope()
        Start()
        Choose("rbRegLocCustom", CustomRule)
        Click("btnLoadReg")
        Find("tbIP0").Text = "192.0.2.21"
        Find("tbComment0").Text = "branch"
        Assert.Equal("Saved!", Click("btnSave"))
        ' Only the RA4 list is replaced. The custom rule keeps its own LPort 3390 and Name, which
        ' is why RuleHead cannot build this string.
        Dim saved = "v2.30|Action=Allow|Active=TRUE|Dir=In|Protocol=6|LPort=3390|RA4=192.0.2.21|RA4=203.0.113.40|App=%SystemRoot%\system32\svchost.exe|Svc=termservice|Name=Remote Desktop - Custom Port 3390 (TCP-In)|"
        Assert.Equal(saved, Registry.GetValue(RulesKey, CustomRule, Nothing))
        ' RegLocation "1" marks the custom rule, CustomPort keeps the rule's name, and its
        ' comments go under the subkey named after it.
        Assert.Equal({"1", CustomRule, "branch"}, {Setting("RegLocation"), Setting("CustomPort"), Setting("ScopeComment0", "\" & CustomRule)})
        Assert.Equal(Setting("BackupOriginal"), Registry.GetValue(RulesKey, DefaultRule, Nothing))

        Click("btnLoadReg")
        Find("tbIP0").Text = ""
        Find("tbIP1").Text = ""
        ' With every row emptied, the save is refused and the stored rule is left as it was.
        Assert.Equal("No IP addresses to change!", Click("btnSave"))
        Assert.Equal(saved, Registry.GetValue(RulesKey, CustomRule, Nothing))

        ' A rule scoped to the local subnet names it in both RA4 and RA6.
        Registry.SetValue(RulesKey, CustomRule, RuleHead & "RA4=LocalSubnet|RA6=LocalSubnet|" & RuleTail)
        Click("btnLoadReg")
        Click("btnSave")
        Assert.Equal(RuleHead & "RA4=LocalSubnet|RA6=LocalSubnet|" & RuleTail, Registry.GetValue(RulesKey, CustomRule, Nothing))
    End Sub

    <Fact>
    Public Sub BackupStoresTheDefaultRule()
        Start()
        Click("btnBackup")
        ' A manual backup goes to BackupOriginalManual, apart from the first-run BackupOriginal.
        Dim backup = Setting("BackupOriginalManual")
        Assert.Equal(Registry.GetValue(RulesKey, DefaultRule, Nothing), backup)

        DeleteDefaultRule()
        Assert.Equal("Location of Registry Key NOT found!", Click("btnBackup"))
        Assert.Equal(backup, Setting("BackupOriginalManual"))
    End Sub

    <Fact>
    Public Sub RestoreWritesTheBackupBackOnlyAfterYes()
        Start()
        ' With no manual backup there is no message box, and the error label says so instead.
        Assert.Equal("", Click("btnRestore"))
        Assert.Equal("No Backup found!", Find("lblRegLocError").Text)
        Dim original = Registry.GetValue(RulesKey, DefaultRule, Nothing)
        Click("btnBackup")
        Registry.SetValue(RulesKey, DefaultRule, "changed")

        ' Answering No leaves the changed value. Only Yes writes BackupOriginalManual back to the
        ' default rule.
        Assert.Equal("Are you sure you want to restore the previous registry key?", Click("btnRestore", DialogResult.No))
        Assert.Equal("changed", Registry.GetValue(RulesKey, DefaultRule, Nothing))
        Click("btnRestore", DialogResult.Yes)
        Assert.Equal(original, Registry.GetValue(RulesKey, DefaultRule, Nothing))
    End Sub

    <Fact>
    Public Sub SwitchingLocationTogglesTheNameBoxAndDefaultClearsTheLoadedRule()
        Start()
        Click("btnLoadReg")
        Choose("rbRegLocCustom", CustomRule)
        Assert.True(Find("tbRegLocCustom").Enabled)
        ' Switching to the custom rule hides the add controls until a rule is loaded.
        Assert.False(Find("tbAddIP").Visible Or Find("btnAddNew").Visible)
        Click("btnLoadReg")
        Find("tbRegLocCustom").Text = "NoSuchRule"
        Click("btnLoadReg")

        ' The failed load above left the error label showing. Returning to the default rule hides
        ' it and removes the loaded rows.
        Choose("rbRegLocDefault")
        Assert.False(Find("tbRegLocCustom").Enabled)
        Assert.False(Find("lblRegLocError").Visible)
        Assert.Null(Find("tbIP0"))
    End Sub

    <Fact>
    Public Sub ClickingTheNameBoxClearsItsHint()
        Start()
        Choose("rbRegLocCustom")
        Dim box = Find("tbRegLocCustom")
        ' OnClick is protected, so reflection raises the box's Click without a mouse. Choose was
        ' given no name, so the box still holds its hint text.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
        Assert.Equal("", box.Text)
    End Sub

    <Fact>
    Public Sub IsValidIPTakesOnlyDottedIPv4Addresses()
        Dim addresses = {"0.0.0.0", "255.255.255.255", "10.01.1.001", "256.0.0.1", "1.2.3", "1.2.3.4.5", "198.51.100.0/24", "192.0.2.1-192.0.2.9", "::1", " 1.2.3.4", ""}
        ' The form is created but never shown, so Form1_Load does not run. IsValidIP is called on
        ' it directly.
        form = New Form1
        Assert.Equal({True, True, True, False, False, False, False, False, False, False, False}, addresses.Select(Function(a) form.IsValidIP(a)))
    End Sub
End Class
