<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives frmProcessor in-process by showing it and clicking its buttons, and answers the modal
''' dialogs those clicks open from a timer that ticks inside the dialog's own message loop. Answer
''' must therefore be called before the click, because PerformClick does not return until the dialog
''' closes. Dialogs are found through Application.OpenForms, and Publisher.Application.Running is
''' shared static state, so test parallelization is disabled for the assembly. One test instead
''' starts the built program under mono and clicks its Close button with xdotool.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Answers the next modal dialog from a timer: types the file name, if one is given, into the
    ''' dialog's empty file name box, then clicks the button that has the given text.
    ''' </summary>
    Private Shared Sub Answer(ByVal pButton As String, Optional ByVal pFileName As String = Nothing)
        ' A Windows Forms timer ticks on the UI thread, so it still fires while that thread is
        ' blocked in ShowDialog. It retries every 200 ms until a dialog is open.
        Dim aTimer As New Timer With {.Interval = 200}
        AddHandler aTimer.Tick, Sub()
                                    ' Any open form other than frmProcessor counts as the dialog.
                                    ' If none is open yet, the handler waits for the next tick.
                                    Dim aDialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f IsNot frmProcessor)
                                    If aDialog Is Nothing Then Exit Sub
                                    ' Disposing stops the timer after its first hit, so each call
                                    ' answers exactly one dialog.
                                    aTimer.Dispose()
                                    Dim aControls = aDialog.Controls.Cast(Of Control)()
                                    ' The file name box is the ComboBox, matched on its exact
                                    ' type, whose text is still empty.
                                    If pFileName IsNot Nothing Then aControls.First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.Text = "").Text = pFileName
                                    CType(aControls.First(Function(c) TypeOf c Is Button AndAlso c.Text = pButton), Button).PerformClick()
                                End Sub
        aTimer.Start()
    End Sub

    Private Shared Function NewFolder() As String
        ' A random name under the temp path gives each test a fresh, empty folder.
        NewFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(NewFolder)
    End Function

    Private Shared Function ShownForm() As frmProcessor
        ShownForm = New frmProcessor
        ShownForm.Show()
    End Function

    ''' <summary>
    ''' Standard output is redirected so that the window id printed by xdotool can be read.
    ''' Redirection requires UseShellExecute to be False.
    ''' </summary>
    Private Shared Function Run(ByVal pFile As String, ByVal pArguments As String) As Process
        Return Process.Start(New ProcessStartInfo(pFile, pArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    <Fact>
    Public Sub TheProgramStartsAndCloseEndsIt()
        Application.DoEvents()  ' Lets the windows of earlier tests' forms go, so that only the program's Close is found.
        ' The --sync search blocks until a visible window named exactly Close appears, then prints
        ' its id. The next line clicks 5,5 inside that window.
        Using aProgram = Run("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PublisherImageResampler.exe") & """"), aSearch = Run("xdotool", "search --sync --onlyvisible --name ^Close$")
            Run("xdotool", "mousemove --sync --window " & aSearch.StandardOutput.ReadLine() & " 5 5 click 1").WaitForExit()
            ' The program gets 30 seconds to end. Otherwise it is killed so the test run cannot
            ' hang, and the test fails.
            Dim aEnded As Boolean = aProgram.WaitForExit(30000)
            If Not aEnded Then aProgram.Kill()
            Assert.True(aEnded)
            Assert.Equal(0, aProgram.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub FormOpensWithItsIcon()
        Using aForm = ShownForm()
            Application.DoEvents()
            Assert.True(aForm.Visible)
            Assert.Equal("Publisher Image Resampler", aForm.Text)
            Assert.Equal(16, aForm.Icon.Width)
        End Using
    End Sub

    <Fact>
    Public Sub BrowsePutsTheChosenPublicationIntoFile()
        Dim aFile As String = Path.Combine(NewFolder(), "chosen.pub")
        System.IO.File.WriteAllText(aFile, "page")
        Using aForm = ShownForm()
            ' A Cancel answer must leave the field empty. A later Open answer must fill in the
            ' typed path.
            Answer("Cancel")
            aForm.cmdBrowse.PerformClick()
            Assert.Equal("", aForm.txtFileName.Text)
            Answer("Open", aFile)
            aForm.cmdBrowse.PerformClick()
            Assert.Equal(aFile, aForm.txtFileName.Text)
        End Using
    End Sub

    <Fact>
    Public Sub BrowsePutsTheChosenFolderIntoTheFolderField()
        Dim aFolder As String = NewFolder()
        Using aForm = ShownForm()
            ' Presetting SelectedPath makes an OK answer return this folder.
            aForm.fbdBrowse.SelectedPath = aFolder
            Answer("Cancel")
            aForm.cmdBrowseForFolder.PerformClick()
            Assert.Equal("", aForm.txtFolder.Text)
            Answer("OK")
            aForm.cmdBrowseForFolder.PerformClick()
            Assert.Equal(aFolder, aForm.txtFolder.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ProcessResamplesEveryPictureAndSavesThePublication()
        ' The count taken before the pass lets the later equality show that every Publisher
        ' instance the pass started was quit.
        Dim aRunning As Integer = Publisher.Application.Running
        Dim aFolder As String = NewFolder()
        Dim aTarget As String = Directory.CreateDirectory(Path.Combine(aFolder, "out")).FullName
        Using aPicture As New Drawing.Bitmap(10, 10)
            aPicture.Save(Path.Combine(aFolder, "a.png"))
        End Using
        ' The text frame's kind is no PbShapeType member, so its Type stays 0 and it must be left
        ' alone. The three pictures, one of them linked, are expected back as 1.png to 3.png in
        ' page order.
        System.IO.File.WriteAllLines(Path.Combine(aFolder, "in.pub"), {"page", "pbPicture 36 72 144 72 a.png", "pbTextFrame 10 10 100 20", "page", "pbLinkedPicture 0 0 72 144 a.png", "pbPicture 100 200 36 36 a.png"})
        Using aForm = ShownForm()
            aForm.txtFileName.Text = Path.Combine(aFolder, "in.pub")
            aForm.txtFolder.Text = aTarget
            aForm.rb300.Checked = True
            Answer("Save", Path.Combine(aFolder, "out.pub"))
            aForm.cmdOK.PerformClick()
            Assert.Equal("Resampling complete!", aForm.lblOverall.Text)
        End Using
        Assert.Equal(aRunning, Publisher.Application.Running)  ' Every Publisher started for the pass is quit.
        ' A picture W points wide is rendered at 300dpi into W * 300 / 72 pixels.
        Dim aSizes = {New Drawing.Size(600, 300), New Drawing.Size(300, 600), New Drawing.Size(150, 150)}
        ' For example, the first picture is 144 by 72 points, which gives 144 * 300 / 72 = 600 by
        ' 72 * 300 / 72 = 300 pixels.
        For i = 1 To 3
            Using aImage = Drawing.Image.FromFile(Path.Combine(aTarget, i & ".png"))
                Assert.Equal(aSizes(i - 1), aImage.Size)
            End Using
        Next
        Dim aSaved = New Publisher.Application().Open(Path.Combine(aFolder, "out.pub"), False, False, Publisher.PbSaveOptions.pbDoNotSaveChanges)
        Assert.Equal({2, 2}, {aSaved.Pages.Item(1).Shapes.Count, aSaved.Pages.Item(2).Shapes.Count})   ' The old pictures are gone.
        ' The text frame stays first on page 1, so the replacement picture is its second shape.
        Dim aShapes = {aSaved.Pages.Item(1).Shapes.Item(2), aSaved.Pages.Item(2).Shapes.Item(1), aSaved.Pages.Item(2).Shapes.Item(2)}
        ' Backslashes become slashes so that GetFileName takes the last name whichever separator
        ' the saved path uses.
        Assert.Equal({"1.png 36 72 144 72", "2.png 0 0 72 144", "3.png 100 200 36 36"}, aShapes.Select(Function(s) String.Join(" ", Path.GetFileName(s.File.Replace("\", "/")), s.Left, s.Top, s.Width, s.Height)).ToArray())
    End Sub

    <Fact>
    Public Sub ProcessStopsBeforeOpeningAnythingWhenAFieldOrTheFolderIsWrong()
        Dim aRunning As Integer = Publisher.Application.Running
        Dim aFolder As String = NewFolder()
        Dim aMissing As String = Path.Combine(aFolder, "missing.pub")   ' Opening it would throw.
        Using aForm = ShownForm()
            aForm.txtFileName.Text = aMissing
            aForm.cmdOK.PerformClick()          ' No folder.
            aForm.txtFolder.Text = aFolder
            aForm.cmdOK.PerformClick()          ' No dpi chosen.
            aForm.rb96.Checked = True
            aForm.txtFileName.Text = ""
            aForm.cmdOK.PerformClick()          ' No file.
            aForm.txtFileName.Text = aMissing
            aForm.txtFolder.Text = Path.Combine(aFolder, "missing")
            aForm.cmdOK.PerformClick()          ' A folder that doesn't exist.
            System.IO.File.WriteAllText(Path.Combine(aFolder, "kept.txt"), "")
            aForm.txtFolder.Text = aFolder
            Answer("Cancel")
            aForm.cmdOK.PerformClick()          ' A folder that holds files, and Cancel to the question.
            ' Cancelling the question must leave the form enabled.
            Assert.True(aForm.Enabled)
        End Using
        Assert.Equal(aRunning, Publisher.Application.Running)
        ' Only kept.txt remaining shows that no check deleted or wrote anything in the folder.
        Assert.Equal({Path.Combine(aFolder, "kept.txt")}, Directory.GetFiles(aFolder))
    End Sub

    <Fact>
    Public Sub GetVResMapsTheThreeChoicesAndAnyOtherValueToMinusOne()
        Using aForm As New frmProcessor
            ' Choices 1 to 3 give 96, 150 and 300, and 4 stands for any other value, which gives
            ' -1.
            Assert.Equal({96, 150, 300, -1}, {1, 2, 3, 4}.Select(Function(r) aForm.GetVRes(r)).ToArray())
        End Using
    End Sub

End Class
