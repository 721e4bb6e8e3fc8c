' Each test starts the built exe as a user does, under the display that xvfb-run gives, with its own
' registry store and a working directory whose folders E:\, F:\ and G:\ stand in for the drives.
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh random temp folder for each test instance; it is the child processes' working
    ''' directory, holds the fake drives and the registry store, and Dispose deletes it recursively.
    ''' </summary>
    ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Every process launched by Start, so that Dispose can stop any still running before the
    ''' folder is removed.
    ''' </summary>
    ReadOnly started As New List(Of Process)

    Public Sub New()
        For Each letter In {"E:\", "F:\", "G:\"}
            Directory.CreateDirectory(Path.Combine(dir, letter))
        Next
    End Sub

    ''' <summary>
    ''' Each child is killed if needed and awaited first, so none is still running when its working
    ''' folder is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In started
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(dir, True)
    End Sub

    Function Start(args As String, Optional exe As String = Nothing) As Process
        If exe Is Nothing Then exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AutorunCleaner.exe")
        ' The exe path is single-quoted so a path with spaces stays one argument; args is appended
        ' unchanged, so callers quote their own.
        Dim info As New ProcessStartInfo("mono", $"'{exe}' {args}") With {.UseShellExecute = False, .WorkingDirectory = dir}
        ' Points Mono's registry at a folder inside dir, so keys the program writes become files
        ' the tests can read and Dispose removes.
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(dir, "registry")
        Dim p = Process.Start(info)
        started.Add(p)
        Return p
    End Function

    ' Mono names each control's X window after its text; depth 1 finds top-level windows only.
    Shared Function Find(name As String, Optional depth As Integer = -1) As String
        ' timeout 20 bounds xdotool's --sync wait for a matching window; names are patterns, so
        ' callers anchor them with ^ and $.
        Dim info As New ProcessStartInfo("timeout", $"20 xdotool search --sync --maxdepth {depth} --name '{name}'") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim x = Process.Start(info)
        ' Only the first matching window id is read; if the search is cut off, ReadLine returns
        ' Nothing and the assert fails.
        Dim id = x.StandardOutput.ReadLine()
        x.WaitForExit()
        Assert.True(id IsNot Nothing, $"no window named {name}")
        Return id
    End Function

    Shared Sub Click(name As String)
        ' Clicks button 1 at 5,5 inside the window; waiting for xdotool keeps successive clicks in
        ' order.
        Process.Start("xdotool", $"mousemove --window {Find(name)} 5 5 click 1").WaitForExit()
    End Sub

    Function Drive(letter As String, inf As String, Optional exe As String = Nothing) As String
        Dim autorun = Path.Combine(dir, letter, "autorun.inf")
        File.WriteAllText(autorun, inf)
        ' The optional empty file lets a test decide whether the exe named in the inf exists on
        ' the drive.
        If exe IsNot Nothing Then File.WriteAllText(Path.Combine(dir, letter, exe), "")
        Return autorun
    End Function

    <Fact>
    Sub InstallThenUninstallFromTheForm()
        Dim installer = Start("")
        Click("^Install$")
        Click("^OK$")
        Assert.True(installer.WaitForExit(10000))
        ' Each registry key is stored as a folder with its values in values.xml.
        Dim key = Path.Combine(dir, "registry", "ClassesRoot", "drive", "shell", "clean autorun")
        Dim command = XElement.Load(Path.Combine(key, "command", "values.xml")).Element("value").Value
        ' The text between the first pair of quotes, e.g. C:\a.exe from "C:\a.exe" "%1"; the next
        ' assert checks the whole command has exactly that form.
        Dim copy = command.Split(""""c)(1)
        Assert.Equal($"""{copy}"" ""%1""", command)
        Assert.EndsWith("BrineNex/Autorun Cleaner.exe", copy)

        Start("", copy)
        Click("^Uninstall$")
        ' Waiting for Install to reappear shows uninstall finished before the file and key checks.
        Find("^Install$")
        Assert.False(File.Exists(copy))
        Assert.False(Directory.Exists(key))
    End Sub

    ' A file where the key's folder belongs makes creating the key fail, as it does without rights.
    <Fact>
    Sub InstallThatCannotCreateTheKeyReportsItAndStaysOpen()
        Directory.CreateDirectory(Path.Combine(dir, "registry", "ClassesRoot"))
        File.WriteAllText(Path.Combine(dir, "registry", "ClassesRoot", "drive"), "")
        Dim installer = Start("")
        Click("^Install$")
        Click("^OK$")
        Dim folder = Path.Combine(FileIO.SpecialDirectories.ProgramFiles, "BrineNex")
        Dim stayed = Not installer.WaitForExit(3000)
        ' The install folder lies outside dir, so it is removed here before the assert, even when
        ' the test fails.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Assert.True(stayed)
    End Sub

    <Fact>
    Sub AboutLinkOpensTheAboutWindow()
        Start("")
        Click("^About Autorun Cleaner$")
        Find("^About Autorun Cleaner$", 1)
    End Sub

    <Fact>
    Sub CleanDeletesTheDrivesAutorunInf()
        Dim autorun = Drive("E:\", "[autorun]" & vbLf & "open=x.exe ;c", "x.exe")
        ' Passes E: followed by a double quote as one argument.
        Start("'E:""'")
        Find("^Autorun Cleaner$", 1)
        Assert.False(File.Exists(autorun))
    End Sub

    <Fact>
    Sub CleanWithAShortArgumentShowsTheErrorAndDeletesNothing()
        Dim autorun = Drive("E:\", "open=x.exe")
        Start("E")
        ' The error box is found by its mscorlib title, and the inf must survive.
        Find("^mscorlib$", 1)
        Assert.True(File.Exists(autorun))
    End Sub

    <Fact>
    Sub ScanDeletesEveryAutorunInfAndReports()
        Dim harmful = Drive("E:\", "open=x.exe", "x.exe")
        Dim harmless = Drive("F:\", "open=y.exe")
        ' G: has no autorun.inf, and F:'s inf names an exe that is absent, yet both inf files are
        ' expected deleted.
        Start("E: F: G:")
        Find("^Autorun Cleaner Scan Report$", 1)
        Assert.False(File.Exists(harmful))
        Assert.False(File.Exists(harmless))
    End Sub

    <Fact>
    Sub ScanStopsAtAnExeLineWithoutEquals()
        Dim autorun = Drive("E:\", "x.exe")
        Start("E: F:")
        ' A bare x.exe line with no equals sign raises this error window before E:'s inf is
        ' deleted.
        Find("^Fatal Error @ ", 1)
        Assert.True(File.Exists(autorun))
    End Sub
End Class
