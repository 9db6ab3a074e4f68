Imports System.Collections.ObjectModel
Imports System.IO
Imports Microsoft.VisualBasic.ApplicationServices

Public Class StartupTests
    Implements IDisposable

    ''' <summary>
    ''' No update stays found for the tests that follow, whose forms would offer it on closing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        MeltaBex.My.GlobalVariables.UpdatePath = String.Empty
    End Sub

    ''' <summary>
    ''' Raises the program's Startup event as the application framework does at start.
    ''' </summary>
    Private Shared Sub RunStartup(AutoUpdate As Boolean, UpdateSource As String)
        ' Both globals are cleared before each run, so a path or date left by an earlier run can't
        ' pass for a result of this one.
        MeltaBex.My.GlobalVariables.UpdatePath = String.Empty
        MeltaBex.My.GlobalVariables.UpdateDate = Nothing
        MeltaBex.My.Settings.AutoUpdate = AutoUpdate
        MeltaBex.My.Settings.UpdateSource = UpdateSource
        ' OnStartup is called on a fresh MyApplication with an empty argument list, so only the
        ' two settings set above steer the update check.
        CallMethod(New MeltaBex.My.MyApplication(), "OnStartup", New StartupEventArgs(New ReadOnlyCollection(Of String)({})))
    End Sub

    ''' <summary>
    ''' A temporary file stands in for the installer, and only its last write time matters to the
    ''' check.
    ''' </summary>
    Private Shared Function InstallerDated(WriteTime As Date) As String
        Dim Installer = Path.GetTempFileName()
        File.SetLastWriteTime(Installer, WriteTime)
        Return Installer
    End Function

    <Fact>
    Sub NewerInstallerIsOfferedAsUpdate()
        ' A write time one day ahead counts as newer, so the path and that exact write time are
        ' recorded.
        Dim Installer = InstallerDated(Date.Now.AddDays(1))
        RunStartup(True, Installer)
        Assert.Equal(Installer, MeltaBex.My.GlobalVariables.UpdatePath)
        Assert.Equal(File.GetLastWriteTime(Installer), MeltaBex.My.GlobalVariables.UpdateDate)
    End Sub

    <Fact>
    Sub NoUpdateWhenOffOlderOrMissing()
        ' The three runs cover AutoUpdate off, an installer dated far in the past and a path with
        ' no file, and each leaves the path empty.
        RunStartup(False, InstallerDated(Date.Now.AddDays(1)))
        Assert.Equal(String.Empty, MeltaBex.My.GlobalVariables.UpdatePath)
        RunStartup(True, InstallerDated(New Date(2000, 1, 1)))
        Assert.Equal(String.Empty, MeltaBex.My.GlobalVariables.UpdatePath)
        RunStartup(True, Path.Combine(Path.GetTempPath(), "no such installer.sh"))
        Assert.Equal(String.Empty, MeltaBex.My.GlobalVariables.UpdatePath)
        Assert.Equal(Nothing, MeltaBex.My.GlobalVariables.UpdateDate)
    End Sub

End Class
