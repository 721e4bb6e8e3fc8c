' Gives a one-button installer that copies the running executable into a BrineNex folder under
' Program Files and registers it as a "Clean Autorun" command on the right-click menu of drives.
' On load, the form reads that command key to decide whether the button offers Install or
' Uninstall. The click handler then acts on the button caption, so that caption is the only state
' the two handlers share. The About label opens a separate form.
Imports Microsoft.Win32
Imports IO = System.IO

Public Class frmMain
    Private Sub Me_Load() Handles MyBase.Load
        Application.EnableVisualStyles()
        Dim s As String

        ' OpenSubKey returns Nothing when the key is absent, so GetValue then throws and the Catch
        ' also sets the caption to Install.
        Dim ACR = Registry.ClassesRoot.OpenSubKey("Drive\shell\Clean Autorun\Command\")

        Try
            ' A fallback of "NA" separates a key with no default command from one that holds a
            ' command.
            s = ACR.GetValue(Nothing, "NA")
            If s = "NA" Then
                btnFun.Text = "Install"
            Else
                btnFun.Text = "Uninstall"
            End If
            ACR.Close()
        Catch
            btnFun.Text = "Install"
        End Try

    End Sub

    Private Sub btnFun_Click() Handles btnFun.Click
        ' A failing statement is skipped and the next one runs, so install and uninstall carry on
        ' past errors. Install then reports that one failed; uninstall only through the file check below.
        On Error Resume Next
        Dim nwpath As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.ProgramFiles, "BrineNex")
        If Not IO.Directory.Exists(nwpath) Then IO.Directory.CreateDirectory(nwpath)
        nwpath = IO.Path.Combine(nwpath, "Autorun Cleaner.exe")

        If btnFun.Text = "Install" Then
            IO.File.Copy(Application.ExecutablePath, nwpath, True)

            Dim ACR = Registry.ClassesRoot.CreateSubKey("Drive\shell\Clean Autorun\Command\")
            ' Both the exe path and %1 are quoted, and the shell replaces %1 with the chosen drive
            ' root, so Main gets exactly one argument and takes its clean branch.
            ACR.SetValue(Nothing, """" & nwpath & """ ""%1""", RegistryValueKind.String)
            ACR.Close()

            ' Err.Number keeps the last error skipped since On Error Resume Next, so a failed
            ' copy, key creation or write all lead here.
            If Err.Number <> 0 Then
                MessageBox.Show("Failed to install at " & vbCrLf & nwpath & vbCrLf & "Please try again later !", "Autorun Cleaner", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            MessageBox.Show("Autorun Cleaner has been installed at" & vbCrLf & nwpath & vbCrLf & "Now you can scan drives.", "Autorun Cleaner", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Application.Exit()
        Else
            ' The whole Clean Autorun verb key is removed, not just Command, so the menu entry
            ' disappears.
            Registry.ClassesRoot.DeleteSubKeyTree("Drive\shell\Clean Autorun\")
            IO.File.Delete(nwpath)
            ' A non-recursive Directory.Delete only succeeds on an empty folder, and any error is
            ' passed over.
            IO.Directory.Delete(IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.ProgramFiles, "BrineNex"))

            If IO.File.Exists(nwpath) Then MessageBox.Show("Failed to delete file at " & vbCrLf & nwpath & vbCrLf & "Please try again later !", "Autorun Cleaner", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' The caption is reset even after a failed delete, so the next click runs the install
            ' branch.
            btnFun.Text = "Install"

        End If

    End Sub

   
    Private Sub Label2_Click() Handles Label2.Click
        frmAbout.Show()
    End Sub
End Class
