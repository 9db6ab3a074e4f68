Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Sets the program's culture, then, when auto-update is on, takes the installer named by
        ''' UpdateSource as an update if it is newer than the running program.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            CultureManager.AssignThreadCulture()
            If My.Settings.AutoUpdate AndAlso IO.File.Exists(My.Settings.UpdateSource) Then
                Dim SourceDate As Date = IO.File.GetLastWriteTime(My.Settings.UpdateSource)
                If SourceDate > IO.File.GetLastWriteTime(Reflection.Assembly.GetExecutingAssembly().Location) Then
                    My.GlobalVariables.UpdatePath = My.Settings.UpdateSource
                    My.GlobalVariables.UpdateDate = SourceDate
                End If
            End If
        End Sub

    End Class

End Namespace
