Partial Public NotInheritable Class FrmSP

    ''' <summary>
    ''' The Version label's designer text is the format string, so major 1 and minor 2 show "Version
    ''' 1.02".
    ''' </summary>
    Private Sub FrmSP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set the application title.
        If My.Application.Info.Title <> "" Then
            ' The loading note is added only when a title is set.
            Me.ApplicationTitle.Text = My.Application.Info.Title & vbCrLf & "加载中。。"
        Else
            ' Otherwise the assembly name is shown.
            Me.ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        ' Format the version information using the text set into the Version control at design time as the
        '  formatting string.  This allows for effective localization if desired.
        Me.Version.Text = System.String.Format(Me.Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)

        ' Copyright info is available by calling My.Application.Info.Copyright.
        Me.Copyright.Text = My.Application.Info.Copyright

    End Sub

End Class
