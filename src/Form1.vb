' Overwrites with zeros and then deletes the files and folders named on the command line or
' dropped on the window, and then closes the window. The paths are gathered into DropPath. Detect
' runs on its own thread and sorts each path into DeleteFolder or DeleteFile, using CheckFolder to
' walk each folder depth-first, and then sets the labels and the progress bar range. Only after
' that does it start Deletion on a second thread, which clears files and then folders, reporting
' each success through ShowCount. Worker threads reach the controls only through BeginInvoke.
Imports System.Threading
Imports System.ComponentModel
Imports System.IO

Public Class Form1

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Used both as the window title and as the caption of every message box.
    ''' </summary>
    Private Const AppName As String = "シュレッダー.Net"

    ''' <summary>
    ''' Windows Forms drag-and-drop needs a single-threaded apartment, so the entry point is marked
    ''' STAThread.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Form1())
    End Sub

    Private Com() As String
    ''' <summary>
    ''' Nothing while idle; any other value marks a run in progress, which DragEnter checks before
    ''' it accepts a drop.
    ''' </summary>
    Private DropPath As Collection
    ''' <summary>
    ''' Filled by Detect and CheckFolder and then read by Deletion, which starts only after both are
    ''' complete.
    ''' </summary>
    Private DeleteFile As Collection
    Private DeleteFolder As Collection
    ''' <summary>
    ''' Set when detection starts, so the elapsed time that Deletion traces also covers the folder
    ''' scan.
    ''' </summary>
    Private StartTick As Integer
    Private ThreadDetect As Thread
    Private ThreadDelete As Thread

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = AppName
        Com = Environment.GetCommandLineArgs()
        DropPath = New Collection
        Dim i As Integer
        ' Element 0 of GetCommandLineArgs is the program itself, so the loop starts at 1; "app.exe
        ' a.txt D:\x" adds two paths.
        For i = 1 To Com.GetUpperBound(0)
            Application.DoEvents()
            DropPath.Add(Com(i))
        Next i
        ' Without arguments the window stays open, waiting for paths dropped on it.
        If DropPath.Count = 0 Then
            DropPath = Nothing
        Else
            ' Starting the scan on its own thread lets Load return and the window appear while
            ' large trees are being listed.
            ThreadDetect = New Thread(AddressOf Detect)
            StartTick = Environment.TickCount
            With ThreadDetect
                .Name = "ThreadDetect"
                .Start()
            End With
        End If
    End Sub

    ''' <summary>
    ''' The collections are cleared and both threads are aborted, so no deletion continues after the
    ''' window is gone.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        DropPath = Nothing
        DeleteFile = Nothing
        DeleteFolder = Nothing
        If Not ThreadDetect Is Nothing Then
            ThreadDetect.Abort()
            ThreadDetect = Nothing
        End If
        If Not ThreadDelete Is Nothing Then
            ThreadDelete.Abort()
            ThreadDelete = Nothing
        End If
    End Sub

    Private Sub Form1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        ' While a run goes on, its collections and threads stay as they are and nothing can be dropped.
        If Not DropPath Is Nothing Then Exit Sub
        DeleteFile = Nothing
        DeleteFolder = Nothing
        ' The effect is set only for file drops; otherwise it stays None, and the DragDrop event
        ' is not raised.
        If e.Data.GetDataPresent(DataFormats.FileDrop, False) Then
            e.Effect = DragDropEffects.Copy
        End If
        ThreadDelete = New Thread(AddressOf Deletion)
    End Sub

    Private Sub Form1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop, False) Then
            Dim s() As String
            ' FileDrop data is an array of full paths, one for each dropped item.
            s = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
            DropPath = New Collection
            Dim i As Integer
            For i = 0 To s.GetUpperBound(0)
                Trace.WriteLine(s(i))
                DropPath.Add(s(i))
            Next i
            ' An empty drop leaves DropPath Nothing, so the window goes back to waiting for drops.
            If DropPath.Count = 0 Then
                DropPath = Nothing
            Else
                ThreadDetect = New Thread(AddressOf Detect)
                StartTick = Environment.TickCount
                With ThreadDetect
                    .Name = "ThreadDetect"
                    .Start()
                End With
            End If
        End If
    End Sub

    Private Sub Detect()
        Try
            Dim s As String

            DeleteFolder = New Collection
            DeleteFile = New Collection
            For Each s In DropPath
                Application.DoEvents()
                Select Case CheckFileorFolder(s)
                    ' Paths that are neither a file nor a folder, or whose check failed, are
                    ' ignored.
                    Case 0
                    Case 1
                        ' The folder is added before its contents are listed, so it always comes
                        ' before its own subfolders in DeleteFolder.
                        DeleteFolder.Add(s)
                        CheckFolder(s)
                    Case 2
                        DeleteFile.Add(s)
                End Select
            Next

            Trace.WriteLine("削除フォルダ　" & DeleteFolder.Count.ToString)
            Trace.WriteLine("削除ファイル　" & DeleteFile.Count.ToString)
            ' The controls are changed on the UI thread, without waiting for it.
            BeginInvoke(New MethodInvoker(Sub()
                With Label3
                    .Text = DeleteFolder.Count.ToString
                End With
                With Label4
                    .Text = DeleteFile.Count.ToString
                End With
                With Progress1
                    .Minimum = 0
                    ' One step for each item; for example, one folder holding three files gives a
                    ' maximum of 4.
                    .Maximum = DeleteFolder.Count + DeleteFile.Count
                    .Value = 0
                End With
            End Sub))
            ThreadDelete = New Thread(AddressOf Deletion)
            With ThreadDelete
                .Name = "ThreadDelete"
                .Start()
            End With
        Catch ex As Exception
            Trace.WriteLine("Detect Error " & ex.Message)
            MessageBox.Show("削除登録エラー " & ex.Message, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            BeginInvoke(New MethodInvoker(AddressOf Close))
        End Try
    End Sub

    ''' <summary>
    ''' Returns 1 for a folder and 2 for a file, whether or not the name has an extension. Anything
    ''' else returns 0 and is skipped. After an exception the default 0 is returned.
    ''' </summary>
    Private Function CheckFileorFolder(ByVal Path As String) As Short
        Try
            ' The extension only decides which test runs first; a folder named "x.d" still returns
            ' 1 through the Directory.Exists branch.
            Select Case IO.Path.GetExtension(Path)
                Case ""
                    Dim Dir As New DirectoryInfo(Path)
                    If Dir.Exists Then
                        Return 1 'フォルダ
                    ElseIf File.Exists(Path) Then
                        Return 2
                    Else
                        Return 0
                    End If
                Case Else
                    Dim f As New FileInfo(Path)
                    If f.Exists Then
                        Return 2 'ファイル
                    ElseIf Directory.Exists(Path) Then
                        Return 1
                    Else
                        Return 0
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show("フォルダorファイル登録エラー " & ex.Message, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Within each folder, files are added before subfolders, and each subfolder is recursed into
    ''' right after it is added. An error ends the listing of that folder only: entries already
    ''' added stay, and the caller goes on with its siblings.
    ''' </summary>
    Private Sub CheckFolder(ByVal Path As String)
        Trace.WriteLine(Path)
        Try
            Dim Dir As New DirectoryInfo(Path)
            'ファイル
            Dim Fs As FileInfo() = Dir.GetFiles
            Dim i As Integer
            For i = 0 To Fs.GetUpperBound(0)
                Application.DoEvents()
                DeleteFile.Add(Fs(i).FullName)
                Trace.WriteLine(Fs(i).FullName)
            Next i

            'フォルダ再帰
            Dim Ds As DirectoryInfo() = Dir.GetDirectories
            Dim r As Integer
            For r = 0 To Ds.GetUpperBound(0)
                Application.DoEvents()
                DeleteFolder.Add(Ds(r).FullName)
                Trace.WriteLine(Ds(r).FullName)
                CheckFolder(Ds(r).FullName)
            Next r
        Catch ex As Exception
            MessageBox.Show("フォルダ再帰処理エラー " & ex.Message, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Trace.WriteLine("CheckFolder Error " & ex.Message)
        End Try
    End Sub

    Private Sub Deletion()
        Dim i As Integer = 1
        For Each FilePath As String In DeleteFile
            Application.DoEvents()
            Dim fs As FileStream
            Try
                ' FileMode.Open starts at position 0, so the zero buffer overwrites the file's
                ' existing bytes before the file is deleted.
                fs = New FileStream(FilePath, FileMode.Open)
                Dim zeros(CInt(fs.Length)) As Byte
                fs.Write(zeros, 0, zeros.Length)
                fs.Close()

                File.Delete(FilePath)
                ' The counter i moves only on success, so "3/10" means three files are gone. A
                ' failed file shows a message and the loop goes on.
                ShowCount(Label4, i.ToString & "/" & DeleteFile.Count.ToString)
                i += 1
            Catch ex As Exception
                Trace.WriteLine("DeleteFile Error " & ex.Message)
                MessageBox.Show("ファイル削除エラー " & ex.Message, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Closing the stream after a failure releases the file handle before the next item
                ' is tried.
                If fs IsNot Nothing Then fs.Close()
            End Try
            ' A 10 ms pause follows each item, whether or not it succeeded.
            Thread.Sleep(10)
        Next

        i = 1
        For Each DirectoryPath As String In DeleteFolder
            Application.DoEvents()
            Try
                Dim d = New DirectoryInfo(DirectoryPath)
                ' Parents come first, and Delete(True) removes them with everything inside. For A
                ' and A\B, deleting A also removes B, so B's entry fails the Exists test, yet the
                ' label still reaches 2/2.
                If d.Exists Then d.Delete(True)
                ShowCount(Label3, i.ToString & "/" & DeleteFolder.Count.ToString)
                i += 1
            Catch ex As Exception
                MessageBox.Show("フォルダ削除エラー " & ex.Message, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Trace.WriteLine("DeleteFolder Error " & ex.Message)
                ' Unlike file errors, a folder error ends the whole run and closes the window.
                BeginInvoke(New MethodInvoker(AddressOf Close))
                Exit Sub
            End Try
            Thread.Sleep(10)
        Next

        ' Milliseconds are turned into whole seconds, with the fraction dropped, so 2500 ms is
        ' traced as 2.
        Trace.WriteLine("処理時間　" & Fix((Environment.TickCount - StartTick) / 1000).ToString)
        ' Closed on the UI thread, which this thread does not wait for.
        BeginInvoke(New MethodInvoker(AddressOf Close))
    End Sub

    ''' <summary>
    ''' The count is taken on the calling thread, and the label and the bar are changed on the UI
    ''' thread without waiting for it.
    ''' </summary>
    Private Sub ShowCount(ByVal Counter As Label, ByVal Count As String)
        BeginInvoke(New MethodInvoker(Sub()
            Counter.Text = Count
            With Progress1
                ' Each successful item moves the bar one step, up to the Maximum that Detect set
                ' from the two counts.
                .Value += 1
            End With
        End Sub))
    End Sub
End Class
