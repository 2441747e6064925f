<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a fresh copy of the template Data.mdb, and frmMain started as the program
''' starts it, up to the licence check (the tests begin behind it).
''' </summary>
Friend Module TestEnv

    ''' <summary>Copies the template Data.mdb beside the program into a new folder and points Provider at it.</summary>
    Public Function NewDatabase() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(strFolder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data.mdb"), Path.Combine(strFolder, "Data.mdb"))
        Provider = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:database Password=" & DBPASSWORD & ";Data Source=" & strFolder & "\Data.mdb"
        Return strFolder
    End Function

    ''' <summary>The user's folder of the program (Documents\product), as frmMain_Load makes it.</summary>
    Public Function UserFolder() As String
        ' The program's product name: My.Application here would name the test assembly.
        Return strPath
    End Function

    ''' <summary>Removes the user's data and settings, so that the next start is a first start.</summary>
    Public Sub ResetHome()
        For Each strFolder As String In {UserFolder(), Path.GetDirectoryName(Settings.GetSettingPath())}
            If Directory.Exists(strFolder) Then Directory.Delete(strFolder, True)
        Next
        Settings.Instance = New Settings
        ' Under dotnet test the program's folder (Application.StartupPath) is the test host's, not this one: the
        ' template built beside the tests is put there, so that the first start finds it beside the exe.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data.mdb"), Path.Combine(Application.StartupPath, "Data.mdb"), True)
    End Sub

    ''' <summary>Shows frmMain: its Load runs as at a start; Shown, the licence check, is left out.</summary>
    Public Function OpenMainForm() As frmMain
        Dim frm As New MainFormBehindLicence
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Private Class MainFormBehindLicence
        Inherits frmMain

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
        End Sub
    End Class

End Module
