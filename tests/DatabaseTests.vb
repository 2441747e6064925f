Imports System.Reflection

''' <summary>
''' データベース管理 (view 5): the master tables edited through the grid as a user edits them, the filter and the
''' event check lists of 選手 and 大会; 大会別一覧's athlete editing; ヘルプ.
''' </summary>
Public Class DatabaseTests

    <Fact>
    Public Sub HelpWithoutBrowserReportsItInMessageBox()
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        Using frm As frmMain = TestEnv.OpenMainForm(), answers As New ModalAnswers
            ' No program to open the maker's page with (none is looked for outside PATH): nothing goes to the network.
            Environment.SetEnvironmentVariable("PATH", Path.GetTempPath())
            Try
                frm.tsmiHelp.PerformClick()
            Finally
                Environment.SetEnvironmentVariable("PATH", strPath)
            End Try
            ' MessageBox.Show(ex.Message) of LoadHelp: no caption, Mono's text of the Win32Exception.
            Assert.Equal({": Cannot find the specified file"}, answers.Messages)
        End Using
    End Sub

End Class

''' <summary>
''' Answers the modal windows that the program opens while a test drives it (they block the test's thread): each
''' message box is noted as "caption: text" and answered with the button Reply (OK unless set), the file dialog
''' gets FileName typed and Open, any other dialog is handed to OnDialog once.
''' </summary>
Friend Class ModalAnswers
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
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
            ' Mono's message box and file dialog (MessageBoxForm, DialogForm) keep their buttons unnamed.
            If frm.GetType.Name = "MessageBoxForm" Then
                Messages.Add(frm.Text & ": " & frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm).ToString)
                Click(frm, Reply)
            ElseIf frm.GetType.Name = "DialogForm" Then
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
