' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.Forms): forms, user controls and the upload
' dialog, on System.Windows.Forms.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Common.Resources
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    Public Class Form
        Inherits SWF.Form
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate

        ' The web framework's form size is the size of its content: the desktop window grows by its frame.
        Public Shadows Property Size As Drawing.Size
            Get
                Return ClientSize
            End Get
            Set(value As Drawing.Size)
                ClientSize = value
            End Set
        End Property

        ' The web framework's dialogs do not block: the form is shown and the call returns at once;
        ' the caller goes on (e.g. filling the form) and the dialog reports back through events.
        Public Shadows Function ShowDialog() As SWF.DialogResult
            If Not Visible Then
                StartPosition = SWF.FormStartPosition.CenterScreen
                Show()
            End If
            Return SWF.DialogResult.None
        End Function

        ' A form disposed while shown (e.g. at the end of a Using block around ShowDialog) stays open
        ' until the user closes it; closing disposes it.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            If Visible Then Return
            MyBase.Dispose()
        End Sub

        ' The web framework's main form is the browser page: the first form shown fills the screen.
        Private Shared paginaAberta As Boolean

        Protected Overrides Sub OnLoad(e As EventArgs)
            If Not paginaAberta Then
                paginaAberta = True
                Bounds = SWF.Screen.PrimaryScreen.WorkingArea
            End If
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnFormClosing(e As SWF.FormClosingEventArgs)
            Dim args As New FormClosingEventArgs(e.CloseReason, e.Cancel)
            MyBase.OnFormClosing(args)
            e.Cancel = args.Cancel
        End Sub

        Protected Overrides Sub OnFormClosed(e As SWF.FormClosedEventArgs)
            MyBase.OnFormClosed(New FormClosedEventArgs(e.CloseReason))
        End Sub

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class UserControl
        Inherits SWF.UserControl
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property CustomStyle As String = ""
        Public Property BorderWidth As BorderWidth

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    ' The web upload dialog: here the desktop file dialog; after a choice FileOk is raised and Files
    ' gives the chosen files (FileName is the local path).
    Public Class OpenFileDialog
        Inherits Component

        Public Event FileOk As CancelEventHandler
        Public Property Title As String = ""
        ' Upload limit and skin of the web dialog: a local file is read in place.
        Public Property MaxFileSize As Integer
        Public Property Theme As String = ""
        Public ReadOnly Property Files As HttpPostedFileHandle() = {}

        Public Function ShowDialog() As SWF.DialogResult
            Using dialog As New SWF.OpenFileDialog With {.Title = Title}
                Dim result = dialog.ShowDialog()
                If result = SWF.DialogResult.OK Then
                    _Files = dialog.FileNames.Select(Function(f) New HttpPostedFileHandle(f)).ToArray()
                    RaiseEvent FileOk(Me, New CancelEventArgs())
                End If
                Return result
            End Using
        End Function
    End Class

End Namespace

Namespace Gizmox.WebGUI.Common.Resources

    ' A file sent by the browser: here the local file itself.
    Public Class HttpPostedFileHandle
        Public ReadOnly Property FileName As String
        Public ReadOnly Property PostedFileName As String

        Public Sub New(path As String)
            FileName = path
            PostedFileName = IO.Path.GetFileName(path)
        End Sub
    End Class

End Namespace
