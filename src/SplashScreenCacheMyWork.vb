Partial Public NotInheritable Class SplashScreenCacheMyWork

    ''' <summary>
    ''' Fills the labels from assembly info at load. The Version label's designer text is the format
    ''' string and must keep {0} and {1}, so major 2 and minor 5 show as "Version 2.5".
    ''' </summary>
    Private Sub SplashScreenCacheMyWork_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the title of the application.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            'If the application title is missing, use the application name, without the extension.
            ApplicationTitle.Text = IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        ' Format the version information using the text set into the Version control at design time as the
        '  formatting string.  This allows for effective localization if desired.
        Version.Text = System.String.Format(System.Globalization.CultureInfo.InvariantCulture, Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)

        ' Copyright info
        Copyright.Text = My.Application.Info.Copyright

    End Sub

End Class
