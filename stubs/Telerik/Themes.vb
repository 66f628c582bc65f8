' Stand-in for the Telerik UI for WinForms theme components (Telerik.WinControls.Themes.TelerikMetro
' and TelerikMetroBlue assemblies). Plain WinForms draws its own look, so they carry no styling.
Namespace Global.Telerik.WinControls.Themes

    Public Class TelerikMetroTheme
        Inherits Component
    End Class

    Public Class TelerikMetroBlueTheme
        Inherits Component
    End Class

End Namespace
