<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests

    ''' <summary>
    ''' Answers the next modal dialog from a timer: types the file name, if one is given, into the
    ''' dialog's empty file name box, then clicks the button that has the given text.
    ''' </summary>
    Private Shared Sub Answer(ByVal pButton As String, Optional ByVal pFileName As String = Nothing)
        Dim aTimer As New Timer With {.Interval = 200}
        AddHandler aTimer.Tick, Sub()
                                    Dim aDialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f IsNot frmProcessor)
                                    If aDialog Is Nothing Then Exit Sub
                                    aTimer.Dispose()
                                    Dim aControls = aDialog.Controls.Cast(Of Control)()
                                    If pFileName IsNot Nothing Then aControls.First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.Text = "").Text = pFileName
                                    CType(aControls.First(Function(c) TypeOf c Is Button AndAlso c.Text = pButton), Button).PerformClick()
                                End Sub
        aTimer.Start()
    End Sub

    Private Shared Function NewFolder() As String
        NewFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(NewFolder)
    End Function

    Private Shared Function ShownForm() As frmProcessor
        ShownForm = New frmProcessor
        ShownForm.Show()
    End Function

    Private Shared Function Run(ByVal pFile As String, ByVal pArguments As String) As Process
        Return Process.Start(New ProcessStartInfo(pFile, pArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    <Fact>
    Public Sub TheProgramStartsAndCloseEndsIt()
        Application.DoEvents()  ' Lets the windows of earlier tests' forms go, so that only the program's Close is found.
        Using aProgram = Run("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PublisherImageResampler.exe") & """"), aSearch = Run("xdotool", "search --sync --onlyvisible --name ^Close$")
            Run("xdotool", "mousemove --sync --window " & aSearch.StandardOutput.ReadLine() & " 5 5 click 1").WaitForExit()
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
            aForm.fbdBrowse.SelectedPath = aFolder
            Answer("Cancel")
            aForm.cmdBrowseForFolder.PerformClick()
            Assert.Equal("", aForm.txtFolder.Text)
            Answer("OK")
            aForm.cmdBrowseForFolder.PerformClick()
            Assert.Equal(aFolder, aForm.txtFolder.Text)
        End Using
    End Sub

End Class
