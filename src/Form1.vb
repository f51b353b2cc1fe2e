' Merges PDF files inside a chosen folder tree with Aspose.Pdf and deletes the sources once a
' merged file is saved. BCmdDo_Click walks the tree with SearchFile. For each folder holding PDFs,
' SearchFile calls GetFiles, which groups names into runs that share a base before a trailing
' serial number; when ChAllToOne is checked, SearchFile then also merges what remains into one
' file named after the folder. Both paths end in MyMergPdf, which reads the names to merge from
' the shared MergeList and SortArr arrays, so these must be filled just before each call. Progress
' appears in the window title after the text kept in Tag, and HasDoneC counts merges so that Abort
' is set after a fixed number unless VLD comes from the command line.
Imports System.IO
Imports Aspose.Pdf
Public Class Form1
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Long, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Long) As Long
    Private Declare Function MakeSureDirectoryPathExists Lib "imagehlp.dll " (ByVal DirPath As String) As Long
    Private Declare Function PathFileExists Lib "shlwapi" Alias "PathFileExistsA" (ByVal pszPath As String) As Long
    Dim FsLoadMe As Boolean
    Dim AppCodes As String, IpAddr As String, MulApp As Boolean
    ''' <summary>
    ''' Set when the second tab-separated command-line field is "1"; when True, the merge count
    ''' never sets Abort.
    ''' </summary>
    Private VLD As Boolean
    ''' <summary>
    ''' Merge count beyond which MyMergPdf sets Abort when VLD is False; with 8, the ninth counted
    ''' merge sets it.
    ''' </summary>
    Private Const TryNum As Integer = 8
    ''' <summary>
    ''' Rows of bare file name (column 0) and serial text (column 1) for the run GetFiles is
    ''' building; MyMergPdf copies its first rows into MergeList, and BubbleSortAsc writes sorted
    ''' names back to column 0.
    ''' </summary>
    Private SortArr(,) As String = New String(0, 0) {}
    ''' <summary>
    ''' Names joined by a separator: tab-separated bare names in SearchFile, CRLF-separated file
    ''' names in GetFiles.
    ''' </summary>
    Private DelFiles As String
    ''' <summary>
    ''' Set when the merge limit is reached; GetFiles leaves its run loop once it is True.
    ''' </summary>
    Private Abort As Boolean
    ''' <summary>
    ''' Rows of bare name and serial text in the order MyMergPdf merges them; row 0 becomes the
    ''' target document.
    ''' </summary>
    Private MergeList(,) As String = New String(0, 0) {}
    ''' <summary>
    ''' Third command-line field, used as the application name for the Speed registry value.
    ''' </summary>
    Private AppTitle As String
    ''' <summary>
    ''' Count of merges in the current run, reset by BCmdDo_Click and shown in the title.
    ''' </summary>
    Private HasDoneC As Long
    Private Fi As Long, Fir As Long
#Region "   Pdf2Word"
    ''' <summary>
    ''' Loads sPdf with Aspose.Pdf and calls Convert with the PDF/A-1a format and
    ''' ConvertErrorAction.None, passing the fixed path as Convert's first argument.
    ''' </summary>
    Private Function PdfToWord(ByVal sPdf As String, ByVal OutDoc As String) As Boolean
        ' Load source PDF file
        Dim pdfDoc As New Document(sPdf)
        pdfDoc.Convert("I:\PdfToWord.doc", PdfFormat.PDF_A_1A, ConvertErrorAction.None)
    End Function
#End Region
    Private Sub BCmdIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCmdIn.Click
        FD.ShowNewFolderButton = False
        On Error Resume Next
        FD.ShowDialog()
        ' An error raised while showing the dialog is caught by On Error Resume Next; the beep
        ' reports it and the previous path stays in LIn.
        If Err.Number <> 0 Then
            Beep()
            Exit Sub
        End If
        LIn.Text = FD.SelectedPath
        ' BCmdDo is enabled only when Dir finds the chosen path; it is left as it was otherwise.
        If Dir(LIn.Text, FileAttribute.Directory) <> "" Then BCmdDo.Enabled = True
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Load writes "0" to the same value, so Speed reads "0" while the form runs and "1" after
        ' it closes; nothing is written when no title came from the command line.
        If AppTitle <> "" Then SaveSetting(AppTitle, "Default", "Speed", "1")
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' DefaultButton2 makes Cancel the default, so pressing Enter keeps the form open.
        If MsgBox("关闭程序？", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "消息") = MsgBoxResult.Cancel Then
            e.Cancel = True
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Command-line fields are tab-separated: the folder to process, "1" to lift the merge
        ' limit, then the application name for the registry value; a non-empty command line must
        ' carry all three.
        Dim CMD As String = Command()
        Dim MyParas() As String = CMD.Split(Chr(9))
        ' PdfToWord runs on load only when this fixed file exists.
        If File.Exists("I:\51203044_CompletionReport.pdf") Then
            PdfToWord("I:\51203044_CompletionReport.pdf", "I:\51203044_CompletionReport.doc")
        End If
        If CMD <> "" Then
            LIn.Text = MyParas(0)
            BCmdDo.Enabled = True
            ' Any value other than "1" leaves the merge limit in force.
            VLD = MyParas(1) = "1"
            SaveSetting(MyParas(2), "Default", "Speed", "0")
            AppTitle = MyParas(2)
        Else
            BCmdDo.Enabled = False
        End If
    End Sub

    Private Sub BCmdDo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCmdDo.Click
        ' Refuses to start unless Dir finds the folder in LIn, returning focus to the browse
        ' button.
        If Dir(LIn.Text, FileAttribute.Directory) = "" Then
            MsgBox("请指定待合并的Pdf文档所在的主目录！", MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "消息")
            BCmdIn.Focus()
            Exit Sub
        End If
        ' Both buttons stay disabled for the whole run because the work happens on the UI thread
        ' with DoEvents, which would otherwise let a second click start another run.
        BCmdDo.Enabled = False
        BCmdIn.Enabled = False
        HasDoneC = 0L
        Abort = False
        Application.DoEvents()
        ' ChAllToOne is locked so its state cannot change between folders; it is cleared after the
        ' run.
        ChAllToOne.Enabled = False
        SearchFile(LIn.Text, True)
        MsgBox("Pdf文档合并完毕！", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "消息")
        ChAllToOne.Checked = False
        ChAllToOne.Enabled = True
        ' Opens the processed folder in Explorer; the quotes keep paths with spaces intact.
        Shell("explorer.exe """ & LIn.Text & """", AppWinStyle.NormalFocus)
        ' Restores the title, since every progress message is built on the text kept in Tag.
        Text = Tag
        BCmdDo.Enabled = True
        BCmdIn.Enabled = True

    End Sub
#Region "   全面提取Pdf文档"
    ''' <summary>
    ''' 递归提取子文件夹中的Pdf文档
    ''' </summary>
    Function SearchFile(ByVal folder As String, Optional ByVal PdfMerge As Boolean = False)
        Dim str_files() As String
        Dim strFile As String
        Dim BareName As String = ""
        Dim sPath As String
        Dim PdfPath As String = ""
        Dim PdfName As String = ""
        Dim AllFiles() As String
        If Not Directory.Exists(folder) Then Return String.Empty
        AllFiles = Directory.GetFiles(folder)
        Dim I As Integer
        Dim PdfNames() As String
        Dim LastPdf As Long, Fi As Long, Fir As Long
        For I = 0 To AllFiles.GetUpperBound(0)
            On Error Resume Next
            ' Fi is the position of the last separator, so sPath keeps the trailing separator,
            ' e.g. "D:\A\x.pdf" gives "D:\A\".
            Fi = InStrRev(AllFiles(I), Path.DirectorySeparatorChar)
            sPath = Strings.Left(AllFiles(I), CInt(Fi))
            If PdfMerge Then
                strFile = Dir(sPath & "\*.pdf")
                If strFile <> "" Then
                    ' GetFiles merges the serial-number runs first, so the all-to-one step below
                    ' sees only what those merges left.
                    GetFiles(folder)
                    If ChAllToOne.Checked Then
                        ' The ordinal, case-insensitive sort fixes the page order of the folder
                        ' merge.
                        str_files = Directory.GetFiles(folder, "*.pdf")
                        Array.Sort(str_files, StringComparer.OrdinalIgnoreCase)
                        HasDoneC = HasDoneC + 1L
                        ' The folder merge is written beside the folder and named after it:
                        ' "D:\A\B" puts Fi at the last separator, giving PdfPath "D:\A" and the
                        ' output "D:\A\B.pdf".
                        Fi = InStrRev(folder, Path.DirectorySeparatorChar)
                        PdfPath = Strings.Left(folder, Fi - 1)
                        PdfName = Mid(folder, Fi + 1)
                        PdfPath = PdfPath & "\" & PdfName & ".pdf"
                        LastPdf = str_files.GetUpperBound(0)
                        DelFiles = ""
                        SortArr = Nothing
                        ReDim SortArr(CInt(LastPdf), 1)
                        MergeList = Nothing
                        ReDim MergeList(CInt(LastPdf), 1)
                        For MFi = 0 To LastPdf
                            Fi = InStrRev(str_files(MFi), Path.DirectorySeparatorChar)
                            BareName = Mid(str_files(MFi), Fi + 1)
                            Fi = InStrRev(BareName, ".")
                            BareName = Strings.Left(BareName, Fi - 1)
                            DelFiles = DelFiles & BareName & vbTab
                            MergeList(MFi, 0) = BareName
                            ' Column 1 is "0" because this merge keeps the sorted order; MyMergPdf
                            ' sorts by serial only when it is given a base name.
                            MergeList(MFi, 1) = "0"
                            Me.Text = Tag & "  Pdf文件名再次提取中..." & MFi + 1 & "/" & LastPdf & "，已合并" & HasDoneC
                            Application.DoEvents()
                        Next
                        ' The trailing tab makes Split return one extra empty element, so Fir
                        ' equals the number of PDFs, e.g. three files give Fir = 3.
                        PdfNames = Split(DelFiles, vbTab)
                        Fir = UBound(PdfNames)
                        ' Only a complete, saved merge deletes the folder's PDFs.
                        If Fir > 0 AndAlso MyMergPdf(PdfNames, folder, "", PdfPath) Then
                            For MFi = 0 To Fir
                                On Error Resume Next
                                Kill(str_files(MFi))
                                Application.DoEvents()
                            Next
                        End If
                        ' In all-to-one mode the limit is five folder merges when VLD is False.
                        If HasDoneC >= 5L And Not VLD Then
                            Abort = True
                        End If
                    End If
                    SortArr = Nothing
                    MergeList = Nothing
                End If
                Exit For
            End If
            Application.DoEvents()
        Next
        ' The folder's own merge happens before recursion, so a child's folder merge, written into
        ' its parent, is never picked up by the parent's merge in the same run.
        If Not ChSub.Checked Then Return String.Empty
        str_files = Directory.GetDirectories(folder)
        For I = 0 To str_files.GetUpperBound(0)
            SearchFile(str_files(I), PdfMerge)
            Application.DoEvents()
        Next
    End Function
#End Region
#Region "   提取与子文件夹不同的Pdf文档"
    ''' <summary>
    ''' 提取某一子文件夹中的Pdf文档
    ''' </summary>
    Private Function GetFiles(ByVal Subpath As String) As Boolean
        Dim BaseName As String
        Dim HasSerial As Boolean
        Dim MergeBase As String
        Dim AllF() As String
        Dim BareName As String
        Dim FndPdf As Boolean
        Dim AllFn As Long
        Dim RunCount As Long
        Dim Serial As String = "999999999"
        Dim strFile As String
        Dim AllFs As String = ""
        strFile = Dir(Subpath & "\*.pdf")
        Dim I As Integer
        If strFile = "" Then Return FndPdf
        I = 0L
        AllFs = ""
        Do
            ' Each name from Dir is followed by CRLF, so Split below yields one trailing empty
            ' element and AllFn equals the file count.
            AllFs = AllFs & strFile & vbCrLf
            strFile = Dir()
            I = I + 1L
            Application.DoEvents()
            Me.Text = Tag & "   Pdf文件计数中..." & I
        Loop Until strFile = ""
        AllF = Split(AllFs, vbCrLf)
        Dim I0 As Integer
        Dim RunBase As String = ""
        Dim RunPdf As String
        Dim FirstName As String
        Dim j As Long
        Dim RunFiles As String = ""
        AllFn = AllF.GetUpperBound(0)
        ' Sorting stops before index AllFn, leaving the empty element at the end; names sort
        ' ordinal and case-insensitive, so "Rep_10" comes before "Rep_2", and MyMergPdf later
        ' reorders each run by serial value.
        Array.Sort(AllF, 0, CInt(AllFn), StringComparer.OrdinalIgnoreCase)
        SortArr = Nothing
        If AllFn = 0 Then Return FndPdf
        ' SortArr gets one row per file, enough for the longest possible run.
        ReDim SortArr(CInt(AllFn - 1), 1)
        DelFiles = ""
        j = 0
        ' Collects into DelFiles, CRLF-separated, every name that ends in a serial number.
        For I = 0 To AllFn - 1
            Me.Text = Tag & "   文件名提取中..." & I + 1 & "/" & AllFn
            I0 = InStrRev(AllF(I), ".")
            BareName = Strings.Left(AllF(I), I0 - 1)
            HasSerial = GetBaseNum(BareName, BaseName, Serial)
            If HasSerial Then
                DelFiles = DelFiles & AllF(I) & vbCrLf
            End If
            Application.DoEvents()
        Next
        ' Builds runs of consecutive files sharing one base. RunFiles holds the run's names
        ' separated by Chr(0).
        For I = 0 To AllFn - 1
            I0 = InStrRev(AllF(I), ".")
            BareName = Strings.Left(AllF(I), I0 - 1)
            HasSerial = GetBaseNum(BareName, BaseName, Serial)
            If HasSerial Then
                ' Every serial file is first stored at row j; when it starts a new base, the rows
                ' before it hold the previous run, which is what MyMergPdf reads, and the file is
                ' then stored again at row 0.
                SortArr(j, 1) = Serial
                SortArr(j, 0) = BareName
                j = j + 1L
                ' The base is trimmed and one trailing underscore dropped, so "Rep_01" and "Rep02"
                ' both have base "Rep".
                BaseName = Trim(BaseName)
                If Strings.Right(BaseName, 1) = "_" Then
                    BaseName = Strings.Left(BaseName, Len(BaseName) - 1)
                End If
                ' An empty RunBase means a new run starts here.
                If RunBase = BaseName Or RunBase = "" Then
                    RunBase = BaseName
                    MergeBase = BaseName
                    ' j equals 1 only for the first serial file after a reset; clearing here drops
                    ' a non-serial name the ElseIf branch below may have left in RunFiles.
                    If j = 1 Then RunFiles = ""
                    RunFiles = RunFiles & AllF(I) & Chr(0)
                    ' RunPdf and MergeBase hold the current run's values, so when the base
                    ' changes, the Else branch still merges into the previous run's file.
                    RunPdf = Subpath & "\" & BaseName & ".pdf"
                Else
                    RunBase = BaseName
                    Dim PF() As String = Split(RunFiles, Chr(0))
                    RunFiles = AllF(I) & Chr(0)
                    RunCount = UBound(PF)
                    j = 0L
                    ' Split leaves a trailing empty element, so RunCount > 1 means at least two
                    ' names. A single file is never merged or deleted.
                    If RunCount > 1L Then
                        If MergeBase = "" Then
                            ' Fallback when the base is empty, as for all-digit names: AllF holds
                            ' bare names from Dir, so InStrRev returns 0 and the first name minus
                            ' its last four characters is used, e.g. "001.pdf" gives "001".
                            I0 = InStrRev(AllF(0), "\")
                            FirstName = Mid(AllF(0), I0 + 1)
                            MergeBase = Strings.Left(FirstName, Len(FirstName) - 4)
                        End If
                        ' Only a complete, saved merge deletes the run. Stopping at RunCount - 1
                        ' skips only the empty trailing element, so every name in the run is deleted.
                        If MyMergPdf(PF, Subpath, MergeBase, RunPdf) Then
                            For I0 = 0 To RunCount - 1L
                                On Error Resume Next
                                Kill(Subpath & "\" & PF(I0))
                            Next
                        End If
                    End If
                    SortArr(j, 1) = Serial
                    SortArr(j, 0) = BareName
                    j = j + 1L
                End If
            ElseIf Not HasSerial And RunFiles <> "" Then
                ' A name without a serial ends the open run: the run is merged under the previous
                ' base and RunBase is cleared, so the next serial file starts a fresh run.
                MergeBase = RunBase
                RunBase = ""
                Dim PF() As String = Split(RunFiles, Chr(0))
                RunFiles = AllF(I) & Chr(0)
                RunCount = UBound(PF)
                j = 0L
                If RunCount > 1L Then
                    If MergeBase = "" Then
                        I0 = InStrRev(AllF(0), "\")
                        FirstName = Mid(AllF(0), I0 + 1)
                        MergeBase = Strings.Left(FirstName, Len(FirstName) - 4)
                    End If
                    If MyMergPdf(PF, Subpath, MergeBase, RunPdf) Then
                        For I0 = 0 To RunCount - 1L
                            On Error Resume Next
                            Kill(Subpath & "\" & PF(I0))
                        Next
                    End If
                End If
            Else
                ' Reached for a name without a serial when no run is open.
                RunBase = ""
                RunFiles = ""
            End If
            ' Abort stops further runs, but the run still held in RunFiles is merged below.
            If Abort Then Exit For
            Application.DoEvents()
        Next
        ' Merges the run still open after the last name, using the last RunPdf and MergeBase.
        Dim PF2() As String = Split(RunFiles, Chr(0))
        RunCount = UBound(PF2)
        If RunCount > 1L Then
            If MergeBase = "" Then
                I0 = InStrRev(AllF(0), "\")
                FirstName = Mid(AllF(0), I0 + 1)
                MergeBase = Strings.Left(FirstName, Len(FirstName) - 4)
            End If
            If MyMergPdf(PF2, Subpath, MergeBase, RunPdf) Then
                For I0 = 0 To RunCount - 1L
                    On Error Resume Next
                    Kill(Subpath & "\" & PF2(I0))
                    Application.DoEvents()
                Next
            End If
        End If
        Return FndPdf
    End Function


    ''' <summary>
    ''' Bubble-sorts MergeList by Val of column 1, then copies the names in column 0 back into
    ''' SortArr.
    ''' Returns True if any pair was swapped.
    ''' </summary>
    Private Function BubbleSortAsc(ByVal m As Integer) As Boolean
        Dim i1 As Integer
        Dim j1 As Integer
        Dim Swapped As Boolean
        Dim SwapTmp As String
        Dim i2 As Integer
        ' m rows take m - 1 passes; each pass moves the largest remaining value to the end.
        For i1 = 1 To m - 1
            For j1 = 0 To m - i1 - 1
                On Error Resume Next
                ' Val reads the serial as a number, so "012" counts as 12 and "2" sorts before
                ' "10"; equal values keep their order because only a greater value swaps.
                If Val(MergeList(j1, 1)) > Val(MergeList(j1 + 1, 1)) Then
                    For i2 = 0 To 1
                        SwapTmp = MergeList(j1, i2)
                        Swapped = True
                        MergeList(j1, i2) = MergeList(j1 + 1, i2)
                        MergeList(j1 + 1, i2) = SwapTmp
                    Next
                End If
                Application.DoEvents()
            Next
        Next
        For i1 = 0 To m - 1
            SortArr(i1, 0) = MergeList(i1, 0)
            Application.DoEvents()
        Next
        Return Swapped
    End Function
    ''' <summary>
    ''' Splits a bare name into the text before its trailing digits and the digits themselves, e.g.
    ''' "Rep_012" gives BaseName "Rep_" and Number "012". Returns False, with the whole name as
    ''' BaseName, when the last character is not a digit, which includes an empty name.
    ''' </summary>
    Private Function GetBaseNum(ByVal FileName As String, ByRef BaseName As String, ByRef Number As String) As Boolean
        Dim FoundBase As Boolean
        FoundBase = False
        Dim Ch As String
        Ch = Strings.Right(FileName, 1)
        If Ch < "0" Or Ch > "9" Then
            GetBaseNum = False
            BaseName = FileName
            Number = "9999999999"
            Exit Function
        End If
        For i = Len(FileName) To 1 Step -1
            Ch = Mid(FileName, i, 1)
            If Ch < "0" Or Ch > "9" Then
                BaseName = Strings.Left(FileName, i)
                Number = Mid(FileName, i + 1)
                FoundBase = True
                Exit For
            End If
        Next
        ' An all-digit name such as "123" has no base: BaseName is empty and Number is the whole
        ' name.
        If Not FoundBase Then
            BaseName = ""
            Number = FileName
        End If
        GetBaseNum = True
    End Function

    ''' <summary>
    ''' Merges into the first listed document and writes it to PdfName; once that is saved, the
    ''' merged sources are deleted. Returns True when every listed document was merged and saved.
    ''' </summary>
    Public Function MyMergPdf(ByVal PdfFiles() As String, ByVal Folder As String, ByVal BaseName As String, ByVal PdfName As String) As Boolean
        Dim i As Long
        Dim PosI As Integer, PosI2 As Integer
        Dim PageHeight As Double, PageWidth As Double, PageHeight2 As Double, PageWidth2 As Double
        Dim StrA As String
        Dim MergedPdf As Document
        ' PdfFiles comes from Split with a trailing empty element, so UB equals the number of
        ' names: three names give UB = 3 and MergeList rows 0 to 2.
        Dim UB As Long = UBound(PdfFiles)
        Dim Serial As String
        Dim SourcePdf As Document
        Dim PgC As Integer
        Me.Text = Tag & "  Pdf文件名排序中，请稍候..." & "，已合并" & HasDoneC
        ' A non-empty BaseName means a serial-number group, so MergeList is refilled from SortArr
        ' and sorted by serial. With an empty BaseName, MergeList keeps the order SearchFile gave it.
        If BaseName <> "" Then
            ReDim MergeList(UB - 1L, 1)
            For i = 0 To UB - 1L
                MergeList(i, 0) = SortArr(i, 0)
                MergeList(i, 1) = SortArr(i, 1)
                Application.DoEvents()
            Next
            BubbleSortAsc(CInt(UB))
        End If
        ' Once active, On Error Resume Next covers the rest of this method, so a missing old
        ' output or a failed delete does not stop it; a source that fails to load ends the loop.
        On Error Resume Next
        Kill(PdfName)
        StrA = ""
        ' StrA is the base of the first file, trimmed as GetFiles trims it, and is the prefix every
        ' later file must share.
        GetBaseNum(MergeList(0, 0), StrA, Serial)
        StrA = Trim(StrA)
        If Strings.Right(StrA, 1) = "_" Then StrA = Strings.Left(StrA, Len(StrA) - 1)
        Me.Text = Tag & "  正在合并Pdf中..." & "，已合并" & HasDoneC
        ' The first row is opened as the target, so its pages come first and each later source is
        ' appended in MergeList order; PdfFiles serves only for its count and to skip empty
        ' entries.
        MergedPdf = New Document(Folder & "\" & MergeList(0, 0) & ".pdf")
        PgC = MergedPdf.Pages.Count
        ' With ChHV checked, a page wider than it is tall is turned by 270 degrees, in the target
        ' and in each source.
        If ChHV.Checked Then
            For j = 1 To PgC
                PageWidth = MergedPdf.Pages(j).PageInfo.Width
                PageHeight = MergedPdf.Pages(j).PageInfo.Height
                If PageWidth > PageHeight Then
                    MergedPdf.Pages(j).Rotate = Aspose.Pdf.Rotation.on270
                End If
            Next
        End If
        For i = 1 To PdfFiles.GetUpperBound(0)
            If PdfFiles(i) <> "" Then
                ' In a serial group, merging stops at the first name that does not start with
                ' StrA.
                If Not MergeList(i, 0).StartsWith(StrA, StringComparison.Ordinal) And BaseName <> "" Then Exit For
                On Error Resume Next
                SourcePdf = New Document(Folder & "\" & MergeList(i, 0) & ".pdf")
                If Err.Number <> 0 Then Exit For
                If ChHV.Checked Then
                    PgC = SourcePdf.Pages.Count
                    For PosI = 1 To PgC
                        PageWidth2 = SourcePdf.Pages(PosI).PageInfo.Width
                        PageHeight2 = SourcePdf.Pages(PosI).PageInfo.Height
                        If PageWidth2 > PageHeight2 Then
                            SourcePdf.Pages(PosI).Rotate = Aspose.Pdf.Rotation.on270
                        End If
                    Next
                End If
                On Error Resume Next
                MergedPdf.Pages.Add(SourcePdf.Pages)
                Me.Text = Me.Tag & "  正在合并Pdf中..." & i + 1L & "/" & UB & "；已合并" & HasDoneC
            End If
            Application.DoEvents()
        Next
        ' This statement also clears Err, so the check after Save reflects the save alone; a
        ' failed save returns False and deletes nothing.
        On Error Resume Next
        MergedPdf.Save(PdfName)
        If Err.Number = 0 Then
            ' A loop that ran to the end leaves i at UB + 1, so the result is True; an early Exit
            ' For leaves i at or below UB and returns False. Only rows 0 to i - 1, the documents
            ' actually merged, are deleted: with UB = 3 and a load failure at i = 2, rows 0 and 1
            ' go.
            MyMergPdf = i > UB
            For PosI2 = 0 To CInt(Math.Min(i, UB)) - 1
                Kill(Folder & "\" & MergeList(PosI2, 0) & ".pdf")
            Next
        End If
        ' In all-to-one mode SearchFile does the counting, so this exits before incrementing;
        ' otherwise each call counts one merge, whether or not it succeeded.
        If ChAllToOne.Checked Then
            If HasDoneC > 5L And Not VLD Then
                Abort = True
            End If
            Exit Function
        End If
        HasDoneC = HasDoneC + 1L
        If HasDoneC > TryNum And Not VLD Then
            Abort = True
        End If
    End Function
#End Region
    ''' <summary>
    ''' Shows a fixed description and contact text in a message box.
    ''' </summary>
    Private Sub BCmdAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCmdAbout.Click
        Dim AboutStr As String
        AboutStr = "本程序为将指定主目录下的子文件夹中的含有共同基准名+系列号的Pdf文档合并成一个以基准名命名的新文档，同时删除被合并的Pdf文档！" & vbCrLf
        AboutStr = AboutStr & "本品由示例文件批量处理工作室出品！" & vbCrLf
        AboutStr = AboutStr & "版权所有，未经许可，不得分发、复制、仿制、盗损、破解、挪用，违者必究！" & vbCrLf
        AboutStr = AboutStr & "技术支持与反馈、联系：QQ10000000；" & "support@mail.example" & vbCrLf
        AboutStr = AboutStr & "支付宝：support@mail.example，微信：13800000000。"
        MsgBox(AboutStr, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "消息")
    End Sub

End Class
