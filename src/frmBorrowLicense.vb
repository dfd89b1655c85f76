' Borrows and returns network licenses for the plugin folders under the application-plugins
' directory whose names contain "RTCL", after refusing to run while any acad process is open.
' Borrowing checks out each plugin's license through FlexAppProgram and runs lmborrow in a hidden
' cmd session fed through redirected input. It parses that output, then checks in, checks out
' again and checks in once more. Returning runs one lmutil return command per plugin folder and
' shows a success line cut from the output. Both paths share the Shared fields below, and
' GetProduct maps each folder name to a product code.
Imports System.IO
Imports FlexBorrowOrReturnLicense.FlexLicense

Public Class frmBorrowLicense
    ''' <summary>
    ''' Folder of the running assembly, set on load; both cmd sessions change into it before running
    ''' the license commands.
    ''' </summary>
    Public Shared dir As String = Nothing
    ''' <summary>
    ''' Borrow end date passed to lmborrow in day-month-year form, with a three-letter month name
    ''' that depends on the current culture.
    ''' </summary>
    Public Shared selDate As String = Nothing
    ''' <summary>
    ''' Raw standard output of the last cmd session, read in full after "exit" is sent.
    ''' </summary>
    Public Shared cmdOutput As String = Nothing
    ''' <summary>
    ''' Status of the most recent CheckOut call; zero means success.
    ''' </summary>
    Public Shared stat As Integer = 0
    ''' <summary>
    ''' Running text log of checkout and borrow or return results. Only btnReturn_Click clears it,
    ''' so during borrowing it keeps text from earlier clicks.
    ''' </summary>
    Public Shared resMsg As String = Nothing

    Private Sub frmBorrowLicense_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dir = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' The label shows month-day-year while the value sent to lmborrow uses day-month-year, so
        ' the two formats differ on purpose.
        lblDate.Text = MonthCalendar1.TodayDate.ToString("MMM-dd-yyyy")
    End Sub

    Private Sub MonthCalendar1_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateChanged
        lblDate.Text = MonthCalendar1.SelectionStart.ToString("MMM-dd-yyyy")
    End Sub

    Private Function errorMsg(ByVal errorNum As String) As String
        ' errorNum is joined as text, so the Integer codes passed by the callers appear as "ERROR:
        ' 3" and similar.
        Return "ERROR: " & errorNum & vbCrLf & vbCrLf & " There was an error in borrowing the license; the error message is shown below. Please make sure you are connected to your network to borrow the license. If issue persists, first contact your network server administrator to verify there are no issues with network licensing. If issues persist, email support@plugin-vendor.example."
    End Function

    Private Sub btnBorrow_Click(sender As Object, e As EventArgs) Handles btnBorrow.Click
        If IsAcadRunning() = True Then
            MsgBox("AutoCAD / AutoCAD Civil 3D or any other process running acad.exe must be closed before running this tool.",
                   vbCritical,
                   "Borrow Network License")
        Else
            ' Read at click time, so the command uses the calendar's current selection start, not
            ' the label text.
            selDate = MonthCalendar1.SelectionStart.ToString("dd-MMM-yyyy")
            ' Because stat is overwritten for each product, the test below sees only the last
            ' product's checkout result.
            InitializeLicense()
            If Not stat = 0 Then
                MsgBox(errorMsg(3), vbCritical, "Borrow Network License")
            Else
                Try
                    Dim successMessage As String = Nothing
                    Using myProcess As Process = New Process With {
                            .StartInfo = New ProcessStartInfo("cmd.exe") With {
                        .UseShellExecute = False,
                        .RedirectStandardInput = True,
                        .RedirectStandardOutput = True,
                        .CreateNoWindow = False}}
                        myProcess.Start()
                        Dim myStreamWriter As StreamWriter = myProcess.StandardInput
                        Dim mystreamreader As StreamReader = myProcess.StandardOutput

                        ' "cd\" goes to the drive root first; the quoted cd then moves into the
                        ' assembly folder even if the path has spaces.
                        myStreamWriter.WriteLine("cd\")
                        myStreamWriter.WriteLine("cd " & Chr(34) & dir & Chr(34))
                        myStreamWriter.WriteLine("lmborrow FLEXRTC " & selDate)
                        ' "exit" makes cmd end and close its output stream; without it ReadToEnd
                        ' would block forever.
                        myStreamWriter.WriteLine("exit")

                        ' Output is read to the end before WaitForExit, so a full output buffer
                        ' cannot stall the child process while this thread waits.
                        cmdOutput = mystreamreader.ReadToEnd
                        myProcess.WaitForExit()
                    End Using

                    If Not cmdOutput = Nothing Then
                        If cmdOutput.Contains("Setting LM_BORROW=") Then
                            ' strSplit1(1) is the text after the first marker; any later markers
                            ' produce further elements that are ignored.
                            Dim strSplit1() As String = Split(cmdOutput, "Setting LM_BORROW=")
                            ' The message is the text between the marker and the next "C:\". If no
                            ' "C:\" follows, successMessage stays Nothing.
                            If strSplit1(1).Contains("C:\") Then
                                Dim strSplit2() As String = Split(strSplit1(1), "C:\")
                                resMsg = resMsg & vbCrLf & vbCrLf & "BORROW LICENSE WAS SUCCESSFUL: " & strSplit2(0) & vbCrLf
                                successMessage = "BORROW LICENSE WAS SUCCESSFUL: " & strSplit2(0)
                            End If
                        Else
                            MsgBox(errorMsg(1) & vbCrLf & cmdOutput, vbCritical, "Borrow Network License")
                            ' Every failure exit checks the licenses back in, so a failed borrow
                            ' does not leave them checked out.
                            TerminateLicense()
                            Exit Sub
                        End If
                    Else
                        MsgBox(errorMsg(1), vbCritical, "Borrow Network License")
                        TerminateLicense()
                        Exit Sub
                    End If

                    ' Runs only after the marker was found; the second InitializeLicense adds
                    ' another round of checkout lines to resMsg.
                    TerminateLicense()
                    InitializeLicense()
                    TerminateLicense()

                    ' This tests resMsg, which may hold a success line from an earlier click, so
                    ' successMessage can still be Nothing here.
                    If resMsg.Contains("BORROW LICENSE WAS SUCCESSFUL: ") Then MsgBox(successMessage, vbInformation, "Borrow Network License")
                Catch ex As Exception
                    ' Exceptions are only written to the console; the user sees no message box.
                    Console.WriteLine(ex)
                End Try
            End If
        End If
    End Sub

    Private Sub btnReturn_Click(sender As Object, e As EventArgs) Handles btnReturn.Click
        resMsg = Nothing
        If IsAcadRunning() = True Then
            MsgBox("AutoCAD / AutoCAD Civil 3D or any other process running acad.exe must be closed before running this tool.",
                   vbCritical,
                   "Borrow Network License")
        Else
            ' The variable's value is inserted unquoted into each lmutil command line.
            Dim licFile As String = Environment.GetEnvironmentVariable("FLEXRTC_License_File")
            If licFile = Nothing Then
                MsgBox("Error obtaining the FLEXRTC_License_File Environment variable. Check if this variable exists. If issue persists, first contact your network server administrator to verify there are no issues with network licensing. If issues persist, email support@plugin-vendor.example.", vbCritical)
                Exit Sub
            Else
                Try
                    Dim successMessage As String = Nothing
                    Using myProcess As Process = New Process With {
                            .StartInfo = New ProcessStartInfo("cmd.exe") With {
                        .UseShellExecute = False,
                        .RedirectStandardInput = True,
                        .RedirectStandardOutput = True,
                        .CreateNoWindow = False}}
                        myProcess.Start()
                        Dim myStreamWriter As StreamWriter = myProcess.StandardInput
                        Dim mystreamreader As StreamReader = myProcess.StandardOutput

                        myStreamWriter.WriteLine("cd\")
                        myStreamWriter.WriteLine("cd " & Chr(34) & dir & Chr(34))

                        Dim appspath As String = "C:\ProgramData\Autodesk\ApplicationPlugins"
                        ' Throws if the directory is missing; the Catch below then absorbs the
                        ' exception.
                        Dim appFolders() As String = Directory.GetDirectories(appspath)
                        For Each foldername As String In appFolders
                            If foldername.Contains("RTCL") Then
                                ' One return command per "RTCL" folder. Unlike InitializeLicense
                                ' there is no "Skip" test, so the code passed may be "Skip" or
                                ' empty.
                                myStreamWriter.WriteLine("lmutil lmborrow -return -c " & licFile & " " & GetProduct(foldername))
                            End If
                        Next
                        myStreamWriter.WriteLine("exit")

                        cmdOutput = mystreamreader.ReadToEnd
                        myProcess.WaitForExit()
                    End Using

                    If Not cmdOutput = Nothing Then
                        ' Matching is done on lower-cased output, so the split pieces and the
                        ' "c:\" test are lower case too.
                        If cmdOutput.ToLower().Contains("all rights reserved.") Then
                            Dim strSplit1() As String = Split(cmdOutput.ToLower(), "all rights reserved.")
                            ' Index 2 is the text after the second occurrence of the phrase. With
                            ' only one occurrence, the index fails and the Catch handles it.
                            If strSplit1(2).Contains("c:\") Then
                                Dim strSplit2() As String = Split(strSplit1(2), "c:\")
                                resMsg = resMsg & vbCrLf & vbCrLf & "RETURN LICENSE WAS SUCCESSFUL: " & strSplit2(0) & vbCrLf
                                successMessage = "RETURN LICENSE WAS SUCCESSFUL: " & strSplit2(0)
                            End If
                        Else
                            MsgBox(errorMsg(5) & vbCrLf & cmdOutput, vbCritical, "Borrow Network License")
                            Exit Sub
                        End If
                    Else
                        MsgBox(errorMsg(4), vbCritical, "Borrow Network License")
                        Exit Sub
                    End If

                    If resMsg.Contains("RETURN LICENSE WAS SUCCESSFUL: ") Then
                        ' Proper case capitalises each word, then the text between the first two
                        ' double quotes is upper-cased. For example, Feature "cstp" Returned
                        ' becomes Feature "CSTP" Returned. At least two quotes are needed, or
                        ' strSplit2(2) does not exist.
                        Dim properString As String = StrConv(successMessage, vbProperCase)
                        Dim strSplit2() As String = Split(properString, Chr(34))
                        MsgBox(strSplit2(0) & Chr(34) & strSplit2(1).ToUpper() & Chr(34) & strSplit2(2), vbInformation, "Borrow Network License")
                    End If
                Catch ex As Exception
                    Console.WriteLine(ex)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every test runs, so when a name matches several substrings the last match wins. Matching is
    ''' case-sensitive, and a name that matches nothing returns Nothing.
    ''' </summary>
    Private Shared Function GetProduct(foldername As String) As String
        Dim product As String = Nothing
        If foldername.Contains("STYLESTP") Then product = "CSTP"
        If foldername.Contains("CopyPVIEWLabels") Then product = "CPVL"
        If foldername.Contains("CRLPROF") Then product = "CRLP"
        If foldername.Contains("ExportProfileView") Then product = "EPVD"
        If foldername.Contains("FINDANDREPLACENAMEANDDESCRIPTION") Then product = "FRND"
        If foldername.Contains("GradeSlopeAlongSurface") Then product = "GSOS"
        If foldername.Contains("ImportExportSurfaceAnalysis") Then product = "IESA"
        If foldername.Contains("ImportExportSurfaceLabels") Then product = "IESL"
        If foldername.Contains("NetworkQuantitiesLabel") Then product = "PNQL"
        If foldername.Contains("PipeNetworkTools") Then product = "PNPT"
        If foldername.Contains("SetUserContours") Then product = "SUCA"
        If foldername.Contains("SlopeAcrossPipes") Then product = "SAPN"
        If foldername.Contains("SMS") Then product = "SMOS"
        ' "Skip" makes InitializeLicense and TerminateLicense pass over this folder.
        If foldername.Contains("SurfaceStyleToggle") Then product = "Skip" ' Return no license for this product
        If foldername.Contains("SURFSTATLABEL") Then product = "SSTL"
        If foldername.Contains("TraceProfile") Then product = "TRWP"
        If foldername.Contains("XREFLoadFull") Then product = "XRLS"
        If foldername.Contains("XREFLoadLite") Then product = "Skip" ' Return no license for this product
        If foldername.Contains("SurfaceProductivityTools") Then product = "SPPT"

        Return product
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub InitializeLicense()
        Dim appspath As String = "C:\ProgramData\Autodesk\ApplicationPlugins"
        Dim appFolders() As String = Directory.GetDirectories(appspath)
        For Each foldername As String In appFolders
            If foldername.Contains("RTCL") Then
                If GetProduct(foldername) = "Skip" Then
                    Continue For ' Skip the product
                Else
                    ' Buffer that CheckOut fills with its status text; 200 is only the starting
                    ' capacity.
                    Dim checkOutMessage As New Text.StringBuilder(200)
                    ' Initialize runs before each product's checkout and is paired with CleanUp
                    ' after each check-in in TerminateLicense.
                    FlexAppProgram.Initialize()
                    stat = FlexAppProgram.CheckOut(GetProduct(foldername), checkOutMessage)
                    ' Keeps only the latest product's message, since each pass overwrites it.
                    FlexAppProgram.flexMsg = checkOutMessage.ToString()
                    If stat = 0 Then
                        resMsg = resMsg & "License checkout was successful." & vbCrLf
                    Else
                        resMsg = resMsg & "There was an error checking out the license." & vbCrLf & checkOutMessage.ToString() & vbCrLf
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub TerminateLicense()
        Dim appspath As String = "C:\ProgramData\Autodesk\ApplicationPlugins"
        Dim appFolders() As String = Directory.GetDirectories(appspath)
        For Each foldername As String In appFolders
            If foldername.Contains("RTCL") Then
                If GetProduct(foldername) = "Skip" Then
                    Continue For ' Skip the product
                Else
                    ' GetProduct is called again rather than cached, so the code matches the one
                    ' used at checkout as long as the folder names do not change.
                    FlexAppProgram.CheckIn(GetProduct(foldername))
                    FlexAppProgram.CleanUp()
                End If
            End If
        Next
    End Sub

    Private Function IsAcadRunning() As Boolean
        ' Matches processes by name without the ".exe" extension; any running instance counts.
        Dim processeslist() As Process = Process.GetProcessesByName("acad")
        If processeslist.Length = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
