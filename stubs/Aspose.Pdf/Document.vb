' Stand-in for Aspose.Pdf, which is not served and needs a paid licence. It holds only the
' members that Form1 calls and hands the work on to PDFsharp; Convert makes no PDF/A.
Imports System.IO
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Public Enum PdfFormat
    PDF_A_1A
End Enum

Public Enum ConvertErrorAction
    None
End Enum

Public Enum Rotation
    on270 = 270
End Enum

Public Class Document
    Public ReadOnly Property Pages As New PageCollection

    ''' <summary>Opens a PDF; its pages are copied into a new document when it is saved.</summary>
    Public Sub New(ByVal fileName As String)
        For Each p As PdfPage In PdfReader.Open(fileName, PdfDocumentOpenMode.Import).Pages
            Pages.Items.Add(New Page(p))
        Next
    End Sub

    Public Sub Save(ByVal fileName As String)
        Dim Doc As New PdfDocument
        For Each p As Page In Pages.Items
            Doc.AddPage(p.Pdf)
        Next
        Doc.Save(fileName)
    End Sub

    ''' <summary>No served package makes PDF/A: writes the log file and leaves the document as it is.</summary>
    Public Sub Convert(ByVal logFile As String, ByVal format As PdfFormat, ByVal action As ConvertErrorAction)
        File.WriteAllText(logFile, "PDF/A conversion (" & format.ToString() & ") is not available in this stand-in." & vbCrLf)
    End Sub
End Class

Public Class PageCollection
    Friend ReadOnly Items As New List(Of Page)

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    ''' <summary>1-based, as Form1 counts pages.</summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Page
        Get
            Return Items(index - 1)
        End Get
    End Property

    ''' <summary>Appends another document's pages, with the rotation set on them.</summary>
    Public Sub Add(ByVal pages As PageCollection)
        Items.AddRange(pages.Items)
    End Sub
End Class

Public Class Page
    Friend ReadOnly Pdf As PdfPage
    Public ReadOnly Property PageInfo As PageInfo

    Friend Sub New(ByVal p As PdfPage)
        Pdf = p
        PageInfo = New PageInfo With {.Width = p.MediaBox.Width, .Height = p.MediaBox.Height}
    End Sub

    Public WriteOnly Property Rotate As Rotation
        Set(ByVal value As Rotation)
            Pdf.Rotate = value
        End Set
    End Property
End Class

Public Class PageInfo
    Public Property Width As Double
    Public Property Height As Double
End Class
