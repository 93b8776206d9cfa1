' Each test hands DustBox only what it made itself in a fresh temporary folder.
Public Class ShredTests

    ' Found beside the tests: xunit's shadow copy lacks DustBox.exe.config.
    Private Shared ReadOnly Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DustBox.exe")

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
        ' A folder with a dot in its name and a file with none.
        Directory.CreateDirectory(Path.Combine(root, "e.d"))
        File.WriteAllText(Path.Combine(root, "f"), "secret")

        Dim p As Process = StartDustBox(Path.Combine(root, "dir") & " " & Path.Combine(root, "c.txt") & " " & Path.Combine(root, "missing") & " " & Path.Combine(root, "e.d") & " " & Path.Combine(root, "f"))
        Assert.True(p.WaitForExit(60000))

        Assert.Equal({link}, Directory.GetFileSystemEntries(root))
        Dim bytes() As Byte = File.ReadAllBytes(link)
        Assert.NotEmpty(bytes)
        Assert.All(bytes, Sub(b) Assert.Equal(0, b))
        Directory.Delete(root, True)
    End Sub

    <Fact>
    Public Sub StartWithoutArgumentsStaysOpen()
        Dim p As Process = StartDustBox("")
        Try
            Assert.False(p.WaitForExit(3000))
        Finally
            If Not p.HasExited Then p.Kill()
        End Try
    End Sub

    ' Never shown, and its Load does nothing, so Form1_Load never reads the test runner's command line.
    Private Class DropForm
        Inherits Form1

        ' Gives the form and its controls their handles, as showing it would.
        Public Sub New()
            CreateHandle()
            For Each c As Control In Controls
                Dim h As IntPtr = c.Handle
            Next
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        End Sub

        Public Function DragIn(ByVal data As IDataObject) As DragDropEffects
            Dim e As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            OnDragEnter(e)
            Return e.Effect
        End Function

        Public Sub Drop(ByVal data As IDataObject)
            OnDragDrop(New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.Copy))
        End Sub
    End Class

    <Fact>
    Public Sub DroppedPathsAreDeleted()
        ' Makes a change to a control from a worker thread throw.
        Control.CheckForIllegalCrossThreadCalls = True
        Dim root As String = NewTargets()
        Dim targets() As String = {Path.Combine(root, "dir"), Path.Combine(root, "c.txt")}
        Dim files As New DataObject(DataFormats.FileDrop, targets)
        Dim f As New DropForm
        Assert.Equal(DragDropEffects.None, f.DragIn(New DataObject(DataFormats.Text, "text")))
        Assert.Equal(DragDropEffects.Copy, f.DragIn(files))

        f.Drop(files)
        Assert.Equal(DragDropEffects.None, f.DragIn(files))
        Dim deadline As Date = Date.Now.AddSeconds(30)
        While (Directory.GetFileSystemEntries(root).Length > 0 OrElse Not f.IsDisposed) AndAlso Date.Now < deadline
            Application.DoEvents()
            Thread.Sleep(100)
        End While
        Assert.Empty(Directory.GetFileSystemEntries(root))
        ' Closed when done.
        Assert.True(f.IsDisposed)
        Directory.Delete(root)
    End Sub
End Class
