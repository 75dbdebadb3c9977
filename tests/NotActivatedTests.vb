''' <summary>
''' Checks that clicking the website label of frmNotActivated passes an address to xdg-open and
''' leaves the form shown. A shell script named xdg-open, put first on PATH, writes its argument to
''' a file that the test polls and compares.
''' </summary>
Public Class NotActivatedTests

    <Fact>
    Public Sub WebsiteLinkHandsTheAddressToTheDesktopHandlerAndKeepsTheWindowOpen()
        ' A browser is not on this machine: the test's own xdg-open records the address it is given.
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim recorded = IO.Path.Combine(folder, "address")
        IO.Directory.CreateDirectory(folder)
        Dim recorder = IO.Path.Combine(folder, "xdg-open")
        ' Writing to .part and then renaming makes the file appear only when complete, so the poll
        ' never reads half an address.
        IO.File.WriteAllText(recorder, $"#!/bin/sh{vbLf}printf %s ""$1"" > ""{recorded}.part"" && mv ""{recorded}.part"" ""{recorded}""{vbLf}")
        Process.Start("chmod", "+x " & recorder).WaitForExit()
        Dim path = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", folder & IO.Path.PathSeparator & path)

        Try
            Using form As New frmNotActivated
                form.Show()
                Dim link = form.Controls.Find("lblPolarWebsite", True).Single()
                ' OnClick is protected, so reflection raises Click as a real click would.
                GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {EventArgs.Empty})

                Dim waited = Stopwatch.StartNew()
                Do Until IO.File.Exists(recorded) OrElse waited.ElapsedMilliseconds > 5000
                    Threading.Thread.Sleep(50)
                Loop
                Assert.Equal("http://www.eltalio.example", IO.File.ReadAllText(recorded))
                Assert.True(form.Visible)
            End Using
        Finally
            ' Restored even when an assertion fails.
            Environment.SetEnvironmentVariable("PATH", path)
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

End Class
