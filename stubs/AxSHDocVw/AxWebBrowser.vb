' Plain stand-in for Internet Explorer's WebBrowser ActiveX control (AxSHDocVw.AxWebBrowser), which
' needs COM and Windows. It holds only what frmMain uses. Navigate keeps the address and shows the
' text of the file there, read-only; it renders no HTML.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms

Public Class AxWebBrowser
    Inherits Control
    Implements ISupportInitialize

    Private ReadOnly page As New TextBox
    Private address As String

    Public Sub New()
        page.Multiline = True
        page.ReadOnly = True
        page.ScrollBars = ScrollBars.Both
        page.Dock = DockStyle.Fill
        Controls.Add(page)
    End Sub

    Public Property ContainingControl As ContainerControl

    Public Property OcxState As AxHost.State

    ''' <summary>The address last given to Navigate.</summary>
    Public ReadOnly Property LocationURL As String
        Get
            Return address
        End Get
    End Property

    Public Sub Navigate(ByVal URL As String)
        address = URL
        page.Text = File.ReadAllText(URL)
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
End Class
