' Stand-in for Microsoft Publisher, a host program reached through COM that is not to be had
' here and is not rebuilt: only the types, members and enum members that frmProcessor uses.
' A publication is a plain text file, a line each: "page" starts a page, and a shape is
' "<type> <left> <top> <width> <height> [<picture file>]", numbers in points, <type> the name of
' a PbShapeType member or any other word for a shape of no picture type, and the picture file
' absolute or relative to the publication's folder. Files go through System.IO streams.

Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum MsoPictureColorType
        msoPictureAutomatic = 1
    End Enum

End Namespace

Namespace Microsoft.Office.Interop.Publisher

    Public Enum PbSaveOptions
        pbDoNotSaveChanges = 1
    End Enum

    Public Enum PbShapeType
        pbPicture = 1
        pbLinkedPicture = 2
    End Enum

    Public Enum PbFileFormat
        pbFilePublication = 1
    End Enum

    Public Enum PbWizard
        pbWizardNone = 0
    End Enum

    Public Class Application
        ''' <summary>
        ''' The instances started and not yet quit, as a host program's processes would be.
        ''' </summary>
        Friend Shared Running As Integer

        Public Sub New()
            Running += 1
        End Sub

        Public Function Open(ByVal Filename As String, ByVal [ReadOnly] As Boolean, ByVal AddToRecentFiles As Boolean, ByVal SaveChanges As PbSaveOptions) As Document
            Dim aDocument As New Document
            Dim aFolder As String = Path.GetDirectoryName(Path.GetFullPath(Filename))
            Using aReader As New StreamReader(New FileStream(Filename, FileMode.Open, FileAccess.Read))
                Do While aReader.Peek() >= 0
                    Dim aParts() As String = aReader.ReadLine().Split(New Char() {" "c}, 6, StringSplitOptions.RemoveEmptyEntries)
                    If aParts.Length = 0 Then Continue Do
                    If aParts(0) = "page" Then
                        aDocument.Pages.Add(New Page(aDocument))
                        Continue Do
                    End If
                    Dim aPage As Page = aDocument.Pages.Item(aDocument.Pages.Count)
                    Dim aFile As String = If(aParts.Length > 5, Path.Combine(aFolder, aParts(5).Trim()), "")
                    Dim aPoints = Function(i As Integer) Single.Parse(aParts(i), CultureInfo.InvariantCulture)
                    aPage.Shapes.Add(New Shape(aParts(0), aPoints(1), aPoints(2), aPoints(3), aPoints(4), aFile, aPage))
                Loop
            End Using
            Return aDocument
        End Function

        Public Function NewDocument(ByVal Wizard As PbWizard, ByVal Design As Integer) As Document
            Dim aDocument As New Document
            aDocument.Pages.Add(New Page(aDocument))
            Return aDocument
        End Function

        Public Sub Quit()
            Running -= 1
        End Sub

    End Class

    Public Class Window
        Public Visible As Boolean = True
    End Class

    Public Class View
        Public ActivePage As Page
    End Class

    Public Class PageSetup
        Public PageWidth As Single = 612
        Public PageHeight As Single = 792
    End Class

    Public Class Document
        Public ReadOnly ActiveWindow As New Window
        Public ReadOnly ActiveView As New View
        Public ReadOnly Pages As New Pages
        Public ReadOnly PageSetup As New PageSetup

        Public Sub SaveAs(ByVal Filename As String, ByVal Format As PbFileFormat, ByVal AddToRecentFiles As Boolean)
            Using aWriter As New StreamWriter(New FileStream(Filename, FileMode.Create))
                For Each aPage As Page In Pages
                    aWriter.WriteLine("page")
                    For Each aShape As Shape In aPage.Shapes
                        aWriter.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0} {1} {2} {3} {4} {5}", aShape.Kind, aShape.Left, aShape.Top, aShape.Width, aShape.Height, aShape.File).TrimEnd())
                    Next
                Next
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' A 1-based list whose For Each walks the items that were there when the loop began.
    ''' </summary>
    Public Class Items(Of T)
        Private ReadOnly aList As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return aList.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As T
            Return aList(Index - 1)
        End Function

        Friend Sub Add(ByVal pItem As T)
            aList.Add(pItem)
        End Sub

        Friend Sub Remove(ByVal pItem As T)
            aList.Remove(pItem)
        End Sub

        Public Function GetEnumerator() As IEnumerator
            Return aList.ToArray().GetEnumerator()
        End Function

    End Class

    Public Class Pages
        Inherits Items(Of Page)
    End Class

    Public Class Page
        Public ReadOnly Parent As Document
        Public ReadOnly Shapes As Shapes

        Friend Sub New(ByVal pParent As Document)
            Parent = pParent
            Shapes = New Shapes(Me)
        End Sub

        ''' <summary>
        ''' Writes the page as a PNG at 96 pixels to the inch, white, with each picture drawn into
        ''' its box.
        ''' </summary>
        Public Sub SaveAsPicture(ByVal Filename As String)
            Dim aScale As Single = 96 / 72
            Using aBitmap As New Bitmap(CInt(Math.Round(Parent.PageSetup.PageWidth * aScale)), CInt(Math.Round(Parent.PageSetup.PageHeight * aScale)))
                Using aGraphics As Graphics = Graphics.FromImage(aBitmap)
                    aGraphics.Clear(Color.White)
                    For Each aShape As Shape In Shapes
                        If aShape.Type <> 0 AndAlso aShape.File <> "" Then
                            Using aStream As New FileStream(aShape.File, FileMode.Open, FileAccess.Read), anImage As Image = Image.FromStream(aStream)
                                aGraphics.DrawImage(anImage, aShape.Left * aScale, aShape.Top * aScale, aShape.Width * aScale, aShape.Height * aScale)
                            End Using
                        End If
                    Next
                End Using
                Using aStream As New FileStream(Filename, FileMode.Create)
                    aBitmap.Save(aStream, Imaging.ImageFormat.Png)
                End Using
            End Using
        End Sub

    End Class

    Public Class Shapes
        Inherits Items(Of Shape)
        Private ReadOnly aPage As Page

        Friend Sub New(ByVal pPage As Page)
            aPage = pPage
        End Sub

        ''' <summary>
        ''' Puts a copy of the shape that Shape.Copy holds on this page.
        ''' </summary>
        Public Sub Paste()
            Add(Shape.Clipboard.CopyTo(aPage))
        End Sub

        Public Function AddPicture(ByVal Filename As String, ByVal LinkToFile As Microsoft.Office.Core.MsoTriState, ByVal SaveWithDocument As Microsoft.Office.Core.MsoTriState, _
                                   ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            AddPicture = New Shape(PbShapeType.pbPicture.ToString(), Left, Top, Width, Height, Path.GetFullPath(Filename), aPage)
            Add(AddPicture)
        End Function

    End Class

    Public Class Shape
        Friend Shared Clipboard As Shape
        Public ReadOnly Kind As String
        Public ReadOnly Type As PbShapeType
        Public ReadOnly File As String
        Public Left, Top, Width, Height As Single
        Public Parent As Page
        Public PictureFormat As PictureFormat

        Friend Sub New(ByVal pKind As String, ByVal pLeft As Single, ByVal pTop As Single, ByVal pWidth As Single, ByVal pHeight As Single, ByVal pFile As String, ByVal pParent As Page)
            Kind = pKind
            If [Enum].IsDefined(GetType(PbShapeType), pKind) Then Type = [Enum].Parse(GetType(PbShapeType), pKind)
            Left = pLeft
            Top = pTop
            Width = pWidth
            Height = pHeight
            File = pFile
            Parent = pParent
        End Sub

        Public Sub Copy()
            Clipboard = Me
        End Sub

        Public Sub Delete()
            Parent.Shapes.Remove(Me)
        End Sub

        Friend Function CopyTo(ByVal pPage As Page) As Shape
            CopyTo = MemberwiseClone()
            CopyTo.Parent = pPage
        End Function

    End Class

    Public Structure PictureFormat
        Public TransparentBackground As Microsoft.Office.Core.MsoTriState
        Public ColorType As Microsoft.Office.Core.MsoPictureColorType
        Public Brightness As Single
        Public Contrast As Single
    End Structure

End Namespace
