' Lets the user choose a Publisher file, an output folder and a resolution, then replaces the
' pictures in that publication with re-rendered PNG copies and offers to save the result under a
' new name. cmdOK_Click checks the inputs, opens the publication in a hidden Publisher instance
' and walks its pages and shapes, passing each picture or linked picture to DownsampleImage with a
' numbered file path. DownsampleImage renders that one shape in a second hidden Publisher
' instance, writes the PNG and puts it in the shape's place. GetVRes turns the chosen option into
' a dots-per-inch figure. The clipboard is used for copying shapes and is put back once the walk
' ends.
Option Explicit On 

Imports Microsoft.Office.Interop
Imports System.IO
Imports Scripting

Public Class frmProcessor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values are fixed at 1 to 3 because GetVRes matches each one exactly and returns -1 for any
    ''' other value.
    ''' </summary>
    Public Enum aPictureResolution As Integer
        pbPictureResolutionWeb_96dpi = 1
        pbPictureResolutionDesktopPrint_150dpi = 2
        pbPictureResolutionCommercialPrint_300dpi = 3
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim aReturn As Windows.Forms.DialogResult

        aReturn = ofdBrowse.ShowDialog()

        If aReturn = DialogResult.Cancel Then Exit Sub

        Me.txtFileName.Text = Me.ofdBrowse.FileName

    End Sub

    ''' <summary>
    ''' End stops the whole application at once, so no form cleanup runs.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        End
    End Sub

    ''' <summary>
    ''' Maps a resolution option to dots per inch by checking it against each member in turn, so 2
    ''' gives 150. Any value outside the enum keeps the starting -1.
    ''' </summary>
    Function GetVRes(ByVal pRes As aPictureResolution) As Integer
        GetVRes = -1
        If pRes = aPictureResolution.pbPictureResolutionWeb_96dpi Then GetVRes = 96
        If pRes = aPictureResolution.pbPictureResolutionDesktopPrint_150dpi Then GetVRes = 150
        If pRes = aPictureResolution.pbPictureResolutionCommercialPrint_300dpi Then GetVRes = 300
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim aShapeFile As String
        Dim aDocument As Publisher.Document
        Dim aFolder As Folder
        Dim aPage As Publisher.Page
        Dim aShape As Publisher.Shape
        Dim aPRes As aPictureResolution
        Dim aFile As String
        Dim aFolderName As String
        Dim aFileSystemObject As FileSystemObject
        Dim aFileCounter As Integer
        Dim aPageCounter As Integer
        Dim aShapeCounter As Integer
        Dim aDO As System.Windows.Forms.IDataObject
        Dim aReturn As DialogResult

        Dim aDpi As Integer
        Dim aPublisherApp As Publisher.Application

        If txtFolder.Text = "" Then
            Beep()
            Exit Sub
        End If

        If txtFileName.Text = "" Then
            Beep()
            Exit Sub
        End If

        ' At least one radio button must be checked before work starts. The If chain below then
        ' takes the first checked one, trying 96 before 150 before 300.
        If rb96.Checked = False And rb150.Checked = False And rb300.Checked = False Then
            Beep()
            Exit Sub
        End If

        If rb96.Checked = True Then
            aPRes = aPictureResolution.pbPictureResolutionWeb_96dpi
        ElseIf rb150.Checked = True Then
            aPRes = aPictureResolution.pbPictureResolutionDesktopPrint_150dpi
        ElseIf rb300.Checked = True Then
            aPRes = aPictureResolution.pbPictureResolutionCommercialPrint_300dpi
        Else
            Beep()
            Exit Sub
        End If

        aDpi = Me.GetVRes(aPRes)

        aFileSystemObject = New FileSystemObject

        aFolderName = txtFolder.Text

        ' A folder that does not exist stops the run with only a beep. A folder that already holds
        ' files needs the user's OK, because DownsampleImage deletes any file with the same
        ' numbered name before writing.
        If aFileSystemObject.FolderExists(aFolderName) = False Then
            Beep()
            Exit Sub
        Else
            aFolder = aFileSystemObject.GetFolder(aFolderName)
            If aFolder.Files.Count <> 0 Then
                aReturn = MsgBox("The folder you have selected is not empty. Existing files in this folder may be overwritten if you continue. OK to continue?", MsgBoxStyle.OKCancel + MsgBoxStyle.Question, "Overwrite existing files?")
                If aReturn = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End If
        End If

        aPublisherApp = New Publisher.Application

        aFile = txtFileName.Text
        ' The publication is opened for editing but is never saved back under its own name here.
        ' The only save is the SaveAs to the path picked at the end, and Quit discards everything
        ' else.
        aDocument = aPublisherApp.Open(aFile, False, False, Publisher.PbSaveOptions.pbDoNotSaveChanges)

        aDocument.ActiveWindow.Visible = False

        ' The form is disabled so it takes no input during the long loop, while the DoEvents calls
        ' below still let the labels and progress bars repaint.
        Me.Enabled = False
        Me.Height = 248     'Made the form bigger - show progress bars
        ' The current clipboard contents are kept here because DownsampleImage copies each picture
        ' through the clipboard. They are restored after the loop.
        aDO = System.Windows.Forms.Clipboard.GetDataObject()

        aFileCounter = 0
        aPageCounter = 0
        aShapeCounter = 0

        For Each aPage In aDocument.Pages
            aDocument.ActiveView.ActivePage = aPage
            Me.lblOverall.Text = "Processing page " & CStr(aPageCounter + 1) & " of " & CStr(aDocument.Pages.Count)
            ' Progress is taken before the counter moves on, so with 4 pages the bar reads 0, 25,
            ' 50 and 75 as pages 1 to 4 start, and it is set to 100 after the loop.
            Me.pbOverall.Value = Int(aPageCounter / aDocument.Pages.Count * 100)
            aPageCounter = aPageCounter + 1
            aShapeCounter = 0
            Application.DoEvents()
            For Each aShape In aPage.Shapes
                Me.lblPage.Text = "Processing shape " & CStr(aShapeCounter + 1) & " of " & CStr(aPage.Shapes.Count)
                Me.pbPage.Value = Int(aShapeCounter / (aPage.Shapes.Count) * 100)
                aShapeCounter = aShapeCounter + 1
                Application.DoEvents()
                If aShape.Type = Publisher.PbShapeType.pbPicture Or aShape.Type = Publisher.PbShapeType.pbLinkedPicture Then
                    aFileCounter = aFileCounter + 1
                    ' The file counter runs across the whole document rather than per page, so
                    ' names go 1.png, 2.png and so on in the chosen folder and no two pictures
                    ' share a file.
                    aShapeFile = aFolderName & "\" & CStr(aFileCounter) & ".png"
                    DownsampleImage(aShape, aShapeFile, aPRes)
                End If
            Next aShape

        Next aPage
        Me.Height = 208
        Me.lblOverall.Text = "Resampling complete!"
        Me.pbOverall.Value = 100

        ' Passing True keeps the restored data on the clipboard after this application exits.
        If Not aDO Is Nothing Then System.Windows.Forms.Clipboard.SetDataObject(aDO, True)

        aReturn = sfdSave.ShowDialog
        If aReturn <> DialogResult.Cancel Then
            Try
                ' A failed save, for example to the open source file, is reported and the run
                ' still goes on to shrink the form and quit Publisher.
                aDocument.SaveAs(sfdSave.FileName, Publisher.PbFileFormat.pbFilePublication, False)
            Catch ex As Exception
                MsgBox("An error occurred trying to save the file. Please make sure that the target file is not the same as the original file, and that the target file is not currently open in Publisher.")
            End Try
        End If

        Me.Height = 168     'Shrink the form
        Me.Enabled = True

        ' Quitting the instance started above also closes the publication, so nothing is kept open
        ' between runs.
        aPublisherApp.Quit()

    End Sub

    ''' <summary>
    ''' Renders the shape enlarged in a hidden new document, saves that page as the picture file,
    ''' then adds the file to the shape's own page at the old position and size in place of the
    ''' shape. Always returns True.
    ''' </summary>
    Function DownsampleImage(ByRef aShape As Publisher.Shape, ByVal file As String, ByVal pRes As aPictureResolution) As Boolean
        Dim aPublisherApp As Publisher.Application
        Dim aNewDoc As Publisher.Document
        Dim aNewShape As Publisher.Shape
        Dim aNewPage As Publisher.Page
        Dim aNewPictureFormat As Publisher.PictureFormat
        Dim aFSO As Scripting.FileSystemObject
        Dim aDpi As Integer
        Dim aFile As Scripting.File
        Dim OldTop, OldLeft, OldWidth, OldHeight As Object
        Dim OldParent As Publisher.Page
        Dim OldBright, OldContrast As Single

        aDpi = GetVRes(pRes)

        aFSO = New Scripting.FileSystemObject

        If aFSO.FileExists(file) = True Then
            aFile = aFSO.GetFile(file)
            aFile.Delete(False)
        End If

        ' Copying puts the shape on the clipboard, which is why cmdOK_Click saves the clipboard
        ' first and restores it afterwards.
        aShape.Copy()   'Copy the image

        ' A separate, hidden Publisher instance is started for each picture and quit at the end of
        ' this function.
        aPublisherApp = New Publisher.Application
        aNewDoc = aPublisherApp.NewDocument(Publisher.PbWizard.pbWizardNone, -1)
        aNewDoc.ActiveWindow.Visible = False
        aNewDoc.Pages.Item(1).Shapes.Paste()

        aNewShape = aNewDoc.Pages.Item(1).Shapes.Item(1)
        'Note: this is NOT the safe way to do this, as we must assume that either (a) we are not pasting an OLE object or (b) the only shape on the page is the pasted shape. However, it IS more predictable than looping through all the shapes and checking for name and dimensions.

        With aNewShape.PictureFormat
            .TransparentBackground = Microsoft.Office.Core.MsoTriState.msoFalse
            .ColorType = Microsoft.Office.Core.MsoPictureColorType.msoPictureAutomatic
        End With

        ' Both sides grow by the dpi over 96, so at 150 dpi a 200 point wide picture becomes 312.5
        ' points wide, and at 96 dpi its size stays the same.
        aNewShape.Width = aNewShape.Width * (aDpi / 96)     'Make the picture many more dots
        aNewShape.Height = aNewShape.Height * (aDpi / 96)   'Note that 0.5 * 2 = 1 in most cases (shape and page resized)

        ' The page is set to the enlarged shape's size and the shape is moved to its corner, so
        ' the saved page image holds only the picture with no margin around it.
        aNewDoc.PageSetup.PageHeight = aNewShape.Height
        aNewDoc.PageSetup.PageWidth = aNewShape.Width
        aNewShape.Top = 0   'Page is exactly the size we want
        aNewShape.Left = 0

        'I wanted the color palette to be forced as far as possible to black and white. No such luck.

        aNewDoc.Pages.Item(1).SaveAsPicture(file)    'Save it!

        OldBright = aShape.PictureFormat.Brightness
        OldContrast = aShape.PictureFormat.Contrast

        ' Position, size and page are read before the original is deleted, because AddPicture
        ' needs them to place the new picture where the old one sat.
        OldTop = aShape.Top
        OldLeft = aShape.Left
        OldWidth = aShape.Width
        OldHeight = aShape.Height
        OldParent = aShape.Parent

        ' The PNG is embedded rather than linked and is scaled back to the original width and
        ' height, so the page layout does not change.
        OldParent.Shapes.AddPicture(file, _
            LinkToFile:=Microsoft.Office.Core.MsoTriState.msoFalse, _
            SaveWithDocument:=Microsoft.Office.Core.MsoTriState.msoTrue, _
            Left:=OldLeft, Top:=OldTop, Width:=OldWidth, Height:=OldHeight)
        aShape.Delete()

        aPublisherApp.Quit()
        aNewDoc = Nothing
        aPublisherApp = Nothing

        Return True

    End Function

    Private Sub cmdBrowseForFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseForFolder.Click
        Dim aReturn As Windows.Forms.DialogResult

        aReturn = fbdBrowse.ShowDialog

        If aReturn <> DialogResult.Cancel Then
            Me.txtFolder.Text = Me.fbdBrowse.SelectedPath
        End If

    End Sub
End Class
