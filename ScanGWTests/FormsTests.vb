Imports System.ServiceProcess
Imports System.Threading

''' <summary>
''' The configuration program's screens, driven through the forms' own code under a display.
''' </summary>
Public Class FormsTests
    Implements IDisposable
    ''' <summary>
    ''' Collects message box texts and markers from the dialog answers in the order they occur;
    ''' tests compare the whole list, so any extra or missing message fails them.
    ''' </summary>
    Private ReadOnly texts As New List(Of String)

    Public Sub New()
        ' xUnit makes a new instance for each test, so Init runs before every test and texts
        ' starts empty.
        Init()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Drops answers still waiting, so a dialog that a failed test never reached cannot be
        ' answered in the next test.
        ForgetAnswers()
    End Sub

    Private Shared Function TableEntry(name As String) As String
        ' A missing file yields an empty string, which lets a test wait for a service to be
        ' uninstalled by comparing with "".
        Dim file = Path.Combine(Work, "services", name & ".service")
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    Private Shared Function Select_(form As FormConfiguration, serviceAlias As String) As FormConfiguration
        ' First throws when no row has that alias; returning the form lets a caller chain the
        ' button click.
        form.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = serviceAlias).Selected = True
        Return form
    End Function

    ''' <summary>The service runs the tests' own helper behind its licence check, as tries do.</summary>
    Private Shared Sub RunBehindLicence(name As String)
        Dim script = Path.Combine(Work, "service.sh")
        ' The script runs this test assembly under mono with "start" and the service name, which
        ' Program.Main reads as args(0) and args(1); the single quotes keep a path with spaces
        ' whole.
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "exec mono '" & GetType(FormsTests).Assembly.Location & "' start ""$1""" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        ' sc.exe config points the installed service at the script, so starting it runs the
        ' service behind its licence check instead of the installed program.
        Process.Start("sc.exe", "config " & name & " binPath= " & script).WaitForExit()
        Call New ServiceController(name).Start()
        ' Start returns before the service runs, so the status is polled until Running.
        Assert.True(WaitFor(Function() New ServiceController(name).Status = ServiceControllerStatus.Running))
    End Sub

    <Fact>
    Public Sub StartChoicesInstallationAndServiceChoice()
        Dim opened As String = Nothing
        ' The answer is registered before the click because the dialog is modal: PerformClick
        ' returns only once the answer has closed it.
        WhenShown(Of FormAddService)(Sub(f)
                                         opened = f.LabelInternalName.Text
                                         f.ButtonCancel.PerformClick()
                                     End Sub)
        Dim installation As New FormInstallation()
        installation.Show()
        installation.ButtonAddService.PerformClick()
        ' Adding from the installation screen opens FormAddService with a proposed internal name
        ' that begins with SCANGWK.
        Assert.StartsWith("SCANGWK", opened)

        Install(ServiceName, NewScanner("reader", EServiceAccess.WebService))
        Dim choice As New FormServiceChoice()
        choice.Show()
        choice.ListBoxServices.SelectedItem = ServiceName
        choice.ButtonConsoleTest.PerformClick()
        Assert.Equal(DialogResult.Yes, choice.DialogResult)
        Assert.Equal(ServiceName, choice.Tag)
        choice = New FormServiceChoice()
        choice.Show()
        choice.ButtonConfiguration.PerformClick()
        ' DialogResult.No and MsgBoxResult.No share the value 7, so the cast compares equal.
        Assert.Equal(MsgBoxResult.No, CType(choice.DialogResult, MsgBoxResult))
    End Sub

    <Fact>
    Public Sub ConfigurationListsServicesAndScanners()
        Install(ServiceName, NewScanner("reader", EServiceAccess.WebService))
        Dim form = New FormConfiguration()
        form.Show()
        Dim item = form.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = ServiceName)
        ' A service just installed and never started is listed as Stopped in the second column.
        Assert.Equal("Stopped", item.SubItems(1).Text)
        Select_(form, ServiceName)
        ' Selecting a service row lists its scanners by name in ListBox1.
        Assert.Equal({"reader"}, form.ListBox1.Items.Cast(Of String)().ToArray())
        Install(ServiceName & "NEW", NewScanner("other", EServiceAccess.WebService))
        ' Refresh rereads the installed services, so one installed after the form opened appears.
        form.ButtonRefresh.PerformClick()
        Assert.Contains(ServiceName & "NEW", form.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        ' The service list also refreshes itself every 5000 ms.
        Assert.Equal((5000, True), (form.TimerUpdateServices.Interval, form.TimerUpdateServices.Enabled))
        form.Close()
    End Sub

    <Fact>
    Public Sub AddServiceWithTheAddScannerDialogInstallsIt()
        Dim serviceAlias As String = Nothing
        ' This answer runs inside the modal loop of the dialog opened below, and each click in it
        ' waits for its own nested answers.
        WhenShown(Of FormAddService)(
            Sub(f)
                serviceAlias = f.TextBoxServiceAlias.Text
                f.CheckBoxTestTrigger.Checked = True
                ' With the test trigger on, an interval that is not a number makes Add show a
                ' message and keep the dialog open; its text is the first entry expected in texts.
                f.TextBoxTriggerInterval.Text = "soon"
                WhenMessage("OK", texts)
                f.ButtonAdd.PerformClick()
                ' A valid interval of 2000 ms, which the stored service later reports as
                ' TriggerInterval.
                f.TextBoxTriggerInterval.Text = "2000"
                ' A reader picked, then the window closed by its frame: no scanner is added.
                WhenShown(Of FormAddScanner)(Sub(s)
                                                 s.ComboBoxScannerId.SelectedIndex = 0
                                                 s.Close()
                                             End Sub)
                f.Button1.PerformClick()
                texts.Add("scanners after a frame close: " & f.ListBoxScanner.Items.Count)
                ' This answer only takes a FormAddScanner whose ButtonAdd is visible.
                WhenShown(Of FormAddScanner)(
                    Sub(s)
                        ' Records the names of the readers offered in the combo box; the
                        ' assertions expect exactly one.
                        texts.Add("listed " & String.Join(",", s.ComboBoxScannerId.Items.Cast(Of TELMEDOR.Lib.Scanner.KeyenceScanner.KeyenceScanner)().Select(Function(k) k.Name)))
                        ' With CheckBox1 on and an address typed, Button1 answers with a message
                        ' naming the reader found, which is answered OK and recorded.
                        s.CheckBox1.Checked = True
                        s.TextBoxIpAddress.Text = "127.0.0.1"
                        WhenMessage("OK", texts)
                        s.Button1.PerformClick()
                        ' An empty name makes Add ask whether to use the reader's default name;
                        ' answering OK adds the scanner under that name.
                        s.TextBoxName.Text = ""
                        WhenMessage("OK", texts)
                        s.ButtonAdd.PerformClick()
                    End Sub, Function(s) s.ButtonAdd.Visible)
                f.Button1.PerformClick()
                ' Index 4 of the log level combo is stored as ELogLevel.All, and index 1 of
                ' ComboBox1 as EServiceAccess.WebService, as the assertions below show.
                f.ComboBoxLogLevel.SelectedIndex = 4
                f.ComboBox1.SelectedIndex = 1
                f.TextBoxWebservice.Text = "http://127.0.0.1:" & WebServicePort & "/z_scan_tx"
                f.ButtonAdd.PerformClick()
            End Sub)
        ' ShowDialog returns the ServiceInformation of the service it installed.
        Dim info As ServiceInformation = New FormAddService(Nothing).ShowDialog()

        Assert.Equal("ScanGWK1", serviceAlias)
        Assert.Equal({"Test Trigger is activated but the entered interval is invalid. Please enter a valid interval for the Test Trigger.",
                      "scanners after a frame close: 0", "listed SR-STANDIN", "Scanner SR-STANDIN found!",
                      "No custom name is provided. Do you want to use the scanners default name 'SR-STANDIN'?"}, texts)
        ' Reads the service back by name, so the assertions check what was stored and not the
        ' dialog's object.
        Dim stored As New ServiceInformation(info.ServiceName)
        Assert.Equal(("ScanGWK1", MRegistry.ELogLevel.All, True, 2000), (stored.ServiceAlias, stored.LogLevel, stored.TestTrigger, stored.TriggerInterval))
        Dim scanner = stored.ScannerIds.Single()
        Assert.Equal(("SR-STANDIN", "127.0.0.1", EServiceAccess.WebService, "http://127.0.0.1:" & WebServicePort & "/z_scan_tx"),
                     (scanner.ScannerId.ToUpper(), scanner.IpAddress, scanner.Access, scanner.WebService))
        ' The start type is present at once, while the failure actions appear only later, hence
        ' the wait.
        Assert.Contains("StartType=AUTO_START", TableEntry(info.ServiceName))
        Assert.True(WaitFor(Function() TableEntry(info.ServiceName).Contains("FailureActions=restart/10000")))
    End Sub

    <Fact>
    Public Sub SavingWithoutScannerAddsNothing()
        Dim before = ServiceController.GetServices().Length
        WhenShown(Of FormAddService)(Sub(f) f.ButtonAdd.PerformClick())
        ' Add without any scanner closes the dialog with no result and installs nothing, so the
        ' service count stays the same.
        Assert.Null(New FormAddService(Nothing).ShowDialog())
        Assert.Equal(before, ServiceController.GetServices().Length)
    End Sub

    <Fact>
    Public Sub EditServiceShowsAndSavesItsSettings()
        Dim name = ServiceName & "EDIT"
        Install(name, NewScanner("reader", EServiceAccess.WebService), testTrigger:=True)
        ' A scanner removed in an edit that ends in Cancel stays the service's.
        Dim service As New ServiceInformation(name)
        WhenShown(Of FormAddService)(
            Sub(f)
                f.ListBoxScanner.SelectedIndex = 0
                f.Button2.PerformClick()
                f.ButtonCancel.PerformClick()
            End Sub)
        Call New FormAddService(service).ShowDialog()
        ' The ServiceInformation passed in still holds its one scanner after the cancelled edit.
        Assert.Single(service.ScannerIds)
        Dim shown As Object = Nothing
        WhenShown(Of FormAddService)(
            Sub(f)
                ' Captures what the edit dialog shows for the installed service before anything is
                ' changed.
                shown = (f.TextBoxServiceAlias.Text, f.ComboBoxLogLevel.Text, f.CheckBoxTestTrigger.Checked, f.TextBoxTriggerInterval.Text,
                         f.CheckBoxAutoStart.Checked, f.CheckBoxRestartOnFailure.Checked, f.Label1.Text, f.TextBoxWebservice.Text)
                f.CheckBoxAutoStart.Checked = True
                f.CheckBoxRestartOnFailure.Checked = True
                f.ButtonAdd.PerformClick()
            End Sub)
        Call New FormAddService(New ServiceInformation(name)).ShowDialog()
        ' The dialog shows the trigger interval as "1000", both service options off, the licence
        ' label as not licenced and the web service address of the installed scanner.
        Assert.Equal((name, "All", True, "1000", False, False, "Not licenced", "http://127.0.0.1:" & WebServicePort & "/sap/bc/srt/rfc/sap/z_scan_tx"), shown)
        ' Saving with both boxes checked writes the start type and the failure actions, each
        ' polled until present.
        Assert.True(WaitFor(Function() TableEntry(name).Contains("StartType=AUTO_START")))
        Assert.True(WaitFor(Function() TableEntry(name).Contains("FailureActions=restart/10000")))
    End Sub

    <Fact>
    Public Sub RunStopEditAndDeleteFromTheConfiguration()
        Dim name = ServiceName & "CTRL"
        Install(name, NewScanner("reader", EServiceAccess.WebService))
        Dim form As New FormConfiguration()
        form.Show()
        Select_(form, name)
        WhenMessage("OK", texts)
        ' Without a licence, Run only shows a message naming the service and leaves it stopped.
        form.ButtonRunService.PerformClick()
        Assert.Equal("Not licensed: " & name, texts.Single())
        Assert.Equal(ServiceControllerStatus.Stopped, New ServiceController(name).Status)

        ' Starts the service through the test helper so Stop has a running service to act on.
        RunBehindLicence(name)
        form.ButtonStopService.PerformClick()
        Assert.Equal(ServiceControllerStatus.Stopped, New ServiceController(name).Status)

        RunBehindLicence(name)
        ' Editing a running service first asks whether to stop it; Yes stops it, and the edit
        ' dialog that opens is cancelled by the next answer. texts(0) still holds the first
        ' message, so this question is texts(1).
        WhenMessage("Yes", texts)
        WhenShown(Of FormAddService)(Sub(f) f.ButtonCancel.PerformClick())
        Select_(form, name).Button3.PerformClick()
        Assert.StartsWith("The service is currently running.", texts(1))
        Assert.Equal(ServiceControllerStatus.Stopped, New ServiceController(name).Status)

        WhenMessage("Yes", texts)
        ' Button2 uninstalls after a Yes to its question, which lands at texts(2).
        Select_(form, name).Button2.PerformClick()
        Assert.Equal("Do you really want to uninstall the selected Service?", texts(2))
        ' The removal is polled until the service's file is gone.
        Assert.True(WaitFor(Function() TableEntry(name) = ""))
        ' The service's registry subkey is gone too, compared without regard to case.
        Assert.DoesNotContain(name, Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\TELMEDOR\ScanGWK").GetSubKeyNames(), StringComparer.OrdinalIgnoreCase)
        form.Close()
    End Sub

    <Fact>
    Public Sub BatchInputImportConvertTestAndSave()
        ' The access file lies under Work in the same relative folder that FormSapAccess builds
        ' under the application data folder, and the batch input form lists it as "TST -
        ' SCANUSER".
        Dim sapFile = Path.Combine(Work, "config", "TELMEDOR", "ScanGWK", "tst.sapc")
        Call New ScanGW.Sap.SapConfig With {.ApplicationServer = "127.0.0.1", .Suser = "SCANUSER", .SysId = "TST", .Client = "800"}.SaveToFile(sapFile)
        ' Three recorded lines of five tab-separated columns; the third sets field
        ' GODYNPRO-MAT_DOC to 123, the value the conversions below replace.
        Dim recording = {"SAPLMIGO" & vbTab & "0001" & vbTab & "X" & vbTab & "" & vbTab & "",
                         "" & vbTab & "" & vbTab & "T" & vbTab & "MIGO" & vbTab & "",
                         "" & vbTab & "" & vbTab & "" & vbTab & "GODYNPRO-MAT_DOC" & vbTab & "123"}
        Dim shown As Object = Nothing
        WhenShown(Of FormBatchInput)(
            Sub(f)
                ' Before an import the grid has no line: no conversion to choose, nothing to simulate.
                WhenShown(Of frmSelectConversion)(Sub(c)
                                                      texts.Add("conversion on an empty grid")
                                                      c.Close()
                                                  End Sub)
                ' On an empty grid btnSetValue opens no conversion dialog, so the marker never
                ' reaches texts.
                f.btnSetValue.PerformClick()
                ' Removes the conversion answer that never fired, so it cannot close a dialog
                ' opened later.
                ForgetAnswers()
                Try
                    ' Button2 on the empty grid must not throw; an exception would add its type
                    ' name to texts and fail the comparison.
                    f.Button2.PerformClick()
                Catch ex As Exception
                    texts.Add(ex.GetType().Name)
                End Try
                For Each line In recording
                    ' Feeds each recorded line to the form's own InterpretLine with the form's
                    ' bdcd data; rebuildGrid then shows them.
                    Invoke(f, "InterpretLine", line, Field(f, "bdcd"))
                Next
                Invoke(f, "rebuildGrid")
                ' Row 2 is the third recorded line, whose value cell (2, 4) holds 123.
                f.gridBDCdata.CurrentRowIndex = 2
                ' Closed by its frame, the conversion dialog leaves the value; an empty match
                ' number is the first match.
                WhenShown(Of frmSelectConversion)(Sub(c) c.Close())
                f.btnSetValue.PerformClick()
                ' Still 123 after the frame close; it is recorded together with the next value.
                Dim kept = CStr(f.gridBDCdata.Item(2, 4))
                WhenShown(Of frmSelectConversion)(Sub(c)
                                                      ' With the match number left empty, btnRegExN
                                                      ' reports "First Match number = 1" and the value
                                                      ' becomes "%REGEX:0%[0-9]{1,10}": match 1 is stored
                                                      ' as index 0.
                                                      c.txtRegExN.Text = ""
                                                      WhenMessage("OK", texts)
                                                      c.btnRegExN.PerformClick()
                                                  End Sub)
                f.btnSetValue.PerformClick()
                texts.Add(kept & " " & CStr(f.gridBDCdata.Item(2, 4)))
                WhenShown(Of frmSelectConversion)(Sub(c)
                                                      ' Match number 2 is stored as index 1, giving
                                                      ' "%REGEX:1%\d+".
                                                      c.txtRegEx.Text = "\d+"
                                                      c.txtRegExN.Text = "2"
                                                      c.btnRegExN.PerformClick()
                                                  End Sub)
                f.btnSetValue.PerformClick()
                ' Simulating on "A11B22" with \d+ finds 11 and then 22; match 2 gives 22, reported
                ' as "Conversion result: 22".
                f.txtValue.Text = "A11B22"
                WhenMessage("OK", texts)
                f.Button2.PerformClick()
                ' Index 0 of ComboBox1 is the access config written above; Button1 calls the
                ' transaction with it and shows the return messages in lblReturnMsg.
                f.ComboBox1.SelectedIndex = 0
                f.Button1.PerformClick()
                shown = (f.txtTrx.Text, CStr(f.gridBDCdata.Item(2, 4)), f.ComboBox1.Text, f.lblReturnMsg.Text)
                f.btnSave.PerformClick()
            End Sub)
        Dim scanner = New FormBatchInput().ShowDialog(NewScanner("reader", EServiceAccess.BatchInput))

        Assert.Equal(("MIGO", "%REGEX:1%\d+", "TST - SCANUSER", "Called  S 00 344 SAPLMIGO 0001   S 00 001 MIGO 2  "), shown)
        Assert.Equal({"First Match number = 1", "123 %REGEX:0%[0-9]{1,10}", "Conversion result: 22"}, texts)
        ' The call sent the converted value 22 for the field, not the pattern, as the journal line
        ' shows.
        Assert.Contains("|||GODYNPRO-MAT_DOC|22", Journal("rfc-journal.txt"))
        Assert.Equal(sapFile, scanner.SapAccessConfigPath)
        ' The saved recording keeps the pattern, not a converted value, in its third instruction.
        Assert.Equal("%REGEX:1%\d+", BDC_CollectionSerialized.LoadXML(scanner.BatchInputConfigPath).AllInstructions(2).FVAL)
    End Sub
    <Fact>
    Public Sub SapAccessAddGatheredFromSapLogonEditAndDelete()
        Dim listed As New List(Of String)
        Dim form As New FormSapAccess()
        form.Show()
        Dim before = form.ListBoxSapAccess.Items.Count
        WhenShown(Of FormAddSapAccess)(Sub(f)
                                           f.Button1.PerformClick()
                                           f.TextBoxPassword.Text = "secret"
                                           f.ButtonSave.PerformClick()
                                       End Sub)
        form.ButtonAdd.PerformClick()
        ' Saving writes a new file, and the reread list has one entry more.
        Assert.Equal(before + 1, form.ListBoxSapAccess.Items.Count)
        ' Entries read SysId and Suser, so the new config is picked as "TST - SCANUSER".
        form.ListBoxSapAccess.SelectedItem = "TST - SCANUSER"
        WhenShown(Of FormAddSapAccess)(Sub(f)
                                           listed.Add(f.TextBoxApplicationServer.Text & " " & f.TextBoxClient.Text & " " & f.TextBoxPassword.Text)
                                           f.TextBoxUser.Text = "OTHER"
                                           f.ButtonSave.PerformClick()
                                       End Sub)
        form.ButtonEdit.PerformClick()
        ' The edit dialog shows the stored server, client and password.
        Assert.Equal("127.0.0.1 800 secret", listed.Single())
        ' The edit keeps the config's fields that the dialog does not show.
        Dim index = form.ListBoxSapAccess.Items.IndexOf("TST - OTHER")
        ' The edited user shows in the reread list as "TST - OTHER".
        Assert.True(index > -1)
        form.ListBoxSapAccess.SelectedIndex = index
        ' Delete removes that file, leaving the count the list had before the add.
        form.ButtonDelete.PerformClick()
        Assert.Equal(before, form.ListBoxSapAccess.Items.Count)
        form.Close()
    End Sub

    <Fact>
    Public Sub BatchInputsListShowsUsersAndDeletes()
        Dim folder = Path.Combine(Work, "config", "TELMEDOR", "ScanGWK")
        ' The folder must exist before SaveXML writes into it.
        Directory.CreateDirectory(folder)
        ' Three recordings of one transaction code, told apart by their field name.
        For Each name In {"listed1", "listed2", "listed3"}
            Dim bdc As New BDC_data With {.TCode = "LISTED"}
            bdc.Add("P", "1", "X", name, "")
            BDC_CollectionSerialized.SaveXML(bdc, Path.Combine(folder, name & ".bdc"))
        Next
        ' The installed scanner uses the second recording, so only that one has an association.
        Dim scanner = NewScanner("reader", EServiceAccess.BatchInput)
        scanner.BatchInputConfigPath = Path.Combine(folder, "listed2.bdc")
        Install(ServiceName & "BDC", scanner)
        Dim form As New FormBatchInputList()
        form.Show()
        ' A function rather than a list, so each call rereads the list box after a delete; other
        ' recordings there are filtered out by the transaction code.
        Dim listed = Function() form.ListBoxBatchInput.Items.Cast(Of BDC_data)().Where(Function(b) b.TCode = "LISTED").ToList()
        form.ListBoxBatchInput.SelectedItem = listed().First(Function(b) b.AllInstructions(0).FNAM = "listed2")
        ' The association entry reads service name, " - ", scanner name.
        Assert.Equal({ServiceName & "BDC - reader"}, form.ListBoxBatchInputAssociation.Items.Cast(Of String)().ToArray())
        ' Each Delete removes the file of the selected recording, and only that one.
        While listed().Count > 0
            ' Each pass deletes the last of the three and checks that exactly one fewer remains,
            ' so the loop ends after three deletes.
            Dim selected = listed().Last()
            Dim others = listed().Count - 1
            form.ListBoxBatchInput.SelectedItem = selected
            form.Button2.PerformClick()
            Assert.False(File.Exists(Path.Combine(folder, selected.AllInstructions(0).FNAM & ".bdc")))
            Assert.Equal(others, listed().Count)
        End While
        form.Close()
    End Sub

    <Fact>
    Public Sub GlobalParametersSetAndReset()
        Dim form As New FormGlobalParameters()
        form.Show()
        ' Here the parameter's default value is its own name.
        Dim item = form.ListViewParameters.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "CALL_TRANSACTION_FROM_TABLE")
        Assert.Equal("CALL_TRANSACTION_FROM_TABLE", item.SubItems(1).Text)
        item.Selected = True
        form.TextBoxValue.Text = "Z_CALL_TRANSACTION"
        ' Set writes the text box value for the selected parameter.
        form.ButtonSet.PerformClick()
        Assert.Equal("Z_CALL_TRANSACTION", MRegistry.GetGlobalParameter(MRegistry.GlobalParameter.CALL_TRANSACTION_FROM_TABLE))
        ' The reload after Set cleared the selection, so the row is selected again before Reset.
        form.ListViewParameters.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "CALL_TRANSACTION_FROM_TABLE").Selected = True
        ' Reset deletes the stored value; both MRegistry and the reloaded list then give the
        ' default.
        form.ButtonReset.PerformClick()
        Assert.Equal("CALL_TRANSACTION_FROM_TABLE", MRegistry.GetGlobalParameter(MRegistry.GlobalParameter.CALL_TRANSACTION_FROM_TABLE))
        Assert.Equal("CALL_TRANSACTION_FROM_TABLE", form.ListViewParameters.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "CALL_TRANSACTION_FROM_TABLE").SubItems(1).Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub LogsShowTheServiceEntries()
        Dim name = ServiceName & "LOG"
        Install(name, NewScanner("reader", EServiceAccess.WebService))
        ' Entries begin with the service name and a colon; the second uses the name in lower case.
        EventLog.WriteEntry("Keyence Scanner Service", name & ":Scanner:reader;scan:LOGGED")
        EventLog.WriteEntry("Keyence Scanner Service", name.ToLower() & ":Stopped " & name)
        ' With Nothing, the log form shows every entry's full text.
        Dim complete As New FormLog(Nothing)
        complete.Show()
        Assert.Contains(name & ":Scanner:reader;scan:LOGGED", complete.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        Dim specific As New FormLog(New ServiceInformation(name))
        specific.Show()
        ' Filtered to the service, both entries are listed without their name prefix, the
        ' lower-case one included, so the filter ignores case.
        Assert.Equal({"Scanner:reader;scan:LOGGED", "Stopped " & name}, specific.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
        Assert.Equal("Filter: " & name, specific.Label1.Text)
        complete.Close()
        specific.Close()
    End Sub

    <Fact>
    Public Sub LicenceActivationWithAnInvalidKeyStaysUnlicensed()
        Dim name = ServiceName
        Install(name, NewScanner("reader", EServiceAccess.WebService))
        Dim label As String = Nothing
        WhenShown(Of FormAddService)(
            Sub(f)
                WhenShown(Of FormLicence)(Sub(l)
                                              l.TextBoxKunde.Text = "4711"
                                              l.TextBoxKundeName.Text = "Test Customer"
                                              l.TextBoxLicenseKey.Text = "0123456789ABCDEF0123456789ABCDEF"
                                              l.ButtonActivate.PerformClick()
                                          End Sub)
                ' Button3 opens FormLicence; the activation with an invalid key leaves the label
                ' at "Not licenced".
                f.Button3.PerformClick()
                label = f.Label1.Text
                f.ButtonCancel.PerformClick()
            End Sub)
        Call New FormAddService(New ServiceInformation(name)).ShowDialog()
        Assert.Equal("Not licenced", label)
        Assert.False(Lizenz.Licensed)
        ' The key is stored even though activation failed.
        Assert.Equal("0123456789ABCDEF0123456789ABCDEF", MRegistry.regKey.GetValue("licencekey"))

        Dim about As New formAbout()
        about.Show()
        ' The about form names the customer from MRegistry.KundeName and shows a licence line
        ' beginning "License:  valid until".
        Assert.Equal("Customer: " & MRegistry.KundeName, about.LabelCompany.Text)
        Assert.StartsWith("License:  valid until", about.LabelLicense.Text)
        about.Close()

        ' Started without an argument, the configuration program writes the licence into the base
        ' key itself, also once its service list has reloaded.
        Dim serviceKey = MRegistry.regKey
        ' The base key's licence values are read before the test changes them, so the Finally
        ' block can restore them.
        Dim base = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\TELMEDOR\ScanGWK\")
        Dim values = {"licencekey", "CIDK", "costumer"}
        Dim kept = values.Select(Function(v) base.GetValue(v)).ToArray()
        ' MRegistry.regKey is shared by all tests, so it points at the base key only inside this
        ' Try and is set back in Finally.
        MRegistry.regKey = base
        Try
            Dim form As New FormConfiguration()
            form.Show()
            form.ButtonRefresh.PerformClick()
            WhenShown(Of FormAddService)(
                Sub(f)
                    WhenShown(Of FormLicence)(Sub(l)
                                                  l.TextBoxLicenseKey.Text = "SHORT"
                                                  WhenMessage("OK", texts)
                                                  l.ButtonActivate.PerformClick()
                                              End Sub)
                    f.Button3.PerformClick()
                    f.ButtonCancel.PerformClick()
                End Sub)
            ' Button3 here edits the selected service from the configuration screen, opening
            ' FormAddService.
            Select_(form, name).Button3.PerformClick()
            ' A key shorter than required is answered with this message and still written to the
            ' base key.
            Assert.Equal({"NOK: LK too short: SHORT"}, texts)
            Assert.Equal("SHORT", base.GetValue("licencekey"))
            Assert.False(Lizenz.Licensed)
            form.Close()
        Finally
            For i = 0 To values.Length - 1
                ' A value absent before is deleted again, with DeleteValue told not to throw when
                ' it is missing; any other is written back.
                If kept(i) Is Nothing Then base.DeleteValue(values(i), False) Else base.SetValue(values(i), kept(i))
            Next
            MRegistry.regKey = serviceKey
        End Try
    End Sub
End Class
