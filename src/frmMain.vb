' Builds a list of computer names and, on a background worker, reads each reachable machine's
' installed-application entries from the remote registry through WMI, writing a plain text or HTML
' report. The list comes from a "net view" output file, which is parsed into names such as
' "\\PC01", and can be edited by hand in the ListView. Start copies the list, count, pattern and
' report path into form fields, and the worker reads only those fields. While it runs, the worker
' updates the shared counter and current host name, which ProgressChanged shows on the UI thread,
' and RunWorkerCompleted re-enables the controls. At load the form also compares the running
' version with a version number downloaded from a remote text file.
Imports System.IO
Imports Microsoft.Win32
Imports System.Management
Imports System.ComponentModel
Imports System.Net.NetworkInformation
Imports System.Text.RegularExpressions

Public Class frmMain
    ''' <summary>
    ''' Number of ListView items captured at Start. It bounds the worker's loop and is the progress
    ''' bar's maximum.
    ''' </summary>
    Dim cc As Integer = 0
    ''' <summary>
    ''' Count of list entries that had a usable host name, and so were actually attempted. Start
    ''' resets it, the worker increments it, and ProgressChanged uses it directly as the bar value,
    ''' so it never exceeds cc.
    ''' </summary>
    Dim at As Integer = 0
    ''' <summary>
    ''' Host name the worker is about to scan. ProgressChanged reads it for the status label, so the
    ''' label can already show a later host by the time it is painted.
    ''' </summary>
    Dim cpc As String
    ''' <summary>
    ''' Fixed array with slots 0 to 5000. Start fills slots 0 to cc - 1 from the ListView, so the
    ''' worker thread never reads the control. Slots beyond cc keep values from earlier runs but are
    ''' never read.
    ''' </summary>
    Dim ListForWork(5000) As String
    ''' <summary>
    ''' Set by cbAll. When it is True, DoWork writes every application on each host instead of
    ''' searching for the pattern.
    ''' </summary>
    Dim blnAll As Boolean = False
    ''' <summary>
    ''' Set by cbHTML. It decides whether each report line is written as an HTML table row or as
    ''' plain text.
    ''' </summary>
    Dim blnHTML As Boolean = False
    ''' <summary>
    ''' The pattern and the report path are copied at Start for the same reason.
    ''' </summary>
    Dim strName As String
    ''' <summary>
    ''' The report is opened with FileMode.Create, so each run replaces whatever was at this path.
    ''' </summary>
    Dim strLog As String

    ''' <summary>
    ''' Start needs the PC list file to exist, even though the machines scanned are the ListView
    ''' items, which may include names added by hand. Inputs are disabled so that the settings and
    ''' the list cannot change under the running worker.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        If Not My.Computer.FileSystem.FileExists(txtPCList.Text) Then
            MessageBox.Show("The PC List file must exist before running." & vbNewLine & "You can click the create list button to automatically create one.", "Missing file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' The count is taken once. Items removed or added after this point do not affect the
            ' run.
            cc = lvList.Items.Count

            cbHTML.Enabled = False
            cbAll.Enabled = False
            txtLog.Enabled = False
            txtPCList.Enabled = False
            btnBrowsePCList.Enabled = False
            btnBrowseLogFile.Enabled = False
            btnQuit.Enabled = False
            btnUpdates.Enabled = False

            ' The bar's Value is later set from at, which counts attempted hosts. This maximum
            ' therefore keeps that value in range.
            ProgressBar1.Maximum = cc
            Dim i As Integer = 0
            ' Copies the first column of each item. Both LoadList and the Add menu store names
            ' with a leading "\\", and the worker relies on that prefix.
            For i = 0 To cc - 1
                ListForWork(i) = lvList.Items(i).SubItems(0).Text
            Next
            ' Resetting here means a second run starts its progress from zero, not from the
            ' previous total.
            at = 0
            strName = txtName.Text
            strLog = txtLog.Text

            ' The worker starts only after every field it reads has been set above. Start is then
            ' disabled so that the busy worker cannot be started again.
            bw1.RunWorkerAsync()
            btnStart.Enabled = False
            btnAbort.Enabled = True
            btnCreatePcList.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only requests cancellation. The worker notices it at its next per-host check.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        bw1.CancelAsync()
    End Sub

    ''' <summary>
    ''' Setting txtPCList.Text fires txtPCList_TextChanged, which loads the list at once when the
    ''' default file exists.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        txtLog.Text = My.Application.Info.DirectoryPath & "\regscan.log"
        txtPCList.Text = My.Application.Info.DirectoryPath & "\pclist.txt"
        btnAbort.Enabled = False

        ' Runs quietly at startup. A newer version still brings up its prompt, but errors and an
        ' up-to-date result say nothing.
        CheckForUpdate()
    End Sub

    ''' <summary>
    ''' This checks a remote version text file. At start every failure is silent. Show = True, from
    ''' the Updates button, reports a download or parse error, and also reports when the running
    ''' version is current.
    ''' </summary>
    Private Sub CheckForUpdate(Optional ByVal Show As Boolean = False)
        ' Every failure, whether no connection, download error or unparsable text, falls through
        ' to the Catch.
        Try
            Dim Url As String = "http://www.toolvendor.example/latestversion/easyregscan.txt"
            Dim Client As System.Net.WebClient = New System.Net.WebClient
            ' The availability test and a 500 ms ping come before the download. An offline or
            ' unreachable server therefore ends the check quickly, without a WebClient request.
            If My.Computer.Network.IsAvailable Then
                If My.Computer.Network.Ping("www.toolvendor.example", 500) Then
                    ' The response is decoded with the system's default ANSI code page.
                    Dim sr As IO.StreamReader = New IO.StreamReader(Client.OpenRead(Url), System.Text.Encoding.Default)
                    Dim Txt As String = sr.ReadToEnd
                    sr.Dispose()
                    sr = Nothing
                    Client.Dispose()
                    Client = Nothing

                    ' The remote text is "major.minor": "1.10" gives major 1 and minor 10.
                    Dim MajorVersion As Integer = CInt(Split(Txt, ".")(0))
                    ' Text without a dot makes index (1) out of range, and a non-numeric part
                    ' makes CInt fail. Both land in the Catch.
                    Dim MinorVersion As Integer = CInt(Split(Txt, ".")(1))

                    ' The minor number is compared only when the major numbers are equal.
                    If MajorVersion > My.Application.Info.Version.Major Then
                        ' With the program at 1.5, a remote "2.0" is taken here, "1.7" by the next
                        ' branch, and "1.3" or "1.5" by the final Else.
                        If MessageBox.Show("A new version of EasyRegScan is available (" & MajorVersion & "." & MinorVersion & "). Do you want to go to the download page ?", "New version available", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                            Process.Start("http://www.toolvendor.example/downloads/")
                        End If
                    ElseIf MajorVersion = My.Application.Info.Version.Major AndAlso MinorVersion > My.Application.Info.Version.Minor Then
                        If MessageBox.Show("A new version of EasyRegScan is available (" & MajorVersion & "." & MinorVersion & "). Do you want to go to the download page ?", "New version available", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                            Process.Start("http://www.toolvendor.example/downloads/")
                        End If
                    Else
                        ' An up-to-date result is reported only when the user asked through the
                        ' Updates button.
                        If Show Then
                            If MessageBox.Show("You are currently running the latest version of EasyRegScan (" & MajorVersion & "." & MinorVersion & ")." & vbNewLine & "Would you still like to visit the Website to check for news ?", "EasyRegScan", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                Process.Start("http://www.toolvendor.example/")
                            End If
                        End If
                    End If
                End If
            End If
        Catch
            ' Err.Description holds the message of the exception caught by this Try.
            If Show Then MessageBox.Show("Unable to check for updates : " & Err.Description, "EasyRegScan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Always writes pclist.txt in the program folder, whatever path txtPCList currently shows.
    ''' </summary>
    Private Sub btnCreatePcList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreatePcList.Click
        Dim ListPath As String = My.Application.Info.DirectoryPath & "\pclist.txt"
        If My.Computer.FileSystem.FileExists(ListPath) Then
            ' Cancel leaves both the existing file and the loaded list untouched.
            If MessageBox.Show(ListPath & " already exist. Are you sure you want to overwrite it?", "Warning!", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End If
        ' net view prints machines as lines starting with "\\NAME", which LoadList picks out. The
        ' output goes to pclist.txt beside the program, and Shell waits until it is written.
        Shell("cmd /C C:\WINDOWS\system32\net.exe view > """ & ListPath & """", AppWinStyle.MinimizedFocus, True, -1)
        ' When the path changes, this assignment fires TextChanged, which already calls LoadList.
        ' The explicit call below still reloads when the box already held this path and no change
        ' event fires.
        txtPCList.Text = ListPath
        MessageBox.Show("The file was created and loaded succesfully.", "File Loaded", MessageBoxButtons.OK, MessageBoxIcon.Information)

        LoadList()
    End Sub

    ''' <summary>
    ''' Clears the ListView and refills it from the file. Only lines beginning with a backslash
    ''' count; header and footer lines of "net view" output are ignored. Start is enabled only when
    ''' at least one name was found, and every failure leaves a single message item with Start
    ''' disabled.
    ''' </summary>
    Sub LoadList()
        If Not My.Computer.FileSystem.FileExists(txtPCList.Text) Then
            btnStart.Enabled = False
            MessageBox.Show("File was not found. Please click Create list before asking to reload.", "EasyRegScan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            lvList.Items.Clear()
            Try
                Dim fs As New FileStream(txtPCList.Text, FileMode.Open, FileAccess.Read)
                Dim sr As New StreamReader(fs)
                Dim goodLine As Boolean = False
                Do While Not sr.EndOfStream

                    Dim str As String = sr.ReadLine()
                    If str.IndexOf("\") = 0 Then 'This is to check if the line is only a computer name
                        ' A line such as "\\PC01      Office PC" becomes "\\PC01": the text before
                        ' the first space, in upper case. A line with no space is kept whole.
                        If str.IndexOf(" ") < 0 Then 'Data format in this line
                            lvList.Items.Add(str.Substring(0).ToUpper())
                        Else
                            lvList.Items.Add(str.Substring(0, str.IndexOf(" ")).ToUpper())
                        End If
                        goodLine = True
                    End If

                Loop
                ' The placeholder is added as an ordinary item, so Start is disabled to keep it
                ' from being scanned as a host.
                If Not goodLine Then
                    lvList.Items.Add("No computers found in list")
                    btnStart.Enabled = False
                Else
                    btnStart.Enabled = True
                End If
                ' The reader and stream are closed only on the success path. Any exception jumps
                ' straight to a Catch.
                sr.Close()
                fs.Close()
            Catch Ex As ArgumentOutOfRangeException
                lvList.Items.Clear()
                lvList.Items.Add("The file is of wrong format. Please see the Net View formatting.")
                btnStart.Enabled = False
            Catch
                lvList.Items.Clear()
                lvList.Items.Add("Unable to open file.")
                btnStart.Enabled = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Only requests cancellation. The run stops after the current host, and RunWorkerCompleted
    ''' then restores the controls.
    ''' </summary>
    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        bw1.CancelAsync()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It has two branches of the same shape: a pattern search when
    ''' blnAll is False, and a full inventory otherwise. Each entry is pinged, connected to through
    ''' WMI StdRegProv, and its HKLM Uninstall subkeys are read. Per-host failures become report
    ''' lines and the loop moves on. Failures to create or write the report are shown as a message,
    ''' and DoWork returns normally.
    ''' </summary>
    Private Sub bw1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bw1.DoWork
        Dim bFound As Boolean = False
        If ListForWork.Count = 0 Then
            MessageBox.Show("No computers in list.", "Missing Computers", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            If Not blnAll Then
                Try
                    ' Opening the report comes first. A bad path or a locked file sends control to
                    ' the outer Catch before any host is touched.
                    Dim fs As New FileStream(strLog, FileMode.Create)
                    Dim sw As New StreamWriter(fs)

                    If blnHTML Then
                        sw.WriteLine("<html><head><title>EasyRegScan report</title></head><body bgcolor='#eeeeee'>")
                        sw.WriteLine("<table border><tr><td>")
                        sw.WriteLine("<font size=4>Looking for " & strName & " - " & DateTime.Now.ToString & "</font></td></tr>")
                        sw.WriteLine("<tr><td><b>Found on (application detail)</b></td></tr>")
                    Else
                        sw.WriteLine("")
                        sw.WriteLine("Looking for " & strName & " - " & DateTime.Now.ToString)
                    End If

                    Dim i As Integer = 0
                    For i = 0 To cc - 1
                        Dim cp As String = ListForWork(i)
                        ' "\\PC01" becomes "PC01" by dropping the first two characters. A name
                        ' without a leading backslash becomes "" and is skipped below.
                        If cp.IndexOf("\") = 0 Then
                            cp = cp.Substring(2)
                        Else
                            cp = ""
                        End If

                        Try

                            cpc = cp
                            If cp = "" Then
                                ' Skipped entries jump out of the Try before at is incremented and
                                ' before the cancellation check.
                                Exit Try
                            End If

                            at = at + 1
                            ' With cc = 4 and the second host, at = 2 gives CInt(50.0) = 50.
                            ' ProgressChanged ignores this percentage and reads at instead.
                            Dim percentDone As Integer = CInt((at / cc) * 100)
                            bw1.ReportProgress(percentDone)

                            ' getPingTime returns "OK" only for IPStatus.Success. Any other text,
                            ' including a ping exception message, sends the host to the "Unable to
                            ' scan" line.
                            If getPingTime(cp, 1000) = "OK" Then
                                Dim KeyPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\"
                                Dim oScope As ManagementScope = _
                                    New ManagementScope()
                                oScope.Path.Server = cp
                                oScope.Path.NamespacePath = "root\default"
                                oScope.Options.EnablePrivileges = True
                                ' Five seconds for the search; the inventory branch allows three.
                                Dim oTime As TimeSpan = New TimeSpan(0, 0, 0, 5)
                                oScope.Options.Timeout = oTime
                                ' Connection failures such as access denied or an unreachable RPC
                                ' service throw here. The per-host Catch then writes them with
                                ' their description.
                                oScope.Connect()

                                ' StdRegProv lives in root\default on the remote machine. Its
                                ' methods take a hive handle and a subkey path and return values
                                ' through out-parameters.
                                Dim oClass As ManagementClass = New ManagementClass("stdRegProv")
                                oClass.Scope = oScope

                                Dim inParams As ManagementBaseObject = _
                                    oClass.GetMethodParameters("EnumKey")
                                ' &H80000002 is the HKEY_LOCAL_MACHINE root. The L suffix hands
                                ' StdRegProv a positive Long for its hDefKey parameter, here and in
                                ' every call below.
                                inParams.SetPropertyValue("hDefKey", &H80000002L)
                                inParams.SetPropertyValue("sSubKeyName", KeyPath)
                                Dim outParams As ManagementBaseObject = _
                                    oClass.InvokeMethod("EnumKey", inParams, Nothing)
                                ' Each name is one uninstall entry under the key. If sNames comes
                                ' back Nothing, the For Each below throws and the per-host Catch
                                ' records the host.
                                Dim subkeys() As String = _
                                    CType(outParams.Properties("sNames").Value, String())
                                For Each subkey As String In subkeys
                                    inParams = oClass.GetMethodParameters("GetStringValue")
                                    inParams.SetPropertyValue("hDefKey", &H80000002L)
                                    inParams.SetPropertyValue("sSubKeyName", KeyPath & subkey)
                                    inParams.SetPropertyValue("sValueName", "DisplayName")
                                    outParams = oClass.InvokeMethod("GetStringValue", inParams, Nothing)
                                    ' sValue is Nothing when an entry has no DisplayName. Visual
                                    ' Basic's = treats Nothing as equal to "", so the test below
                                    ' skips such entries.
                                    Dim result1 As String = outParams("sValue")

                                    If Not result1 = "" Then
                                        ' IsMatch looks for the pattern anywhere in the name and
                                        ' is case-sensitive, so "Reader" matches "PDF Reader 9".
                                        ' An invalid pattern throws on the first named entry of
                                        ' each host, and every host is then reported as "Unable to
                                        ' scan".
                                        If Regex.IsMatch(result1, strName) Then
                                            bFound = True
                                            If blnHTML Then
                                                sw.WriteLine("<tr><td>Found on " & System.Net.WebUtility.HtmlEncode(cp) & " : " & System.Net.WebUtility.HtmlEncode(result1) & "</td></tr>")
                                            Else
                                                sw.WriteLine("Found on " & cp & " : " & result1)
                                            End If
                                            ' Stops at the first matching entry, so each host
                                            ' contributes at most one "Found on" line.
                                            Exit For
                                        ElseIf result1 = strName Then
                                            bFound = True
                                            If blnHTML Then
                                                sw.WriteLine("<tr><td>Found on " & System.Net.WebUtility.HtmlEncode(cp) & " : " & System.Net.WebUtility.HtmlEncode(result1) & "</td></tr>")
                                            Else
                                                sw.WriteLine("Found on " & cp & " : " & result1)
                                            End If
                                            Exit For
                                        End If
                                    End If
                                Next
                            Else
                                ' A host that did not answer the ping gets one line. Its name is
                                ' written without HTML encoding.
                                If blnHTML Then
                                    sw.WriteLine("<tr><td>Unable to scan " & cp & " :: Try to ping the computer to make sure it is reachable</td></tr>")
                                Else
                                    sw.WriteLine("Unable to scan " & cp & " :: Try to ping the computer to make sure it is reachable.")
                                End If
                            End If

                            ' Cancellation is checked after each host, scanned or not answering
                            ' the ping, so Abort waits for the current machine's WMI calls or
                            ' timeouts.
                            If bw1.CancellationPending Then
                                e.Cancel = True
                                If blnHTML Then
                                    sw.WriteLine("</table><br /><br />Canceled by user. - " & DateTime.Now.ToString & "<br /><br />")
                                Else
                                    sw.WriteLine("Canceled by user. - " & DateTime.Now.ToString)
                                End If
                                Exit For
                            End If
                        Catch
                            If blnHTML Then
                                sw.WriteLine("<tr><td>Unable to scan " & System.Net.WebUtility.HtmlEncode(cp) & " :: " & System.Net.WebUtility.HtmlEncode(Err.Description) & "</td></tr>")
                            Else
                                sw.WriteLine("Unable to scan " & cp & " :: " & Err.Description)
                            End If

                            If bw1.CancellationPending Then
                                e.Cancel = True
                                If blnHTML Then
                                    sw.WriteLine("</table><br /><br />Canceled by user. - " & DateTime.Now.ToString & "<br /><br />")
                                Else
                                    sw.WriteLine("Canceled by user. - " & DateTime.Now.ToString)
                                End If
                                Exit For
                            End If

                        End Try
                    Next

                    ' bFound is set only by a written match, so this line appears once for the
                    ' whole report.
                    If Not bFound Then
                        If blnHTML Then
                            sw.WriteLine("<tr><td>The application was not found on any computer.</td></tr>")
                        Else
                            sw.WriteLine("The application was not found on any computer.")
                        End If
                    End If

                    ' Writes the closing line and closes the table opened in the header.
                    If blnHTML Then
                        sw.WriteLine("<tr><td><b>End looking for application : " & strName & " - " & DateTime.Now.ToString & "</b></td></tr></table><br /><br />")
                    Else
                        sw.WriteLine("End looking for application : " & strName & " - " & DateTime.Now.ToString)
                    End If
                    sw.Close()
                    fs.Close()
                Catch
                    If blnHTML Then
                        MessageBox.Show("</table><br /><br />Error : " & CStr(Err.Number()) & " - " & Err.Description & "<br /><br />")
                    Else
                        MessageBox.Show("Error : " & CStr(Err.Number()) & " - " & Err.Description)
                    End If
                    Exit Sub
                End Try
            Else
                ' Inventory branch: for each reachable host it writes a Start line, one line per
                ' uninstall entry that has a DisplayName (with its DisplayVersion, or "N/A"), then
                ' an End line.
                Try
                    Dim fs As New FileStream(strLog, FileMode.Create)
                    Dim sw As New StreamWriter(fs)

                    If blnHTML Then
                        sw.WriteLine("<html><head><title>EasyRegScan report</title></head><body bgcolor='#eeeeee'>")
                        sw.WriteLine("<table border><tr><td colspan='2'>")
                        sw.WriteLine("<font size=4>Looking for all applications - " & DateTime.Now.ToString & "</font></td></tr>")
                        sw.WriteLine("<tr><td><b>Application</b></td><td><b>Version</b></td></tr>")
                    Else
                        sw.WriteLine("")
                        sw.WriteLine("Looking for all applications - " & DateTime.Now.ToString)
                    End If

                    Dim i As Integer = 0
                    For i = 0 To cc - 1
                        Dim cp As String = ListForWork(i)
                        If cp.IndexOf("\") = 0 Then
                            cp = cp.Substring(2)
                        Else
                            cp = ""
                        End If

                        Try

                            cpc = cp
                            If cp = "" Then
                                Exit Try
                            End If

                            at = at + 1
                            Dim percentDone As Integer = CInt((at / cc) * 100)
                            bw1.ReportProgress(percentDone)

                            If getPingTime(cp, 1000) = "OK" Then
                                Dim KeyPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\"
                                Dim oScope As ManagementScope = _
                                    New ManagementScope()
                                oScope.Path.Server = cp
                                oScope.Path.NamespacePath = "root\default"
                                oScope.Options.EnablePrivileges = True
                                If blnHTML Then
                                    ' The Start line is written before Connect. A host that fails
                                    ' to connect therefore shows a Start line followed by an
                                    ' "Unable to scan" line and no End line.
                                    sw.WriteLine("<tr><td colspan='2'><b>Start for " & cp & "</b></td></tr>")
                                Else
                                    sw.WriteLine("============== Start for " & cp & " ==============")
                                End If
                                Dim oTime As TimeSpan = New TimeSpan(0, 0, 0, 3)
                                oScope.Options.Timeout = oTime
                                oScope.Connect()

                                Dim oClass As ManagementClass = New ManagementClass("stdRegProv")
                                oClass.Scope = oScope

                                Dim inParams As ManagementBaseObject = _
                                    oClass.GetMethodParameters("EnumKey")
                                inParams.SetPropertyValue("hDefKey", &H80000002L)
                                inParams.SetPropertyValue("sSubKeyName", KeyPath)
                                Dim outParams As ManagementBaseObject = _
                                    oClass.InvokeMethod("EnumKey", inParams, Nothing)
                                Dim subkeys() As String = _
                                    CType(outParams.Properties("sNames").Value, String())
                                For Each subkey As String In subkeys
                                    ' Default for entries that have no DisplayVersion value.
                                    Dim Version As String = "N/A"

                                    'Gets the DisplayName registry key value
                                    inParams = oClass.GetMethodParameters("GetStringValue")
                                    inParams.SetPropertyValue("hDefKey", &H80000002L)
                                    inParams.SetPropertyValue("sSubKeyName", KeyPath & subkey)
                                    inParams.SetPropertyValue("sValueName", "DisplayName")
                                    outParams = oClass.InvokeMethod("GetStringValue", inParams, Nothing)
                                    Dim result1 As String = outParams("sValue")

                                    'Gets the DisplayVersion registry key value
                                    inParams = oClass.GetMethodParameters("GetStringValue")
                                    inParams.SetPropertyValue("hDefKey", &H80000002L)
                                    inParams.SetPropertyValue("sSubKeyName", KeyPath & subkey)
                                    inParams.SetPropertyValue("sValueName", "DisplayVersion")
                                    outParams = oClass.InvokeMethod("GetStringValue", inParams, Nothing)
                                    ' A missing DisplayVersion returns Nothing. The = "" test is
                                    ' true for Nothing, so the entry reads "N/A".
                                    Version = outParams("sValue")
                                    If Version = "" Then
                                        Version = "N/A"
                                    End If

                                    ' The version is read for every entry, but only entries with a
                                    ' DisplayName are written.
                                    If Not result1 = "" Then
                                        If blnHTML Then
                                            sw.WriteLine("<tr><td>" & System.Net.WebUtility.HtmlEncode(result1) & "</td><td>" & System.Net.WebUtility.HtmlEncode(Version) & "</td></tr>")
                                        Else
                                            sw.WriteLine(result1 & " - Version: " & Version)
                                        End If
                                    End If
                                Next subkey

                                ' Checked after a host's applications are written and before its
                                ' End line, so a cancelled report ends without that host's End
                                ' line.
                                If bw1.CancellationPending Then
                                    e.Cancel = True
                                    If blnHTML Then
                                        sw.WriteLine("</table><br /><br />Canceled by user. - " & DateTime.Now.ToString & "<br /><br />")
                                    Else
                                        sw.WriteLine("Canceled by user. - " & DateTime.Now.ToString)
                                    End If
                                    Exit For
                                End If

                                If blnHTML Then
                                    sw.WriteLine("<tr><td colspan='2'><b>End for " & cp & "</b></td></tr>")
                                Else
                                    sw.WriteLine("============== End for " & cp & " ==============")
                                End If
                            Else
                                If blnHTML Then
                                    sw.WriteLine("<tr><td colspan='2'>Unable to scan " & cp & " :: Try to ping the computer to make sure it is reachable.</td></tr>")
                                Else
                                    sw.WriteLine("Unable to scan " & cp & " :: Try to ping the computer to make sure it is reachable.")
                                End If

                                ' Unreachable hosts have their own cancellation check, because the
                                ' check above sits inside the reachable branch.
                                If bw1.CancellationPending Then
                                    e.Cancel = True
                                    If blnHTML Then
                                        sw.WriteLine("</table><br /><br />Canceled by user. - " & DateTime.Now.ToString & "<br /><br />")
                                    Else
                                        sw.WriteLine("Canceled by user. - " & DateTime.Now.ToString)
                                    End If
                                    Exit For
                                End If
                            End If
                        Catch
                            ' Per-host failures, including Connect and EnumKey errors, are written
                            ' with the exception's description, and the run continues.
                            If blnHTML Then
                                sw.WriteLine("<tr><td colspan='2'>Unable to scan " & System.Net.WebUtility.HtmlEncode(cp) & " :: " & System.Net.WebUtility.HtmlEncode(Err.Description) & "</td></tr>")
                            Else
                                sw.WriteLine("Unable to scan " & cp & " :: " & Err.Description)
                            End If

                            If bw1.CancellationPending Then
                                e.Cancel = True
                                If blnHTML Then
                                    sw.WriteLine("</table><br /><br />Canceled by user. - " & DateTime.Now.ToString & "<br /><br />")
                                Else
                                    sw.WriteLine("Canceled by user. - " & DateTime.Now.ToString)
                                End If
                                Exit For
                            End If

                        End Try
                    Next

                    ' Writes the final line and closes the table.
                    If blnHTML Then
                        sw.WriteLine("<tr><td colspan='2'><font size=4>End looking for all applications - " & DateTime.Now.ToString & "</td></tr></table><br /><br />")
                    Else
                        sw.WriteLine("End looking for all applications - " & DateTime.Now.ToString)
                    End If
                    sw.Close()
                    fs.Close()
                Catch
                    If blnHTML Then
                        MessageBox.Show("</table><br /><br />Error : " & CStr(Err.Number()) & " - " & Err.Description & "<br /><br />")
                    Else
                        MessageBox.Show("Error : " & CStr(Err.Number()) & " - " & Err.Description)
                    End If
                    Exit Sub
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It reads the shared fields at and cpc, which hold the worker's latest
    ''' values, not e.ProgressPercentage.
    ''' </summary>
    Private Sub bw1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bw1.ProgressChanged
        ProgressBar1.Value = at
        Label4.Text = "Scanning : " & cpc
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns. A cancelled run and a normal run both re-enable
    ''' the controls that Start disabled. The e.Error branch, taken only when an exception escapes
    ''' DoWork, shows the message and leaves them disabled.
    ''' </summary>
    Private Sub bw1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw1.RunWorkerCompleted
        If e.Cancelled = True Then
            Label4.Text = "Canceled"
            ProgressBar1.Value = 0
            btnStart.Enabled = True
            btnAbort.Enabled = False
            btnCreatePcList.Enabled = True
            txtLog.Enabled = True
            txtPCList.Enabled = True
            btnBrowsePCList.Enabled = True
            btnBrowseLogFile.Enabled = True
            btnQuit.Enabled = True
            cbAll.Enabled = True
            cbHTML.Enabled = True
            btnUpdates.Enabled = True


            MessageBox.Show("Operation was canceled.", "EasyRegScan", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf e.Error IsNot Nothing Then
            MessageBox.Show("An error occurred : " & e.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ProgressBar1.Value = 0
            btnStart.Enabled = True
            btnAbort.Enabled = False
            btnCreatePcList.Enabled = True
            txtLog.Enabled = True
            txtPCList.Enabled = True
            btnBrowsePCList.Enabled = True
            btnBrowseLogFile.Enabled = True
            btnQuit.Enabled = True
            cbAll.Enabled = True
            cbHTML.Enabled = True
            btnUpdates.Enabled = True
            Label4.Text = "Finished"

            If MessageBox.Show("Output complete, do you want to view the result ?", "EasyRegScan", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Try
                    ' Opens the report with the program associated with its extension. Any failure
                    ' to launch is ignored.
                    Process.Start(txtLog.Text)
                Catch
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends one ICMP echo with the given timeout in milliseconds. It returns "OK" only on success
    ''' and otherwise returns a readable status text. Callers compare the result only with "OK". A
    ''' PingException, for example from an unresolvable name, is turned into a message instead of
    ''' being thrown.
    ''' </summary>
    Private Function getPingTime(ByVal adresseIP As String, ByVal timeOut As Integer) As String
        Dim monPing As New Ping
        Dim reponse As PingReply
        Dim message_ As String = Nothing

        Try
            reponse = monPing.Send(adresseIP, timeOut)
            If reponse.Status = IPStatus.BadDestination Then
                message_ = "Bad Destination."
            ElseIf reponse.Status = IPStatus.BadHeader Then
                message_ = "Bad Header."
            ElseIf reponse.Status = IPStatus.BadOption Then
                message_ = "Bad Option."
            ElseIf reponse.Status = IPStatus.BadRoute Then
                message_ = "Bad Route."
            ElseIf reponse.Status = IPStatus.DestinationHostUnreachable Then
                message_ = adresseIP & " - Destination host is unreachable."
            ElseIf reponse.Status = IPStatus.DestinationNetworkUnreachable Then
                message_ = "Destination network is unreachable."
            ElseIf reponse.Status = IPStatus.DestinationPortUnreachable Then
                message_ = "Destination port is unreachable."
            ElseIf reponse.Status = IPStatus.DestinationProtocolUnreachable Then
                message_ = "Destination is prohibited"
            ElseIf reponse.Status = IPStatus.DestinationProtocolUnreachable Then
                message_ = "Destination protocol is unreachable."
            ElseIf reponse.Status = IPStatus.DestinationScopeMismatch Then
                message_ = "Destination scope mismatch."
            ElseIf reponse.Status = IPStatus.DestinationUnreachable Then
                message_ = "Destination is unreachable."
            ElseIf reponse.Status = IPStatus.HardwareError Then
                message_ = "Hardware error."
            ElseIf reponse.Status = IPStatus.IcmpError Then
                message_ = "ICMP error."
            ElseIf reponse.Status = IPStatus.NoResources Then
                message_ = "No ressources."
            ElseIf reponse.Status = IPStatus.PacketTooBig Then
                message_ = "Packet is too big."
            ElseIf reponse.Status = IPStatus.ParameterProblem Then
                message_ = "Parameter problem."
            ElseIf reponse.Status = IPStatus.SourceQuench Then
                message_ = "Source Quench."
            ElseIf reponse.Status = IPStatus.TimedOut Then
                message_ = adresseIP & " - Request timed out."
            ElseIf reponse.Status = IPStatus.TimeExceeded Then
                message_ = "Request time has been exceeded."
            ElseIf reponse.Status = IPStatus.TtlExpired Then
                message_ = "TTL expired."
            ElseIf reponse.Status = IPStatus.TtlReassemblyTimeExceeded Then
                message_ = "TTL reassembly time exceeded."
            ElseIf reponse.Status = IPStatus.UnrecognizedNextHeader Then
                message_ = "Unrecognized next header."
            ElseIf reponse.Status = IPStatus.Success Then
                message_ = "OK"
            Else
                ' Any status not listed above is reported by its enum name.
                message_ = "Unkown error, code " & reponse.Status.ToString
            End If
            ' The Finally block still disposes the Ping after this Return.
            Return message_
        Catch ex As PingException
            message_ = "Error connecting to " & adresseIP & vbNewLine & "More info : " & Err.Description
            Return message_
        Finally
            monPing.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fires on every edit, whether typed, browsed or set in code. Each time the text names an
    ''' existing file, the list is reloaded from it; otherwise the list is replaced by a message.
    ''' </summary>
    Private Sub txtPCList_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPCList.TextChanged
        If My.Computer.FileSystem.FileExists(txtPCList.Text) Then
            LoadList()
        Else
            lvList.Items.Clear()
            lvList.Items.Add("Computer file does not exist.")
        End If
    End Sub

    ''' <summary>
    ''' One selected item gets a named confirmation. Several get a count and are removed one by one.
    ''' </summary>
    Private Sub tsmiRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiRemove.Click
        Try
            If lvList.SelectedItems.Count = 1 Then
                If MessageBox.Show("Remove this CPU : " & lvList.SelectedItems(0).SubItems(0).Text, "Remove ?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    lvList.SelectedItems(0).Remove()
                End If
            Else
                If MessageBox.Show("Remove selected CPU's (" & lvList.SelectedItems.Count & ") ?", "Remove ?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Dim i As Integer = 0
                    ' The upper bound is evaluated once, before the loop. Removing item 0 shrinks
                    ' SelectedItems, so with three selected the loop runs three times, each time
                    ' removing whichever is now first.
                    For i = 0 To lvList.SelectedItems.Count - 1
                        lvList.SelectedItems(0).Remove()
                    Next
                End If
            End If
        Catch Ex As ArgumentOutOfRangeException
            MessageBox.Show("Please select a computer to remove.", "No CPU selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Start is disabled when the list empties, but it is not re-enabled here.
        If lvList.Items.Count = 0 Then
            btnStart.Enabled = False
        End If
    End Sub

    Private Sub lvList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvList.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' The Delete key reuses the menu handler, including its confirmation prompt.
            tsmiRemove_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the menu in step with the selection: Remove is disabled when nothing is selected, and
    ''' its text turns plural for several items.
    ''' </summary>
    Private Sub cmsMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsMenu.Opening
        If lvList.SelectedItems.Count = 0 Then
            tsmiRemove.Enabled = False
        Else
            If lvList.SelectedItems.Count > 1 Then
                tsmiRemove.Enabled = True
                tsmiRemove.Text = "Remove CPU's"
            Else
                tsmiRemove.Text = "Remove CPU"
                tsmiRemove.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Normalizes a typed name to the "\\NAME" upper-case form that LoadList produces and the
    ''' worker expects. "pc01" becomes "\\PC01", "\pc01" becomes "\\PC01", and "\\pc01" becomes
    ''' "\\PC01". An empty entry or Cancel returns "" and adds nothing.
    ''' </summary>
    Private Sub tsmiAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiAdd.Click
        Dim input As String = InputBox("Enter CPU name to add :", "Add CPU", "\\localhost")
        If input = "" Then Exit Sub
        input = input.ToUpper
        If (input.IndexOf("\") = 0) Then
            ' True when the second character is also a backslash, meaning the name already has
            ' both.
            If Not (input.IndexOf("\", 1) = 1) Then
                input = "\" & input
            End If
        Else
            input = "\\" & input
        End If

        Dim i As Integer = 0
        For i = 0 To lvList.Items.Count - 1
            ' Both sides are upper case, so "\\pc01" and "\\PC01" count as the same machine.
            If lvList.Items(i).SubItems(0).Text = input Then
                MessageBox.Show("This computer is already in the list. (" & input & ")", "Duplicate found", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next
        lvList.Items.Add(input)
        btnStart.Enabled = True
    End Sub

    ''' <summary>
    ''' Ends the process at once. The button is disabled during a scan, so this cannot cut a report
    ''' short.
    ''' </summary>
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        End
    End Sub

    Private Sub btnBrowsePCList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowsePCList.Click
        Dim ofdPC As OpenFileDialog = New OpenFileDialog
        ofdPC.CheckFileExists = True
        ofdPC.CheckPathExists = True
        ofdPC.Filter = "All files (*.*)|*.*"
        ofdPC.InitialDirectory = My.Application.Info.DirectoryPath
        If ofdPC.ShowDialog() = DialogResult.OK Then
            ' Assigning the path fires txtPCList_TextChanged, which loads the chosen file.
            txtPCList.Text = ofdPC.FileName
        End If
    End Sub

    Private Sub btnBrowseLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseLogFile.Click
        Dim ofdPC As OpenFileDialog = New OpenFileDialog
        ofdPC.Filter = "All files (*.*)|*.*"
        ofdPC.InitialDirectory = My.Application.Info.DirectoryPath
        If ofdPC.ShowDialog() = DialogResult.OK Then
            ' The chosen file becomes the report path and is overwritten on the next run.
            txtLog.Text = ofdPC.FileName
        End If
    End Sub

    Private Sub txtLog_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLog.TextChanged
        ' Start is enabled only by a non-empty path; this handler does not look at the list.
        If txtLog.Text = "" Then
            btnStart.Enabled = False
        Else
            btnStart.Enabled = True
        End If
    End Sub

    Private Sub btnUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdates.Click
        ' Show = True reports download or parse errors and confirms when the version is current.
        CheckForUpdate(True)
    End Sub

    Private Sub llLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llLink.LinkClicked
        Process.Start("http://en.wikipedia.org/wiki/Regular_expression")
    End Sub

    Private Sub btnReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReload.Click
        LoadList()
    End Sub

    Private Sub cbAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAll.CheckedChanged
        If cbAll.Checked Then
            ' With every application reported, the pattern box has no effect, so it is disabled.
            txtName.Enabled = False
            blnAll = True
        Else
            txtName.Enabled = True
            blnAll = False
        End If
    End Sub

    Private Sub cbHTML_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbHTML.CheckedChanged
        If cbHTML.Checked Then
            ' Replaces any custom report path with the default name in the program folder. The
            ' assignment fires txtLog_TextChanged, which enables Start.
            txtLog.Text = My.Application.Info.DirectoryPath & "\regscan.htm"
            blnHTML = True
        Else
            txtLog.Text = My.Application.Info.DirectoryPath & "\regscan.log"
            blnHTML = False
        End If
    End Sub
End Class
