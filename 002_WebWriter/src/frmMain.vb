' Runs a single-window HTML editor: the text box holds the page source and a second tab shows a
' rendered preview of it. The fields currentfile and usc are shared by every handler: currentfile
' names the file on disk (empty for a new page) and usc is set on every edit and cleared after
' each load, save or reset. Open, New and Close check usc first and offer to save. Preview writes
' the editor text to a predat.ww file and points the browser at that file or at the saved file.
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Security
Imports System.drawing
Imports System.Web
Imports System.ComponentModel
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Last name picked in a file dialog; it pre-fills the Save As dialog and is copied into
    ''' currentfile.
    ''' </summary>
    Private FileName As String
    Dim sr As System.IO.StreamReader
    ''' <summary>
    ''' Path used by Save, the status bar and preview; the empty string means the page has never
    ''' been saved or opened.
    ''' </summary>
    Dim currentfile As String
    ''' <summary>
    ''' Becomes True from rtbMain_TextChanged; code that replaces the editor text must reset it
    ''' afterwards, because setting rtbMain.Text fires TextChanged.
    ''' </summary>
    Dim usc As Boolean
    ''' <summary>
    ''' Starting page for a new document, an empty HTML skeleton with CRLF line breaks.
    ''' </summary>
    Dim newFileSource As String = "<HTML>" & vbCrLf & _
                                    "<HEAD>" & vbCrLf & _
                                    "<TITLE>My Webpage</TITLE>" & vbCrLf & _
                                    "</HEAD>" & vbCrLf & _
                                    "<BODY>" & vbCrLf & _
                                    vbCrLf & _
                                    "</BODY>" & vbCrLf & _
                                    "</HTML>"
    ''' <summary>
    ''' A single About form is built with the main form and reused by every About click.
    ''' </summary>
    Private About As New frmAbout

    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMain)
    End Sub

    ''' <summary>
    ''' Removes the file name from the end of a full path. For "C:\site\index.htm" (17 characters),
    ''' Dir returns "index.htm" (9), so the result is Mid(path, 1, 8) = "C:\site\". If the file does
    ''' not exist, Dir returns an empty string and the whole path comes back unchanged.
    ''' </summary>
    Public Function getpath(ByVal FileName As String) As String
        getpath = Mid(FileName, 1, Len(FileName) - Len(Dir(FileName)))
    End Function

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Re-size Controls
        Me.tabctrlMain.Width = Me.Width - 8
        ' These offsets are repeated in frmMain_Resize, so any change must be made in both places.
        Me.tabctrlMain.Height = Me.Height - 68

        Me.rtbMain.Width = Me.Width - 16
        Me.rtbMain.Height = Me.Height - 94

        Me.brwPreview.Width = Me.Width - 16
        Me.brwPreview.Height = Me.Height - 94

        rtbMain.ScrollBars = RichTextBoxScrollBars.ForcedBoth
        rtbMain.AcceptsTab = True

        'Set Defualt File
        rtbMain.Text = newFileSource

        'Set Form invalidation to false
        StatusBar.Text = "UnSaved - New File"
        ' Must come after the Text assignment above, whose TextChanged event has just set usc to
        ' True.
        usc = False

    End Sub

    ''' <summary>
    ''' Offers to save, then deletes the predat.ww preview file beside the current file. Failures of
    ''' the delete are ignored, including when no preview was ever written.
    ''' </summary>
    Private Sub frmMain_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If usc = True Then
            If MsgBox("Save recent changes?", MsgBoxStyle.YesNo, "Save Changes?") = MsgBoxResult.Yes Then
                If currentfile = "" Then
                    mnuSaveAs_Click(sender, e)
                Else
                    Me.saveFile(currentfile)
                End If
            End If
        End If

        Try
            If Not currentfile = "" Then
                Kill(Me.getpath(currentfile) & "predat.ww")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'Re-size Controls
        Me.tabctrlMain.Width = Me.Width - 8
        Me.tabctrlMain.Height = Me.Height - 68

        Me.rtbMain.Width = Me.Width - 16
        Me.rtbMain.Height = Me.Height - 94

        Me.brwPreview.Width = Me.Width - 16
        Me.brwPreview.Height = Me.Height - 94
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click

        ' Cancel matches no Case, so the open is abandoned. Yes and No both fall through to the
        ' same open dialog.
        If usc = True Then
            Select Case MsgBox("Save recent changes?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case MsgBoxResult.Yes
                    ' Yes always goes through the Save As dialog here, even if currentfile is
                    ' already set. Cancelling that dialog still leads on to the open dialog, and
                    ' the edits are lost.
                    With SaveFileDialog
                        .FileName = FileName
                        currentfile = FileName
                        .Filter = "Web Files (*.htm,*.html,*.php,*.asp)|*.*htm*;*.php*;*.asp*|All Files|*.*"
                        If .ShowDialog = DialogResult.OK Then
                            FileName = .FileName
                            Me.saveFile(FileName)
                        End If
                    End With

                    Try
                        With OpenFileDialog
                            .Filter = "Web Files (*.htm,*.html,*.php,*.asp)|*.*htm*;*.php*;*.asp*|All Files|*.*"
                            If .ShowDialog = DialogResult.OK Then
                                FileName = .FileName
                                currentfile = FileName
                                ' The reader is stored in the shared field so the Finally block
                                ' can close it.
                                sr = New StreamReader(OpenFileDialog.OpenFile)

                                ' Loading the text sets usc through TextChanged, so it is cleared
                                ' on the next line.
                                rtbMain.Text = sr.ReadToEnd()
                                usc = False
                                StatusBar.Text = "Saved - " & currentfile
                            End If
                        End With
                    Catch Ex As Exception
                        MessageBox.Show(Ex.Message)
                    Finally
                        If Not sr Is Nothing Then
                            sr.Close()
                        End If
                    End Try

                ' Discards the edits and opens a new file without saving.
                Case MsgBoxResult.No
                    Try
                        With OpenFileDialog
                            .Filter = "Web Files (*.htm,*.html,*.php,*.asp)|*.*htm*;*.php*;*.asp*|All Files|*.*"
                            If .ShowDialog = DialogResult.OK Then
                                FileName = .FileName
                                currentfile = FileName
                                sr = New StreamReader(OpenFileDialog.OpenFile)

                                rtbMain.Text = sr.ReadToEnd()
                                usc = False
                                StatusBar.Text = "Saved - " & currentfile
                            End If
                        End With
                    Catch Ex As Exception
                        MessageBox.Show(Ex.Message)
                    Finally
                        If Not sr Is Nothing Then
                            sr.Close()
                        End If
                    End Try

            End Select
        Else
            ' No unsaved edits, so the open dialog is shown directly.
            Try
                With OpenFileDialog
                    .Filter = "Web Files (*.htm,*.html,*.php,*.asp)|*.*htm*;*.php*;*.asp*|All Files|*.*"
                    If .ShowDialog = DialogResult.OK Then
                        FileName = .FileName
                        currentfile = FileName
                        sr = New StreamReader(OpenFileDialog.OpenFile)

                        rtbMain.Text = sr.ReadToEnd()
                        usc = False
                        StatusBar.Text = "Saved - " & currentfile
                    End If
                End With
            Catch Ex As Exception
                MessageBox.Show(Ex.Message)
            Finally
                If Not sr Is Nothing Then
                    sr.Close()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' currentfile is synced with FileName before the dialog opens and again after it returns OK,
    ''' then the text is written to the chosen path.
    ''' </summary>
    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        With SaveFileDialog
            .FileName = FileName
            currentfile = FileName
            .Filter = "Web Files (*.htm,*.html,*.php,*.asp)|*.*htm*;*.php*;*.asp*|All Files|*.*"
            If .ShowDialog = DialogResult.OK Then
                FileName = .FileName
                currentfile = FileName
                Me.saveFile(FileName)
            End If
        End With
    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        ' For a page that was never saved, currentfile is empty, so saveFile writes nothing and
        ' the page stays marked unsaved.
        saveFile(currentfile)
    End Sub

    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        newFile()
    End Sub

    ''' <summary>
    ''' Overwrites the named file with the editor text, clears usc and updates the status bar.
    ''' Errors are shown in a message box, and the writer is closed in every case.
    ''' </summary>
    Public Function saveFile(ByVal FileName As String)
        Dim sw As StreamWriter
        Try
            If Not FileName = "" Then
                sw = New StreamWriter(FileName)
                sw.Write(rtbMain.Text)
                usc = False
                StatusBar.Text = "Saved - " & currentfile
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message)
        Finally
            If Not sw Is Nothing Then
                sw.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same write as saveFile, but it leaves usc and the status bar alone, so writing a preview
    ''' does not count as a save.
    ''' </summary>
    Public Function saveForPreview(ByVal FileName As String)
        Dim sw As StreamWriter
        Try
            If Not FileName = "" Then
                sw = New StreamWriter(FileName)
                sw.Write(rtbMain.Text)
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message)
        Finally
            If Not sw Is Nothing Then
                sw.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Resets the editor to newFileSource and clears currentfile. With unsaved edits the user is
    ''' asked first, and Cancel leaves everything as it is.
    ''' </summary>
    Public Function newFile()
        If usc = True Then
            Select Case MsgBox("Save recent changes?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case MsgBoxResult.No
                    rtbMain.Text = newFileSource
                    usc = False
                    currentfile = ""
                    StatusBar.Text = "UnSaved - New File"
                Case MsgBoxResult.Yes
                    ' Yes only saves and resets when the page already has a path; for a new page
                    ' nothing changes.
                    If Not currentfile = "" Then
                        saveFile(currentfile)
                        rtbMain.Text = newFileSource
                        usc = False
                        currentfile = ""
                        StatusBar.Text = "UnSaved - New File"
                    End If
            End Select
        Else
            ' Text is set before usc is cleared, for the same TextChanged reason as in Load.
            rtbMain.Text = newFileSource
            usc = False
            StatusBar.Text = "UnSaved - New File"
            currentfile = ""
        End If
    End Function

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        About.Show()
    End Sub

    ''' <summary>
    ''' Runs on every edit and also on each programmatic Text change, so callers reset usc after
    ''' they load text.
    ''' </summary>
    Private Sub rtbMain_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbMain.TextChanged
        usc = True
        If currentfile = "" Then
            StatusBar.Text = "UnSaved - New File"
        Else
            StatusBar.Text = "UnSaved - " & currentfile
        End If
    End Sub

    ''' <summary>
    ''' Chooses what the preview tab shows. A new page is written to predat.ww in the application
    ''' folder. A saved file with no edits is shown directly. An edited saved file is written to
    ''' predat.ww in that file's folder, found through getpath.
    ''' </summary>
    Private Sub tabctrlMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabctrlMain.Click
        If currentfile = "" Then
            Me.saveForPreview(AppDomain.CurrentDomain.BaseDirectory & "predat.ww")
            brwPreview.Navigate(AppDomain.CurrentDomain.BaseDirectory & "predat.ww")
        ElseIf usc = False Then
            ' usc is False, so the file on disk already matches the editor and no temporary copy
            ' is needed.
            brwPreview.Navigate(currentfile)
        Else
            Me.saveForPreview(Me.getpath(currentfile) & "predat.ww")
            brwPreview.Navigate(Me.getpath(currentfile) & "predat.ww")
        End If
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        ' Clipboard and undo items act on rtbMain's own selection and undo buffer.
        rtbMain.Copy()
    End Sub

    Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click
        rtbMain.Cut()
    End Sub

    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        rtbMain.Paste()
    End Sub

    Private Sub mnuUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUndo.Click
        rtbMain.Undo()
    End Sub

    ''' <summary>
    ''' Opens the site in whatever program the system uses for web addresses.
    ''' </summary>
    Private Sub mnuWebsite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWebsite.Click
        System.Diagnostics.Process.Start("http://www.vendor.example/")
    End Sub

End Class
