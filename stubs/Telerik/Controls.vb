' Stand-in for Telerik UI for WinForms (Telerik.WinControls.UI): RadForm, RadTextBox, RadLabel and
' RadButton with the members the VELVALOR launcher's forms set, over plain WinForms controls.
Imports System.Text.RegularExpressions

Namespace Global.Telerik.WinControls.UI

    Public Class RootRadElement
        ''' <summary>
        ''' Only stored here; in Telerik, setting it makes the form's window take the element's
        ''' shape.
        ''' </summary>
        Public Property ApplyShapeToControl As Boolean
    End Class

    Public Class RadForm
        Inherits Form
        Implements ISupportInitialize

        ''' <summary>
        ''' Only stored, as on each Rad control here; Telerik restyles the control with the named
        ''' theme.
        ''' </summary>
        Public Property ThemeName As String
        Public ReadOnly Property RootElement As New RootRadElement

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadTextBox
        Inherits TextBox
        Implements ISupportInitialize

        Public Property ThemeName As String
        Public Property AutoScroll As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadLabel
        Inherits Label
        Implements ISupportInitialize

        Public Property ThemeName As String

        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(value As ContentAlignment)
                TextAlign = value
            End Set
        End Property

        ' Telerik labels render "<html>...</html>" markup; plain labels show the text without tags.
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = Regex.Replace(If(value, ""), "<[^>]+>", "")
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadButton
        Inherits Button
        Implements ISupportInitialize

        Public Property ThemeName As String

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
