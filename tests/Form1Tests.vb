Imports System.IO
Imports System.Runtime.InteropServices
Imports Xunit

Public Class Form1Tests
    Private ReadOnly Key As String = "YCPdfMergeSP.Tests." & Guid.NewGuid().ToString("N")
    Private ReadOnly Main As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Key)).FullName

    ' Under Mono, Command() joins the runtime's main arguments; this sets them as a start would.
    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(ByVal argc As Integer, ByVal argv As String()) As Integer
    End Function

    ''' <summary>Shows Form1 as the program does when started with cmd ("" for no command line).</summary>
    Private Shared Function Started(ByVal cmd As String) As Form1
        Dim args As String() = If(cmd = "", {"YCPdfMergeSP.exe"}, {"YCPdfMergeSP.exe", cmd})
        mono_runtime_set_main_args(args.Length, args)
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    ''' <summary>Runs act and answers the modal window that it opens, OK or by closing it (Cancel);
    ''' returns that window's title, or Nothing when none opened.</summary>
    Private Shared Function Answer(ByVal act As Action, Optional ByVal ok As Boolean = False) As String
        Dim title As String = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim m As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                               If m Is Nothing Then Return
                               t.Stop()
                               title = m.Text
                               If ok Then m.DialogResult = DialogResult.OK Else m.Close()
                           End Sub
        t.Start()
        act()
        t.Dispose()
        Return title
    End Function

    <Fact>
    Public Sub StartWithCommandLineStoresSpeed()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "YCPdfMergeSP.exe")
        Using p As Process = Process.Start("mono", """" & exe & """ """ & Main & vbTab & "0" & vbTab & Key & """")
            Dim until As Date = Now.AddSeconds(60)
            Do Until GetSetting(Key, "Default", "Speed") = "0" OrElse Now > until OrElse p.HasExited
                Threading.Thread.Sleep(500)
            Loop
            Assert.Equal("0", GetSetting(Key, "Default", "Speed"))
            Assert.False(p.HasExited)
            p.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub CloseAsksAndStoresSpeed()
        Dim f As Form1 = Started(Main & vbTab & "0" & vbTab & Key)
        Answer(AddressOf f.Close)
        Assert.True(f.Visible)
        Answer(AddressOf f.Close, True)
        Assert.True(f.IsDisposed)
        Assert.Equal("1", GetSetting(Key, "Default", "Speed"))
    End Sub

    <Fact>
    Public Sub ChooseMainFolderEnablesMergeOnlyForAFolder()
        Dim f As Form1 = Started("")
        f.FD.SelectedPath = Path.Combine(Main, "missing")
        Answer(AddressOf f.BCmdIn.PerformClick, True)
        Assert.Equal(f.FD.SelectedPath, f.LIn.Text)
        Assert.False(f.BCmdDo.Enabled)
        f.FD.SelectedPath = Main
        Answer(AddressOf f.BCmdIn.PerformClick, True)
        Assert.Equal(Main, f.LIn.Text)
        Assert.True(f.BCmdDo.Enabled)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub AboutShowsItsMessage()
        Dim f As Form1 = Started("")
        Assert.Equal("消息", Answer(AddressOf f.BCmdAbout.PerformClick))
        f.Dispose()
    End Sub
End Class
