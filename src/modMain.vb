' Entry point that picks a mode from the number of command-line arguments. Two or more are drive
' roots to scan, exactly one is the drive passed by the shell menu verb to clean, and none opens
' the installer form. Both drive modes read each autorun.inf and look for lines naming an .exe.
' They check whether that program exists relative to the drive root and then delete the
' autorun.inf. Scan mode gathers drives into three space-separated lists for one combined report,
' while clean mode shows a message for its single drive.
Imports System.Windows.Forms
Imports IO = System.IO

Module modMain
    Public Sub Main()
        Dim threatFound As Boolean
        If My.Application.CommandLineArgs.Count > 1 Then
            'Scan
            Dim name As String
            Dim nf As String = ""
            Dim atnf As String = ""
            Dim nfa As String = ""
            Dim rpt As String = ""
            Dim nms() As String
            Try
                For Each name In My.Application.CommandLineArgs
                    ' The trailing backslash makes E: combine to E:\autorun.inf rather than the
                    ' drive-relative E:autorun.inf.
                    name &= "\"
                    Dim path$ = IO.Path.Combine(name, "autorun.inf")
                    If IO.File.Exists(path) Then
                        ' Setting Normal clears the read-only, hidden and system flags so the
                        ' delete that follows is allowed.
                        IO.File.SetAttributes(path, IO.FileAttributes.Normal)
                        For Each ln In IO.File.ReadAllLines(path)
                            ln = ln.Trim
                            If ln.Contains(".exe") Then
                                ' For open=x.exe ;note, splitting on = takes the text after the
                                ' first =, and splitting that on ; leaves x.exe. A .exe line
                                ' without = throws, which ends the whole scan in the Catch.
                                nms = ln.Split("=")
                                nms = nms(1).Split(";")
                                ' GetFullPath resolves entries such as ..\x.exe against the drive
                                ' root, and a hit means the named program is present.
                                If IO.File.Exists(IO.Path.GetFullPath(IO.Path.Combine(name, nms(0).Trim))) Then
                                    ' The drive is appended once per matching line, so several
                                    ' present programs list it repeatedly. A file with no .exe
                                    ' line adds it to neither list.
                                    threatFound = True : nf &= name & " "
                                Else
                                    nfa &= name & " "
                                End If
                            End If
                        Next
                        IO.File.Delete(path)
                    Else
                        atnf &= name & " "

                    End If
                    ' The flag is cleared per drive, and the report is built only from the three
                    ' lists.
                    threatFound = False
                Next

                If nf.Length > 0 Then rpt = "Harmful autorun.in FOUND at " & nf
                If nfa.Length > 0 Then
                    If rpt.Length > 0 Then
                        rpt &= vbCrLf & "Non Infectious autorun.in FOUND at " & nfa
                    Else
                        rpt = "Non Infectious autorun.in FOUND at " & nfa
                    End If
                End If
                If atnf.Length > 0 Then
                    If rpt.Length > 0 Then
                        rpt &= vbCrLf & "autorun.inf NOT FOUND at " & atnf
                    Else
                        rpt = "autorun.inf NOT FOUND at " & atnf
                    End If
                End If
                ' The replug advice follows only when some autorun.inf had an .exe line.
                If nf.Length > 0 Or nfa.Length > 0 Then rpt &= vbCrLf & "Unplug & Plug again this drives."
                MessageBox.Show(rpt, "Autorun Cleaner Scan Report", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ee As Exception
                MessageBox.Show(ee.Message, "Fatal Error @ " & ee.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf My.Application.CommandLineArgs.Count = 1 Then
            'Clean from path
            Try
                Dim name = My.Application.CommandLineArgs(0)
                ' A shell root such as e:\ loses the character at index 2, its backslash, and
                ' becomes E:, which regains its backslash next. Arguments shorter than three
                ' characters throw into the Catch.
                name = name.Remove(2, 1).ToUpper
                name &= "\"
                Dim path$ = IO.Path.Combine(name, "autorun.inf")
                If IO.File.Exists(path) Then
                    IO.File.SetAttributes(path, IO.FileAttributes.Normal)
                    Dim nms() As String
                    For Each ln In IO.File.ReadAllLines(path)
                        ln = ln.Trim
                        If ln.Contains(".exe") Then
                            nms = ln.Split("=")
                            nms = nms(1).Split(";")
                            If IO.File.Exists(IO.Path.GetFullPath(IO.Path.Combine(name, nms(0).Trim))) Then
                                threatFound = True
                            End If
                        End If
                    Next
                    IO.File.Delete(path)
                    ' A file whose .exe lines name no present program, or that has none, counts as
                    ' non-infectious.
                    If Not threatFound Then
                        MessageBox.Show("Non Infectious autorun.inf Cleaned at " & name & vbCrLf & "Unplug and Plug again this drive !", "Autorun Cleaner", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show("Threats Cleaned at " & name & vbCrLf & "Unplug and Plug again this drive !", "Autorun Cleaner", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' If autorun.inf exists again after half a second, something on the drive
                        ' recreated it.
                        Threading.Thread.Sleep(500)
                        If IO.File.Exists(path) Then MessageBox.Show("Threats Found Again at " & name & vbCrLf & "It's too late, scan with an updated Anti-virus immediately.", "Autorun Cleaner", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    MessageBox.Show("No Threats Found at " & name, "Autorun Cleaner", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Catch ee As Exception
                MsgBox(ee.Message, MsgBoxStyle.Critical, ee.Source)
            End Try
            threatFound = False
        Else
            ' With no arguments the installer form is shown modally, and the program ends when it
            ' closes.
            frmMain.ShowDialog()
        End If
    End Sub

End Module
