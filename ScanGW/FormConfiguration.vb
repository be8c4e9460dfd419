''' <summary>
''' Lists the Windows services whose service name starts with SCANGWK and shows each one's alias and
''' status in ListView1. From here the user can add, edit, start, stop and uninstall those services,
''' and open log and settings dialogs. LoadServices rebuilds both the list view and
''' servicesInformation from the service controller on load, on every timer tick and after each
''' action, and tries to keep the previous selection. GetCurrentSelectedServiceInformation maps the
''' selected row back to its ServiceInformation by comparing the row text with the alias, ignoring
''' case. Actions that change a service pause the UI thread for two seconds before reloading.
''' </summary>
Public Class FormConfiguration
    ''' <summary>
    ''' Holds one ServiceInformation per ListView1 row, in the same order, because LoadServices
    ''' appends both together; it is cleared and refilled on every reload.
    ''' </summary>
    Private servicesInformation As New List(Of ServiceInformation)
    Private Sub FormConfiguration_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The list is filled once before the timer is enabled, so the first tick only refreshes a
        ' view that is already populated.
        LoadServices()
        TimerUpdateServices.Enabled = True
    End Sub

    Public Function GetCurrentSelectedServiceInformation() As ServiceInformation
        Dim selectedService As ServiceInformation = Nothing
        ' Returns Nothing when no row is selected. Otherwise it checks every non-null, non-empty
        ' entry and compares its upper-cased alias with the first selected row's text; if several
        ' aliases match, the last one wins, and an exception during the comparison just skips that
        ' entry.
        If Not IsNothing(ListView1.SelectedIndices) AndAlso ListView1.SelectedIndices.Count > 0 AndAlso ListView1.SelectedIndices(0) > -1 Then
            For i As Integer = 0 To servicesInformation.Count - 1
                If Not IsNothing(servicesInformation(i)) AndAlso Not ServiceInformation.IsNullOrEmpty(servicesInformation(i)) Then

                    Try


                        If ListView1.SelectedItems(0).Text.ToUpper = servicesInformation(i).ServiceAlias?.ToUpper Then
                            selectedService = servicesInformation(i)
                        End If


                    Catch ex As Exception

                    End Try

                End If

            Next
        End If
        Return selectedService
    End Function
    Private Sub LoadServices()
        ' The selection is saved both as an object and as a row index before the list is cleared,
        ' so it can be restored after the rebuild.
        Dim currentservice = Me.GetCurrentSelectedServiceInformation
        Dim activeIndex As Integer = -1
        If ListView1.SelectedIndices.Count > 0 Then
            activeIndex = ListView1.SelectedIndices(0)
        End If

        ListView1.Items.Clear()
        servicesInformation.Clear()
        ' GetServices returns every installed service, and only names beginning with SCANGWK in
        ' any case are kept; for example ScanGWK_A matches but ScanGW does not.
        Dim allServices() As ServiceProcess.ServiceController = ServiceProcess.ServiceController.GetServices()

        Dim serviceIndex As Integer = 0

        ' CreateSubKey opens the key under HKLM for writing and creates it if it is absent.
        Dim currentvalue = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\TELMEDOR\ScanGWK\")


        For i As Integer = 0 To allServices.Length - 1

            If allServices(i).ServiceName.ToUpper().StartsWith("SCANGWK") Then
                ' ServiceInformation is built from the display name, and its own ServiceName is
                ' what a fresh controller uses to read the status. Any status other than Running,
                ' Stopped or Paused, such as StartPending or StopPending, is shown as N/A.
                Dim ServiceInfo As New ServiceInformation(allServices(i).DisplayName)
                Dim x As New ServiceProcess.ServiceController(ServiceInfo.ServiceName)
                Dim xStr As String

                Select Case x.Status

                    Case ServiceProcess.ServiceControllerStatus.Running
                        xStr = "Running"

                    Case ServiceProcess.ServiceControllerStatus.Stopped
                        xStr = "Stopped"
                    Case ServiceProcess.ServiceControllerStatus.Paused
                        xStr = "Paused"

                    Case Else
                        xStr = "N/A"
                End Select
                x.Dispose()
                ' The row text is the alias and the second column the status text; the matching
                ' ServiceInformation is appended at the same position, which keeps row index and
                ' list index aligned.
                ListView1.Items.Add(ServiceInfo.ServiceAlias).SubItems.Add(xStr)

                servicesInformation.Add(ServiceInfo)
                serviceIndex = serviceIndex + 1


            End If


        Next
        ' Every controller returned by GetServices is disposed once the scan no longer needs it.
        For Each service In allServices
            service.Dispose()
        Next
        ' When no services remain, the scanner list is cleared here, since no selection change
        ' will fire to clear it.
        If servicesInformation.Count = 0 Then
            ListBox1.Items.Clear()
        End If
        ' IndexOf looks up the previously selected entry in the new list using
        ' ServiceInformation's equality. If it is not found, the old row index is reused when
        ' still in range, otherwise row 0 is chosen; for example, row 3 was selected and only 2
        ' rows remain, so row 0 gets selected.
        Dim previousIndex = servicesInformation.IndexOf(currentservice)
        If ListView1.Items.Count > 0 Then
            If previousIndex < 0 Then
                If (activeIndex > -1) And (activeIndex < ListView1.Items.Count) Then
                    ListView1.Items().Item(activeIndex).Selected = True
                Else
                    ListView1.Items().Item(0).Selected = True

                End If
            Else
                ListView1.Items().Item(previousIndex).Selected = True
            End If
        End If

        ' Input focus moves to the list view after every reload, including those triggered by the
        ' timer.
        ListView1.Focus()
        ListView1.Select()


    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Passing Nothing opens the dialog for a new service; after it closes the form is blocked
        ' for two seconds before reloading.
        Dim addService = New FormAddService(Nothing)
        addService.ShowDialog()
        Threading.Thread.Sleep(2000)
        LoadServices()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If Not IsNothing(ListView1.SelectedIndices) AndAlso ListView1.SelectedIndices.Count > 0 Then
            If ListView1.SelectedIndices(0) > -1 Then
                Dim servicetodelete As ServiceInformation = Nothing
                ' The selected row is matched against the service name when the alias is null and
                ' against the alias otherwise, ignoring case; the last match wins.
                For i As Integer = 0 To servicesInformation.Count - 1
                    If IsNothing(servicesInformation(i).ServiceAlias) Then
                        If ListView1.SelectedItems(0).Text.ToString().ToUpper = servicesInformation(i).ServiceName.ToUpper Then
                            servicetodelete = servicesInformation(i)
                        End If
                    Else
                        If ListView1.SelectedItems(0).Text.ToString().ToUpper = servicesInformation(i).ServiceAlias.ToUpper Then
                            servicetodelete = servicesInformation(i)
                        End If
                    End If

                Next
                If Not IsNothing(servicetodelete) Then
                    If MsgBox("Do you really want to uninstall the selected Service?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                        ' Double quotes are removed from the service name before it is wrapped in
                        ' quotes, so sc.exe receives it as one argument; a name ScanGWK1 gives
                        ' delete "ScanGWK1".
                        Dim arguments As String = "delete """ & Replace(servicetodelete.ServiceName, """", "") & """"

                        Dim proc As New Process()
                        proc.StartInfo = New ProcessStartInfo("sc.exe", arguments)
                        proc.StartInfo.CreateNoWindow = True
                        ' The "runas" verb asks Windows for elevation. The registry subtree below
                        ' is removed only once sc.exe has deleted the service.
                        proc.StartInfo.Verb = "runas"
                        proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        Try
                            proc.Start()
                            ' WaitForExit blocks until sc.exe ends, so ExitCode holds its result
                            ' when it is read.
                            proc.WaitForExit()
                            If proc.ExitCode = 0 Then
                                Dim currentvalue = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\TELMEDOR\ScanGWK\")
                                ' Removes the subkey named exactly as the service name, together
                                ' with all of its children.
                                currentvalue.DeleteSubKeyTree(servicetodelete.ServiceName)
                            End If
                        Catch ex As Exception
                            ' A declined elevation, or an error while removing the service's
                            ' registry subtree, for example when it does not exist, is ignored.
                        Finally
                            proc.Dispose()

                        End Try
                    End If
                End If

            End If
            ' The pause and reload run whenever a row is selected, even if the user cancelled or
            ' no entry matched.
            Threading.Thread.Sleep(2000)
            LoadServices()

        End If
    End Sub

    Private Sub ButtonRefresh_Click(sender As Object, e As EventArgs) Handles ButtonRefresh.Click
        LoadServices()
    End Sub

    Private Sub ButtonRunService_Click(sender As Object, e As EventArgs) Handles ButtonRunService.Click
        Dim selectedService = GetCurrentSelectedServiceInformation()
        If Not IsNothing(selectedService) Then
            Dim x As New ServiceProcess.ServiceController(selectedService.ServiceName)
            ' Lizenz is initialized with the selected service's name before each start attempt,
            ' and Start is called only when Licensed is then true. A failed start shows a message
            ' and the list still reloads; an unlicensed service gets only a message and no reload.
            Lizenz.Initialize(MRegistry.Kunde, MRegistry.LicenceKey, selectedService.ServiceName, MRegistry.KundeName, True)
            If Lizenz.Licensed Then

                Try
                    x.Start()

                Catch ex As Exception
                    MsgBox("Service could not be started.")

                End Try
                Threading.Thread.Sleep(2000)
                LoadServices()
            Else
                MsgBox("Not licensed: " & selectedService.ServiceName)
            End If

        End If

    End Sub

    Private Sub ButtonStopService_Click(sender As Object, e As EventArgs) Handles ButtonStopService.Click
        Dim selectedService = GetCurrentSelectedServiceInformation()
        If Not IsNothing(selectedService) Then
            Dim x As New ServiceProcess.ServiceController(selectedService.ServiceName)
            ' Stop is requested only for a running service, so paused or pending ones are left
            ' alone; the pause and reload happen even when nothing is selected.
            If x.Status = ServiceProcess.ServiceControllerStatus.Running Then
                Try
                    x.Stop()
                Catch ex As Exception
                    MsgBox("Service could not be stopped.")
                End Try
            End If
        End If
        Threading.Thread.Sleep(2000)
        LoadServices()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim selectedService = GetCurrentSelectedServiceInformation()
        If Not IsNothing(selectedService) Then
            Dim x As New ServiceProcess.ServiceController(selectedService.ServiceName)
            ' A running service is stopped only if the user agrees; the edit dialog opens in
            ' either case with the existing settings.
            If x.Status = ServiceProcess.ServiceControllerStatus.Running Then
                If MsgBox("The service is currently running. In order to modify it, it has to be stopped. Do you want to stop the service?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    x.Stop()
                    Threading.Thread.Sleep(2000)
                    LoadServices()
                End If

            End If
            Dim addService = New FormAddService(selectedService)
            ' The dialog's result replaces the old entry at its position if that entry is still in
            ' the list. When the stop branch has already reloaded, the old object may be gone and
            ' index is -1; the reload below rebuilds the list anyway.
            Dim newserviceInformation As ServiceInformation = addService.ShowDialog()
            Dim index = servicesInformation.IndexOf(selectedService)
            If index > -1 Then
                servicesInformation(index) = newserviceInformation
            End If


            Threading.Thread.Sleep(2000)
            LoadServices()
        End If
    End Sub

    Private Sub ButtonLog_Click(sender As Object, e As EventArgs) Handles ButtonLog.Click
        ' Nothing opens the log dialog without a particular service; the specific-log button
        ' passes the selected service instead.
        Dim showLog = New FormLog(Nothing)
        showLog.ShowDialog()

    End Sub

    Private Sub ButtonSpecificLog_Click(sender As Object, e As EventArgs) Handles ButtonSpecificLog.Click
        Dim selectedService = GetCurrentSelectedServiceInformation()
        If Not IsNothing(selectedService) Then
            Dim showLog = New FormLog(selectedService)
            showLog.ShowDialog()
        End If

    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        ' The scanner list is cleared, refilled with the ScannerId of each of the selected
        ' service's ScannerIds, and its first item is selected when there is at least one.
        ListBox1.Items.Clear()
        Dim selectedService = GetCurrentSelectedServiceInformation()
        If Not IsNothing(selectedService) Then

            For i As Integer = 0 To selectedService.ScannerIds.Count - 1
                ListBox1.Items.Add(selectedService.ScannerIds(i).ScannerId)

            Next
            If ListBox1.SelectedIndex < 0 And selectedService.ScannerIds.Count > 0 Then
                ListBox1.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' This dialog and those below are shown modally, and the service list is not reloaded after
    ''' they close.
    ''' </summary>
    Private Sub ButtonSapAccess_Click(sender As Object, e As EventArgs) Handles ButtonSapAccess.Click
        Dim sapAccessForm As FormSapAccess = New FormSapAccess
        sapAccessForm.ShowDialog()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim form As FormBatchInputList = New FormBatchInputList
        form.ShowDialog()
    End Sub

    Private Sub TimerUpdateServices_Tick(sender As Object, e As EventArgs) Handles TimerUpdateServices.Tick
        ' The timer is off while LoadServices runs and is switched back on afterwards, which
        ' restarts its interval from the end of the reload.
        TimerUpdateServices.Enabled = False
        LoadServices()
        TimerUpdateServices.Enabled = True
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

    Private Sub ButtonAbout_Click(sender As Object, e As EventArgs) Handles ButtonAbout.Click
        Dim aboutForm = New formAbout
        aboutForm.ShowDialog()
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim parametersForm = New FormGlobalParameters
        parametersForm.ShowDialog()
    End Sub

End Class
