Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Drives frmMain as the program builds it. Where a job goes through a modal dialog, the test sets
''' what the dialog would have set (the current file's name) and runs the code after it.
''' </summary>
Public Class FrmMainTests
    ''' <summary>
    ''' Each test object gets its own folder under the temp directory. It is named with a new GUID
    ''' in "N" form (32 hex digits, no dashes), so the pages and preview copies of one test never
    ''' meet those of another.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "WebWriterTests-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit builds a new instance for every fact, so this constructor runs before each test, and
    ''' the folder exists before any save writes into it.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>
    ''' Private fields are looked up by name through reflection. A name that does not match gives
    ''' Nothing, so the SetValue or GetValue called on the result then throws.
    ''' </summary>
    Private Shared Function Field(ByVal form As frmMain, ByVal name As String) As FieldInfo
        Return GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>
    ''' The form is shown before currentfile is set, so its own loading runs first and the test's
    ''' name then replaces whatever loading left there.
    ''' </summary>
    Private Shared Function Open(Optional ByVal currentfile As String = "") As frmMain
        Dim form As New frmMain
        form.Show()
        Field(form, "currentfile").SetValue(form, currentfile)
        Return form
    End Function

    ' Leaves nothing unsaved first, so closing asks nothing.
    Private Shared Sub Shut(ByVal form As frmMain)
        Field(form, "usc").SetValue(form, False)
        form.Close()
    End Sub

    ' Mono's TabControl raises Click when a tab is clicked.
    Private Shared Sub ClickTab(ByVal form As frmMain)
        ' OnClick is protected on Control, so it is reached through reflection and invoked on the
        ' tab control itself. This raises Click as a user's click would, with no mouse event
        ' needed.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.tabctrlMain, New Object() {EventArgs.Empty})
    End Sub

    ' Runs the step and clicks, in order, the named buttons of the modal dialogs that it opens.
    Private Shared Sub Answering(ByVal stepToRun As Action, ByVal ParamArray buttons As String())
        ' index counts the buttons already clicked. Each name is used once and in the order given,
        ' and the tick handler shares index through its closure.
        Dim index = 0
        ' A Windows Forms timer ticks on the UI thread. It keeps ticking while stepToRun sits
        ' inside a modal dialog's message loop, which lets the handler find and click that dialog.
        ' Using stops and disposes the timer once the step returns.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each dialog As Form In Application.OpenForms
                                           For Each button In dialog.Controls.OfType(Of Button)()
                                               ' Forms that are not modal, such as the main form,
                                               ' are passed over. Returning after a click means
                                               ' each tick presses at most one button, and dialogs
                                               ' opened after every name is used are left alone.
                                               If dialog.Modal AndAlso index < buttons.Length AndAlso button.Text = buttons(index) Then
                                                   index += 1
                                                   button.PerformClick()
                                                   Return
                                               End If
                                           Next
                                       Next
                                   End Sub
            timer.Start()
            ' The step runs synchronously, so Answering returns only after the step and all
            ' dialogs it opened have finished.
            stepToRun()
        End Using
    End Sub

    <Fact>
    Public Sub StartsWithTemplateUnsaved()
        Dim form = Open()
        Assert.StartsWith("<HTML>", form.rtbMain.Text)
        Assert.Contains("<TITLE>My Webpage</TITLE>", form.rtbMain.Text)
        Assert.Equal("UnSaved - New File", form.StatusBar.Text)
        Shut(form)
    End Sub

    <Fact>
    Public Sub EditingMarksCurrentFileUnsaved()
        Dim page = Path.Combine(Folder, "page.htm")
        Dim form = Open(page)
        ' The test expects any edit to mark the page unsaved while keeping the current file name
        ' in the status bar.
        form.rtbMain.AppendText("<P>")
        Assert.Equal("UnSaved - " & page, form.StatusBar.Text)
        Shut(form)
    End Sub

    <Fact>
    Public Sub SaveWritesCurrentFile()
        Dim page = Path.Combine(Folder, "page.htm")
        Dim form = Open(page)
        form.rtbMain.AppendText("<P>Hello</P>")
        ' With currentfile already set, the test expects Save to write straight to that file
        ' without any dialog.
        form.mnuSave.PerformClick()
        Assert.Equal(form.rtbMain.Text, File.ReadAllText(page))
        Assert.Equal("Saved - " & page, form.StatusBar.Text)
        Shut(form)
    End Sub

    <Fact>
    Public Sub NewWithNothingUnsavedForgetsFile()
        Dim page = Path.Combine(Folder, "page.htm")
        Dim form = Open(page)
        form.rtbMain.Text = "<P>Old</P>"
        form.mnuSave.PerformClick()
        ' The page was just saved, so New has nothing to ask about and needs no answered dialog.
        form.mnuNew.PerformClick()
        Assert.Contains("<TITLE>My Webpage</TITLE>", form.rtbMain.Text)
        Assert.Equal("UnSaved - New File", form.StatusBar.Text)
        Assert.Equal("", Field(form, "currentfile").GetValue(form))
        Shut(form)
    End Sub

    <Fact>
    Public Sub NewDiscardingEditsForgetsFile()
        Dim page = Path.Combine(Folder, "page.htm")
        Dim form = Open(page)
        form.rtbMain.AppendText("<P>Edited</P>")
        ' "No" answers the question about unsaved edits, discarding them.
        Answering(AddressOf form.mnuNew.PerformClick, "No")
        Assert.Contains("<TITLE>My Webpage</TITLE>", form.rtbMain.Text)
        Assert.Equal("UnSaved - New File", form.StatusBar.Text)
        form.mnuSave.PerformClick()
        ' page.htm was never written, so its absence shows that the save after New did not go to
        ' the forgotten name.
        Assert.False(File.Exists(page))
        Shut(form)
    End Sub

    <Fact>
    Public Sub PreviewShowsNewSavedAndEditedPages()
        Dim form = Open()
        ' While the page has no file, the preview copy is expected in the program's base
        ' directory. Later, after the page is saved and edited, the copy is expected beside the
        ' file instead.
        Dim copy = AppDomain.CurrentDomain.BaseDirectory & "predat.ww"
        ClickTab(form)
        Assert.Equal(form.rtbMain.Text, File.ReadAllText(copy))
        Assert.Equal(copy, form.brwPreview.LocationURL)

        Dim page = Path.Combine(Folder, "page.htm")
        Field(form, "currentfile").SetValue(form, page)
        form.mnuSave.PerformClick()
        ClickTab(form)
        ' Right after a save, the preview is expected to open the saved page itself rather than a
        ' copy.
        Assert.Equal(page, form.brwPreview.LocationURL)

        form.rtbMain.AppendText("<P>Edited</P>")
        ClickTab(form)
        copy = Path.Combine(Folder, "predat.ww")
        Assert.Equal(form.rtbMain.Text, File.ReadAllText(copy))
        Assert.Equal(copy, form.brwPreview.LocationURL)
        Shut(form)
    End Sub

    <Fact>
    Public Sub ClosingDeletesPreviewBesideFile()
        Dim page = Path.Combine(Folder, "page.htm")
        Dim form = Open(page)
        form.mnuSave.PerformClick()
        ' An empty predat.ww is placed beside the saved page, so closing has a copy to delete
        ' while the page itself must survive.
        File.WriteAllText(Path.Combine(Folder, "predat.ww"), "")
        form.Close()
        Assert.False(File.Exists(Path.Combine(Folder, "predat.ww")))
        Assert.True(File.Exists(page))
    End Sub

    <Fact>
    Public Sub ClosingNewPageSavesWhereAsked()
        Dim page = Path.Combine(Folder, "new.htm")
        Dim form = Open()
        ' The name that the save dialog offers.
        Field(form, "FileName").SetValue(form, page)
        form.rtbMain.AppendText("<P>New</P>")
        Dim text = form.rtbMain.Text
        ' Closing an edited new page first asks whether to save ("Yes"), then opens the save
        ' dialog ("Save"), and Answering clicks these in that order.
        Answering(AddressOf form.Close, "Yes", "Save")
        Assert.Equal(text, File.ReadAllText(page))
    End Sub

    <Fact>
    Public Sub AboutShowsAgainAfterClosing()
        Dim form = Open()
        ' The form's one frmAbout instance is read, so the test can check that this same window
        ' hides and shows again.
        Dim about As frmAbout = Field(form, "About").GetValue(form)
        form.mnuAbout.PerformClick()
        Assert.True(about.Visible)
        about.btnOK.PerformClick()
        Assert.False(about.Visible)
        form.mnuAbout.PerformClick()
        Assert.True(about.Visible)
        ' The About box hides instead of closing, so the test disposes it directly.
        about.Dispose()
        Shut(form)
    End Sub
End Class
