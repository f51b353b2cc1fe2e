Imports System.IO
Imports System.Runtime.InteropServices
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Imports Xunit

''' <summary>
''' Each test drives Form1 in-process through its controls; xUnit builds a fresh instance for each
''' test, so every test gets its own Key and its own temporary folder.
''' </summary>
Public Class Form1Tests
    Implements IDisposable
    ''' <summary>
    ''' Key is used both as the folder name and as the application name for GetSetting, so stored
    ''' settings from one test never meet another's.
    ''' </summary>
    Private ReadOnly Key As String = "YCPdfMergeSP.Tests." & Guid.NewGuid().ToString("N")
    ''' <summary>
    ''' CreateDirectory returns the DirectoryInfo, so Main holds the full path of the folder it
    ''' made; Dispose removes it with all its contents.
    ''' </summary>
    Private ReadOnly Main As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Key)).FullName

    ' Under Mono, Command() joins the runtime's main arguments; this sets them as a start would.
    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(ByVal argc As Integer, ByVal argv As String()) As Integer
    End Function

    ''' <summary>Shows Form1 as the program does when started with cmd ("" for no command line).</summary>
    Private Shared Function Started(ByVal cmd As String) As Form1
        ' Element 0 plays the program name; with "" only that is passed, so Form1 sees no command
        ' line.
        Dim args As String() = If(cmd = "", {"YCPdfMergeSP.exe"}, {"YCPdfMergeSP.exe", cmd})
        ' Set before the form is created, so whatever it reads from Command() matches this start.
        mono_runtime_set_main_args(args.Length, args)
        Dim f As New Form1
        ' Show is not modal, so it returns at once and the test can work the form's controls.
        f.Show()
        Return f
    End Function

    ''' <summary>Runs act and answers the modal window that it opens, OK or by closing it (Cancel);
    ''' returns that window's title, or Nothing when none opened.</summary>
    Private Shared Function Answer(ByVal act As Action, Optional ByVal ok As Boolean = False) As String
        Dim title As String = Nothing
        ' Ticks run on the UI thread, so they fire inside the message loop of the modal window
        ' that act opens while act is still blocked.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim m As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                               If m Is Nothing Then Return
                               ' Stopping first keeps a later tick from answering a second window.
                               t.Stop()
                               title = m.Text
                               ' Setting DialogResult to OK closes the modal form with OK; Close
                               ' ends it as Cancel.
                               If ok Then m.DialogResult = DialogResult.OK Else m.Close()
                           End Sub
        t.Start()
        act()
        t.Dispose()
        Return title
    End Function

    ''' <summary>Writes a PDF with a page w points wide and 500 high for each width, so that a page
    ''' shows where it came from; a page wider than 500 is landscape.</summary>
    Private Sub Pdf(ByVal name As String, ByVal ParamArray widths() As Integer)
        Dim d As New PdfDocument
        For Each w As Integer In widths
            ' Each page spans (0,0) to (w,500); e.g. width 600 exceeds the height 500, so it
            ' counts as landscape.
            d.AddPage().MediaBox = New PdfRectangle(New XPoint(0, 0), New XPoint(w, 500))
        Next
        ' Creates any subfolder named in the path, such as "s" from "s/Rep_10.pdf".
        Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Main, name)))
        d.Save(Path.Combine(Main, name))
    End Sub

    ''' <summary>The widths of a PDF's pages in order, "@270" marking a page turned by 270 degrees.</summary>
    Private Function Pages(ByVal name As String) As String
        ' A 600-wide page turned 270 degrees reads "600@270"; an unturned page gives only its
        ' width.
        Return String.Join(" ", PdfReader.Open(Path.Combine(Main, name), PdfDocumentOpenMode.Import).Pages.Cast(Of PdfPage).Select(Function(p) p.MediaBox.Width & If(p.Rotate = 0, "", "@" & p.Rotate)))
    End Function

    Private Function Files(ByVal folder As String) As String
        ' Ordinal order makes the expected strings independent of culture.
        Return String.Join(" ", Directory.GetFiles(Path.Combine(Main, folder)).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n, StringComparer.Ordinal))
    End Function

    ''' <summary>Starts with the main folder on the command line and clicks the merge button.</summary>
    Private Function Merge(Optional ByVal allToOne As Boolean = False, Optional ByVal turn As Boolean = False) As Form1
        ' The command line is tab-separated: folder, "0", then the settings key.
        Dim f As Form1 = Started(Main & vbTab & "0" & vbTab & Key)
        f.ChAllToOne.Checked = allToOne
        f.ChHV.Checked = turn
        ' Answer dismisses the modal window the click opens, so the click returns.
        Answer(AddressOf f.BCmdDo.PerformClick)
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Main, True)
    End Sub

    <Fact>
    Public Sub StartWithCommandLineStoresSpeed()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "YCPdfMergeSP.exe")
        ' Quoting the whole argument keeps its tabs inside one argument, as Started passes it.
        Using p As Process = Process.Start("mono", """" & exe & """ """ & Main & vbTab & "0" & vbTab & Key & """")
            Dim until As Date = Now.AddSeconds(60)
            ' Polls every half second for up to 60 seconds, stopping early if the process exits.
            Do Until GetSetting(Key, "Default", "Speed") = "0" OrElse Now > until OrElse p.HasExited
                Threading.Thread.Sleep(500)
            Loop
            Assert.Equal("0", GetSetting(Key, "Default", "Speed"))
            ' The process must still be running, so the setting was stored without the program
            ' closing.
            Assert.False(p.HasExited)
            p.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub CloseAsksAndStoresSpeed()
        Dim f As Form1 = Started(Main & vbTab & "0" & vbTab & Key)
        ' The close prompt is dismissed as Cancel, so the form stays open.
        Answer(AddressOf f.Close)
        Assert.True(f.Visible)
        ' Answering OK lets the close go ahead, and Speed is then stored as "1".
        Answer(AddressOf f.Close, True)
        Assert.True(f.IsDisposed)
        Assert.Equal("1", GetSetting(Key, "Default", "Speed"))
    End Sub

    <Fact>
    Public Sub ChooseMainFolderEnablesMergeOnlyForAFolder()
        Dim f As Form1 = Started("")
        f.FD.SelectedPath = Path.Combine(Main, "missing")
        ' Answering OK accepts the folder dialog with the preset SelectedPath.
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

    <Fact>
    Public Sub MergeJoinsEachSeriesInSerialOrder()
        ' Rep_10 lists first, so the serial sort must move element 0.
        Pdf("s/Rep_10.pdf", 110) : Pdf("s/Rep_2.pdf", 102, 103) : Pdf("s/Rep_9.pdf", 109)
        ' Neither name ends in a serial number, so both stay as they are.
        Pdf("s/Other3.pdf", 300) : Pdf("s/Cover.pdf", 400)
        Dim f As Form1 = Merge()
        Assert.Equal("Cover.pdf Other3.pdf Rep.pdf", Files("s"))
        ' Pages follow numeric serial order 2, 9, 10, not text order where "10" sorts before "2".
        Assert.Equal("102 103 109 110", Pages("s/Rep.pdf"))
        Assert.Equal("示例Pdf专用合并器", f.Text)
        Assert.True(f.BCmdDo.Enabled And f.BCmdIn.Enabled)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub MergeOfAMissingMainFolderOnlyShowsItsMessage()
        Dim f As Form1 = Started(Path.Combine(Main, "missing") & vbTab & "0" & vbTab & Key)
        f.ChAllToOne.Checked = True
        Assert.Equal("消息", Answer(AddressOf f.BCmdDo.PerformClick))
        Assert.True(f.ChAllToOne.Checked) ' a run clears it
        f.Dispose()
    End Sub

    <Fact>
    Public Sub RunsKeepTheirOwnBase()
        ' A1 and A2 become A.pdf and C1 and C2 become C.pdf; B1 has no partner and is left alone.
        Pdf("a/A1.pdf", 101) : Pdf("a/A2.pdf", 102) : Pdf("a/B1.pdf", 201) : Pdf("a/C1.pdf", 301) : Pdf("a/C2.pdf", 302)
        ' Rep_1, Rep2 and Rep3 all share the base Rep, with or without the underscore.
        Pdf("c/Rep_1.pdf", 101) : Pdf("c/Rep2.pdf", 102) : Pdf("c/Rep3.pdf", 103)
        Pdf("h/No #1.pdf", 101) : Pdf("h/No #2.pdf", 102)
        Merge().Dispose()
        Assert.Equal("A.pdf B1.pdf C.pdf", Files("a"))
        Assert.Equal("301 302", Pages("a/C.pdf"))
        Assert.Equal("101 102 103", Pages("c/Rep.pdf"))
        Assert.Equal("No #.pdf", Files("h"))
        Assert.Equal("101 102", Pages("h/No #.pdf"))
    End Sub

    <Fact>
    Public Sub ADamagedSourceKeepsTheFilesNotMerged()
        Pdf("x/X_2.pdf", 102) : Pdf("y/Y_1.pdf", 101) : Pdf("y/Y_3.pdf", 103)
        ' An empty file cannot be opened as a PDF.
        File.WriteAllText(Path.Combine(Main, "x", "X_1.pdf"), "")
        File.WriteAllText(Path.Combine(Main, "y", "Y_2.pdf"), "")
        Merge().Dispose()
        Assert.Equal("X_1.pdf X_2.pdf", Files("x"))
        ' Y_1 is saved as Y.pdf, while the damaged Y_2 and the following Y_3 are kept as they
        ' were.
        Assert.Equal("Y.pdf Y_2.pdf Y_3.pdf", Files("y"))
        Assert.Equal("101", Pages("y/Y.pdf"))
    End Sub

    <Fact>
    Public Sub AllToOneMergesEachSubfolderBesideIt()
        Pdf("Alpha/B.pdf", 202) : Pdf("Alpha/a.pdf", 201) : Pdf("Beta/x.pdf", 301)
        File.WriteAllText(Path.Combine(Main, "Alpha", "notes.txt"), "")
        Pdf("Gamma/b.pdf", 401)
        ' Gamma's empty a.pdf comes first in order.
        File.WriteAllText(Path.Combine(Main, "Gamma", "a.pdf"), "")
        Merge(allToOne:=True).Dispose()
        Assert.Equal("Alpha.pdf Beta.pdf", Files(""))
        ' a.pdf (201) comes before B.pdf (202).
        Assert.Equal("201 202", Pages("Alpha.pdf"))
        Assert.Equal("notes.txt", Files("Alpha"))
        Assert.Equal("a.pdf b.pdf", Files("Gamma")) ' a damaged first PDF leaves nothing saved
    End Sub

    <Fact>
    Public Sub LandscapePagesAreTurned()
        ' The 600 and 700 pages are wider than 500 and should be turned; the 300 page should not.
        Pdf("s/P1.pdf", 600, 300) : Pdf("s/P2.pdf", 700)
        Merge(turn:=True).Dispose()
        Assert.Equal("600@270 300 700@270", Pages("s/P.pdf"))
    End Sub

    <Fact>
    Public Sub TrialLeavesTheLaterSeriesUnmerged()
        For Each c As Char In "ABCDEFGHIJ"
            Pdf("s/" & c & "1.pdf", 100) : Pdf("s/" & c & "2.pdf", 100)
        Next
        Merge().Dispose()
        ' The first nine series are merged; the tenth, J, keeps its source files.
        Assert.Equal("A.pdf B.pdf C.pdf D.pdf E.pdf F.pdf G.pdf H.pdf I.pdf J1.pdf J2.pdf", Files("s"))
    End Sub
End Class
