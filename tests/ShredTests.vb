' Each test hands DustBox only what it made itself in a fresh temporary folder.
Public Class ShredTests

    ' Found beside the tests: xunit's shadow copy lacks DustBox.exe.config.
    Private Shared ReadOnly Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DustBox.exe")

    ' The names hold no dot, since CheckFileorFolder tests a path with an extension only as a file.
    Private Shared Function NewTargets() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "dustbox" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "dir", "sub"))
        File.WriteAllText(Path.Combine(root, "dir", "a.txt"), "secret")
        File.WriteAllText(Path.Combine(root, "dir", "sub", "b.txt"), "secret")
        File.WriteAllText(Path.Combine(root, "c.txt"), "secret")
        Return root
    End Function

    Private Shared Function StartDustBox(ByVal args As String) As Process
        Return Process.Start(New ProcessStartInfo("mono", """" & Exe & """ " & args) With {.UseShellExecute = False})
    End Function

    <Fact>
    Public Sub CommandLinePathsAreOverwrittenAndDeleted()
        Dim root As String = NewTargets()
        Dim link As String = Path.Combine(root, "link")
        Process.Start("ln", Path.Combine(root, "dir", "sub", "b.txt") & " " & link).WaitForExit()

        Dim p As Process = StartDustBox(Path.Combine(root, "dir") & " " & Path.Combine(root, "c.txt") & " " & Path.Combine(root, "missing"))
        Assert.True(p.WaitForExit(60000))

        Assert.Equal({link}, Directory.GetFileSystemEntries(root))
        Dim bytes() As Byte = File.ReadAllBytes(link)
        Assert.NotEmpty(bytes)
        Assert.All(bytes, Sub(b) Assert.Equal(0, b))
        Directory.Delete(root, True)
    End Sub
End Class
