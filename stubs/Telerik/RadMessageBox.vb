' Stand-in for Telerik UI for WinForms' RadMessageBox and RadMessageIcon (Telerik.WinControls): a
' small modal form with the message and the buttons asked for.
Namespace Global.Telerik.WinControls

    Public Enum RadMessageIcon
        None
        Info
        Question
        Exclamation
        [Error]
    End Enum

    Public NotInheritable Class RadMessageBox

        Public Shared Property ThemeName As String

        Public Shared Sub SetThemeName(themeName As String)
            RadMessageBox.ThemeName = themeName
        End Sub

        ''' <summary>
        ''' The icon is ignored and ThemeName is never applied; Telerik's RadMessageBox shows the
        ''' chosen icon and theme.
        ''' </summary>
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As RadMessageIcon) As DialogResult
            Using box As New RadMessageBoxForm(text, caption, buttons)
                Return box.ShowDialog()
            End Using
        End Function

    End Class

    Public Class RadMessageBoxForm
        Inherits UI.RadForm

        Public Sub New(text As String, caption As String, buttons As MessageBoxButtons)
            Dim sets As DialogResult()() = {
                New DialogResult() {DialogResult.OK}, New DialogResult() {DialogResult.OK, DialogResult.Cancel},
                New DialogResult() {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore},
                New DialogResult() {DialogResult.Yes, DialogResult.No, DialogResult.Cancel},
                New DialogResult() {DialogResult.Yes, DialogResult.No}, New DialogResult() {DialogResult.Retry, DialogResult.Cancel}}
            Me.Text = caption
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(380, 130)
            Controls.Add(New Label With {.Name = "lblMessage", .Text = text, .Location = New Point(12, 12), .Size = New Size(356, 76)})
            Dim x As Integer = 380
            For Each result As DialogResult In sets(buttons).Reverse()
                x -= 87
                Controls.Add(New Button With {.Text = result.ToString(), .DialogResult = result, .Location = New Point(x, 94), .Size = New Size(75, 25)})
            Next
        End Sub

    End Class

End Namespace
