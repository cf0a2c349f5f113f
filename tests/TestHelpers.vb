Imports System.Reflection
Imports System.Text

''' <summary>
''' Steps the tests share: the main window made as Sub Main makes it, the program's dialogs
''' answered as a user would, and files in code page 932.
''' </summary>
Module TestHelpers

    Public ReadOnly Sjis As Encoding = Encoding.GetEncoding(932)
    ''' <summary>
    ''' Texts of the message boxes answered by Reply, in order.
    ''' </summary>
    Public Messages As New List(Of String)

    ''' <summary>
    ''' Makes frm1 as Sub Main does and shows it; with fresh, no setting is left from an earlier
    ''' test. execPath then points at a new folder.
    ''' </summary>
    Public Function StartMain(Optional ByVal fresh As Boolean = True) As frmMain
        If fresh Then ClearSettings()
        Messages.Clear()
        frm1 = New frmMain
        frm1.Show()
        execPath = NewFolder()
        AttachFolderPath = Path.Combine(execPath, "attach")
        Return frm1
    End Function

    Public Sub ClearSettings()
        Try
            DeleteSetting("VMGtoEML")
        Catch ex As ArgumentException
            ' nothing saved yet
        End Try
    End Sub

    ''' <summary>
    ''' Runs the program through Sub Main; once its window shows, script runs and the window is
    ''' closed unless script closed it.
    ''' </summary>
    Public Sub RunMain(ByVal script As Action)
        Dim failure As Exception = Nothing
        Dim timer As New Timer
        timer.Interval = 100
        AddHandler timer.Tick,
            Sub()
                If frm1 Is Nothing OrElse Not frm1.Visible Then Return
                timer.Stop()
                Try
                    script()
                Catch ex As Exception
                    failure = ex
                End Try
                If Not frm1.IsDisposed Then frm1.Close()
            End Sub
        frm1 = Nothing
        timer.Start()
        Main()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "vmgtoeml-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Public Sub WriteSjis(ByVal file As String, ByVal ParamArray lines As String())
        System.IO.File.WriteAllText(file, String.Join(vbCrLf, lines) & vbCrLf, Sjis)
    End Sub

    ''' <summary>
    ''' Runs action; each modal dialog that it opens goes to the next answer, run from the message
    ''' loop. A dialog left over is cancelled and fails the test, as does an answer not used.
    ''' </summary>
    Public Sub Answering(ByVal action As Action, ByVal ParamArray answers As Action(Of Form)())
        Dim queue As New Queue(Of Action(Of Form))(answers)
        Dim handled As New List(Of Form)
        Dim failure As Exception = Nothing
        Dim timer As New Timer
        timer.Interval = 100
        AddHandler timer.Tick,
            Sub()
                Dim top As Form = Nothing
                For Each f As Form In Application.OpenForms
                    top = f
                Next
                If top Is Nothing OrElse Not top.Modal OrElse handled.Contains(top) Then Return
                handled.Add(top)
                If queue.Count = 0 Then
                    If failure Is Nothing Then failure = New Exception("unexpected dialog: " & top.Text & " " & MessageText(top))
                    top.DialogResult = DialogResult.No
                    Return
                End If
                Dim answer As Action(Of Form) = queue.Dequeue()
                top.BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            answer(top)
                        Catch ex As Exception
                            If failure Is Nothing Then failure = ex
                            If Not top.IsDisposed Then top.DialogResult = DialogResult.Cancel
                        End Try
                    End Sub))
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
        End Try
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        Assert.Equal(0, queue.Count)
    End Sub

    Public Function MessageText(ByVal f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If field Is Nothing Then Return ""
        Return CStr(field.GetValue(f))
    End Function

    ''' <summary>
    ''' Answers a message box with result, keeping its text in Messages.
    ''' </summary>
    Public Function Reply(ByVal result As DialogResult) As Action(Of Form)
        Return Sub(f)
                   Messages.Add(MessageText(f))
                   f.DialogResult = result
               End Sub
    End Function

    Private Sub Click(ByVal f As Form, ByVal text As String)
        For Each c As Control In f.Controls
            If TypeOf c Is Button AndAlso c.Text = text Then CType(c, Button).PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' Answers a file dialog with the given files.
    ''' </summary>
    Public Function PickFiles(ByVal ParamArray files As String()) As Action(Of Form)
        Return Sub(f)
                   For Each c As Control In f.Controls
                       If c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then
                           c.Text = """" & String.Join(""" """, files) & """"
                       End If
                   Next
                   Click(f, "Open")
               End Sub
    End Function

    ''' <summary>
    ''' Answers a folder dialog with OK; the caller sets the dialog's SelectedPath before it opens.
    ''' </summary>
    Public Function PickFolder() As Action(Of Form)
        Return Sub(f) Click(f, "OK")
    End Function

    ''' <summary>
    ''' Returns the menu item reached by the captions' leading text, such as "ファイル", "終了".
    ''' </summary>
    Public Function MenuPath(ByVal menu As Menu, ByVal ParamArray captions As String()) As MenuItem
        Dim item As Menu = menu
        For Each caption As String In captions
            item = item.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text.StartsWith(caption))
        Next
        Return CType(item, MenuItem)
    End Function

End Module
