Imports System.Reflection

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

    ''' <summary>
    ''' An open connection of the program's OleDb classes. The tests also see System.Data's classes of the same
    ''' names, so these are reached through the program's assembly and called late-bound.
    ''' </summary>
    Public Function OpenConnection() As Object
        Dim Cn As Object = GetType(MainModule).Assembly.CreateInstance("System.Data.OleDb.OleDbConnection")
        Cn.ConnectionString = Provider
        Cn.Open()
        Return Cn
    End Function

    ''' <summary>Runs strSQL on Cn with values bound to its ? marks, as the program's INSERTs do.</summary>
    Public Sub Execute(ByVal Cn As Object, ByVal strSQL As String, ByVal ParamArray values() As Object)
        Dim Cmd As Object = Cn.CreateCommand
        Cmd.CommandText = strSQL
        For Each v As Object In values
            Cmd.Parameters.AddWithValue("?", v)
        Next
        Cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>The rows of strSQL, each as its values joined by "|".</summary>
    Public Function Rows(ByVal strSQL As String) As String()
        Return GetTableFromSQL(strSQL).Rows.Cast(Of DataRow).Select(Function(dr) String.Join("|", dr.ItemArray)).ToArray
    End Function

    ''' <summary>The number that strSQL (a SELECT COUNT) gives.</summary>
    Public Function Count(ByVal strSQL As String) As Integer
        Return CInt(GetValuefromSQL(strSQL))
    End Function

    ''' <summary>
    ''' strText typed into a cell of dgv as the user does: the grid focused, the cell made current, its edit begun,
    ''' its text replaced and the cell marked changed.
    ''' </summary>
    Public Sub TypeInto(ByVal dgv As DataGridView, ByVal intRow As Integer, ByVal strColumn As String, ByVal strText As String)
        dgv.Focus()
        dgv.CurrentCell = dgv.Rows(intRow).Cells(strColumn)
        dgv.BeginEdit(True)
        dgv.EditingControl.Text = strText
        dgv.NotifyCurrentCellDirty(True)
    End Sub

    ''' <summary>The window message intMsg handed to ctl's WndProc, as the system hands it one.</summary>
    Public Sub SendMessage(ByVal ctl As Control, ByVal intMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr)
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {Message.Create(ctl.Handle, intMsg, wParam, lParam)})
    End Sub

    ''' <summary>A key pressed on ctl: its key-down and key-up messages, as the keyboard sends them.</summary>
    Public Sub PressKey(ByVal ctl As Control, ByVal key As Keys)
        For Each intMessage As Integer In {&H100, &H101}
            SendMessage(ctl, intMessage, New IntPtr(key), IntPtr.Zero)
        Next
    End Sub

    ''' <summary>The user's folder of the program (Documents\product), as frmMain_Load makes it.</summary>
    Public Function UserFolder() As String
        ' The program's product name: My.Application here would name the test assembly.
        Return strPath
    End Function

    ''' <summary>Removes the user's data and settings, so that the next start is a first start.</summary>
    Public Sub ResetHome()
        ' The settings folder as the program names it (Application.CompanyName here would name the test assembly's).
        For Each strFolder As String In {UserFolder(), Path.GetDirectoryName(Settings.GetSettingPath)}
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

''' <summary>
''' Answers the modal windows that the program opens while a test drives it (they block the test's thread): each
''' message box is noted as "caption: text" and answered with the button Reply (OK unless set), the file dialog
''' gets FileName typed and Open when FileName is set (print dialogs are DialogForms too), any other dialog is handed to OnDialog once. Windows has the captions of them all, in turn.
''' </summary>
Friend Class ModalAnswers
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Windows As New List(Of String)
    Public Reply As String = "OK"
    Public FileName As String
    Public OnDialog As Action(Of Form)

    Private ReadOnly Answered As New List(Of Form)
    Private WithEvents tmrAnswer As New Timer With {.Interval = 50}

    Public Sub New()
        tmrAnswer.Start()
    End Sub

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not frm.Modal OrElse Not frm.Visible OrElse Answered.Contains(frm) Then Continue For
            Answered.Add(frm)
            Windows.Add(frm.Text)
            ' Mono's message box and file dialog (MessageBoxForm, DialogForm) keep their buttons unnamed.
            If frm.GetType.Name = "MessageBoxForm" Then
                Messages.Add(frm.Text & ": " & frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm).ToString)
                Click(frm, Reply)
            ElseIf frm.GetType.Name = "DialogForm" AndAlso FileName IsNot Nothing Then
                frm.Controls.OfType(Of ComboBox).First(Function(cb) cb.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                Click(frm, "Open")
            ElseIf OnDialog IsNot Nothing Then
                OnDialog(frm)
            End If
        Next
    End Sub

    Private Shared Sub Click(ByVal frm As Form, ByVal strButton As String)
        frm.Controls.OfType(Of Button).First(Function(btn) btn.Text = strButton).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrAnswer.Dispose()
    End Sub

End Class
