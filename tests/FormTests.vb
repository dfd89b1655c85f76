Imports System.IO

''' <summary>
''' Drives the form as the program runs it, with the stand-ins of stubs/ that "./start.sh test" puts
''' on PATH and LD_LIBRARY_PATH. Each test works in a folder of its own that holds the plug-in folder.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Path.Combine puts this plug-in folder under workFolder only where the string is not a rooted
    ''' path, as on Linux (the acad test copies /bin/sleep); on Windows a rooted second argument
    ''' would replace workFolder.
    ''' </summary>
    Private Const PluginFolder As String = "C:\ProgramData\Autodesk\ApplicationPlugins"
    ''' <summary>
    ''' Saved so that Dispose can restore the process-wide current directory that the constructor
    ''' changes.
    ''' </summary>
    Private ReadOnly startFolder As String = Environment.CurrentDirectory
    Private ReadOnly workFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Saved before any test overwrites this process-wide variable, so that Dispose can put the old
    ''' value back.
    ''' </summary>
    Private ReadOnly licenseFile As String = Environment.GetEnvironmentVariable("FLEXRTC_License_File")
    Private ReadOnly form As New frmBorrowLicense()

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder and form.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Path.Combine(workFolder, PluginFolder))
        ' The current directory is switched before form.Show, so anything the form does on load
        ' already runs inside workFolder.
        Environment.CurrentDirectory = workFolder
        ' These fields are Shared, so they would keep an earlier test's results; the tests read
        ' them after a click.
        frmBorrowLicense.stat = 0
        frmBorrowLicense.cmdOutput = Nothing
        frmBorrowLicense.resMsg = Nothing
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        ' The tests' former directory is restored before the recursive delete, so the process is
        ' no longer inside the folder being removed.
        Environment.CurrentDirectory = startFolder
        Environment.SetEnvironmentVariable("FLEXRTC_License_File", licenseFile)
        Directory.Delete(workFolder, True)
    End Sub

    Private Sub AddPlugins(ParamArray names() As String)
        For Each name As String In names
            ' Each name becomes an empty subfolder of the plug-in folder.
            Directory.CreateDirectory(Path.Combine(workFolder, PluginFolder, name))
        Next
    End Sub

    ''' <summary>Clicks a button of the form and closes every message box it opens.</summary>
    Private Sub Click(buttonName As String)
        ' PerformClick runs the handler on this thread, and a modal message box blocks it. This
        ' Timer still ticks through the box's message loop every 100 ms and closes each open form
        ' except the tested one, so PerformClick can return.
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        ' ToList takes a snapshot first, because closing a form
                                        ' changes Application.OpenForms during the loop.
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                            box.Close()
                                        Next
                                    End Sub
            closer.Start()
            ' Find searches nested controls too; index 0 throws if no control has that name.
            CType(form.Controls.Find(buttonName, True)(0), Button).PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub OpensWithTodayInLabel()
        Assert.Equal(Date.Today.ToString("MMM-dd-yyyy"), form.Controls.Find("lblDate", True)(0).Text)
    End Sub

    <Fact>
    Public Sub ChosenDayGoesToLabel()
        Dim lastDay As Date = Date.Today.AddDays(9)
        CType(form.Controls.Find("MonthCalendar1", True)(0), MonthCalendar).SetDate(lastDay)
        Assert.Equal(lastDay.ToString("MMM-dd-yyyy"), form.Controls.Find("lblDate", True)(0).Text)
    End Sub

    <Fact>
    Public Sub CloseEndsTheWindow()
        Click("btnClose")
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub BorrowWithLicensedPluginIsRefusedBeforeLmborrow()
        AddPlugins("RTCL_STYLESTP.bundle")
        Click("btnBorrow")
        Assert.NotEqual(0, frmBorrowLicense.stat)
        Assert.Contains("There was an error checking out the license.", frmBorrowLicense.resMsg)
        Assert.Contains("""CSTP""", frmBorrowLicense.resMsg)
        ' A Nothing cmdOutput shows that the refusal came before any command ran.
        Assert.Null(frmBorrowLicense.cmdOutput)
    End Sub

    <Fact>
    Public Sub BorrowWithFreePluginRunsLmborrowUntilChosenDay()
        AddPlugins("RTCL_XREFLoadLite.bundle", "NotAPlugin")
        Dim lastDay As Date = Date.Today.AddDays(3)
        CType(form.Controls.Find("MonthCalendar1", True)(0), MonthCalendar).SetDate(lastDay)
        Click("btnBorrow")
        ' The command takes the day as dd-MMM-yyyy, while the label shows MMM-dd-yyyy.
        Assert.Contains("lmborrow FLEXRTC " & lastDay.ToString("dd-MMM-yyyy"), frmBorrowLicense.cmdOutput)
        Assert.Matches("BORROW LICENSE WAS SUCCESSFUL: .*FLEXRTC:" & lastDay.ToString("dd-MMM-yyyy"), frmBorrowLicense.resMsg)
    End Sub

    <Fact>
    Public Sub BorrowAndReturnAreRefusedWhileAcadRuns()
        AddPlugins("RTCL_XREFLoadLite.bundle")
        ' A copy of sleep named acad runs for 30 seconds, so a process with that name exists
        ' during both clicks.
        File.Copy("/bin/sleep", Path.Combine(workFolder, "acad"))
        Using acad As Process = Process.Start(Path.Combine(workFolder, "acad"), "30")
            Try
                Click("btnBorrow")
                Click("btnReturn")
            Finally
                ' Killed in Finally, so the process does not outlive a click that throws.
                acad.Kill()
            End Try
        End Using
        Assert.Null(frmBorrowLicense.cmdOutput)
    End Sub

    <Fact>
    Public Sub ReturnShowsWhatLmutilAnsweredForEachProduct()
        AddPlugins("RTCL_STYLESTP.bundle")
        Environment.SetEnvironmentVariable("FLEXRTC_License_File", "27000@localhost")
        Click("btnReturn")
        ' The address set above is passed after -c, followed by the product name.
        Assert.Contains("lmutil lmborrow -return -c 27000@localhost CSTP", frmBorrowLicense.cmdOutput)
        ' The regex expects the product name in lower case within quotes in lmutil's reply.
        Assert.Matches("RETURN LICENSE WAS SUCCESSFUL: \s*license server 27000@localhost refused .*""cstp""", frmBorrowLicense.resMsg)
    End Sub

    <Fact>
    Public Sub ReturnIsRefusedWithoutLicenseFile()
        AddPlugins("RTCL_STYLESTP.bundle")
        Environment.SetEnvironmentVariable("FLEXRTC_License_File", "")
        Click("btnReturn")
        Assert.Null(frmBorrowLicense.cmdOutput)
    End Sub
End Class
