Imports System.Reflection

''' <summary>
''' The main window's jobs other than 実行 and the address book.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Raises the box's DragDrop handlers without a real drag by invoking the protected
    ''' Control.OnDragDrop through reflection, with items wrapped as FileDrop data and zero key
    ''' state and coordinates.
    ''' </summary>
    Private Shared Sub Drop(ByVal box As TextBox, ByVal ParamArray items As String())
        Dim args As New DragEventArgs(New DataObject(DataFormats.FileDrop, items), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {args})
    End Sub

    ''' <summary>
    ''' Creates each named file, empty, inside folder and returns the full paths in the order the
    ''' names were given.
    ''' </summary>
    Private Shared Function NewFiles(ByVal folder As String, ByVal ParamArray names As String()) As String()
        Dim files As String() = names.Select(Function(n) Path.Combine(folder, n)).ToArray()
        For Each f As String In files
            File.WriteAllText(f, "")
        Next
        Return files
    End Function

    <Fact>
    Public Sub SelectInput_FolderOnYesFilesOnNoShowingThePathOrTheirFolder()
        StartMain()
        Dim folder As String = NewFolder()
        Dim files As String() = NewFiles(folder, "a.vmg", "b.vmg")
        Assert.Equal(Shortcut.CtrlI, MenuPath(frm1.Menu, "ファイル", "入力ファイルを選択").Shortcut)
        ' Answers go to modal forms in the order they open: the question box is answered No, then
        ' the file dialog takes both files, and two picked files leave their common folder in the
        ' box.
        Answering(Sub() MenuPath(frm1.Menu, "ファイル", "入力ファイルを選択").PerformClick(), Reply(DialogResult.No), PickFiles(files))
        Assert.Equal(folder, frm1.Txt_input.Text)
        ' Button1 starts the same choice as the menu item; a single picked file puts its own full
        ' path in the box.
        Answering(Sub() frm1.Button1.PerformClick(), Reply(DialogResult.No), PickFiles(files(0)))
        Assert.Equal(files(0), frm1.Txt_input.Text)
        ' PickFolder only clicks OK, so the path the dialog returns must be set before it opens,
        ' and the box is emptied so the next assertion cannot pass on the earlier value.
        frm1.FolderBrowserDialog1.SelectedPath = folder
        frm1.Txt_input.Text = ""
        Answering(Sub() frm1.Button1.PerformClick(), Reply(DialogResult.Yes), PickFolder())
        Assert.Equal(folder, frm1.Txt_input.Text)
        frm1.Close()
    End Sub

    <Fact>
    Public Sub DropInput_KeepsTheVmgFilesAndRefusesOtherItems()
        StartMain()
        Dim folder As String = NewFolder()
        Dim files As String() = NewFiles(folder, "a.vmg", "b.txt")
        ' Only a.vmg gets content, a message written in code page 932; b.txt stays empty.
        WriteSjis(files(0), ConvertTests.Vmsg({"Date: Mon, 01 Jan 2007 12:34:56 +0900", "From: hanako@example.jp"}))
        ' A dropped folder is refused with one message box, and the box stays empty.
        Answering(Sub() Drop(frm1.Txt_input, folder), Reply(DialogResult.OK))
        Assert.Equal("", frm1.Txt_input.Text)
        Answering(Sub() Drop(frm1.Txt_input, files(1)), Reply(DialogResult.OK))
        Assert.Equal("", frm1.Txt_input.Text)
        ' Messages keeps box texts in the order Reply answered them, so this also proves no other
        ' box appeared.
        Assert.Equal({"ファイルをドロップしてくださいm(__)m　　", "vMessageファイルではありませんm(__)m　　"}, Messages)

        ' A drop after choosing a folder once reads the dropped files, not a folder.
        frm1.FolderBrowserDialog1.SelectedPath = folder
        Answering(Sub() frm1.Button1.PerformClick(), Reply(DialogResult.Yes), PickFolder())
        ' b.txt comes first in the drop, yet the box shows a.vmg, so the non-vmg item does not
        ' make the whole drop fail here.
        Drop(frm1.Txt_input, files(1), files(0))
        Assert.Equal(files(0), frm1.Txt_input.Text)
        frm1.Txt_output.Text = Path.Combine(folder, "out")
        ' Messages already holds three texts, the two refusals and the question answered Yes, so
        ' index 3 is the first of the two boxes Button3 raises.
        Answering(Sub() frm1.Button3.PerformClick(), Reply(DialogResult.OK), Reply(DialogResult.OK))
        Assert.Equal("コンバートが終了しました．．．　　", Messages(3))
        ' One dropped .vmg file gives exactly one file in the output folder.
        Assert.Single(Directory.GetFiles(Path.Combine(folder, "out")))
        frm1.Close()
    End Sub

    <Fact>
    Public Sub SelectOrDropOutput_AddsTheVMGtoEMLFolderAndRefusesAFile()
        StartMain()
        Dim folder As String = NewFolder()
        Assert.Equal(Shortcut.CtrlO, MenuPath(frm1.Menu, "ファイル", "出力フォルダを選択").Shortcut)
        frm1.FolderBrowserDialog1.SelectedPath = folder
        Answering(Sub() MenuPath(frm1.Menu, "ファイル", "出力フォルダを選択").PerformClick(), PickFolder())
        ' The chosen folder gets a VMGtoEML subfolder appended rather than being used as it is.
        Assert.Equal(Path.Combine(folder, "VMGtoEML"), frm1.Txt_output.Text)
        frm1.Txt_output.Text = ""
        ' Dropping a folder opens no box, so no Answering is needed here.
        Drop(frm1.Txt_output, folder)
        Assert.Equal(Path.Combine(folder, "VMGtoEML"), frm1.Txt_output.Text)
        ' A file dropped on the output box is refused with one message and leaves the box empty.
        Answering(Sub() Drop(frm1.Txt_output, NewFiles(folder, "a.vmg")), Reply(DialogResult.OK))
        Assert.Equal("", frm1.Txt_output.Text)
        Assert.Equal({"フォルダをドロップしてくださいm(__)m　　"}, Messages)
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Options_SaveOnApplyAndOkOnlyWithALengthFrom1To50AndAreReadOnTheNextStart()
        StartMain()
        Dim folder As String = NewFolder()
        Answering(Sub() MenuPath(frm1.Menu, "オプション", "環境設定").PerformClick(),
                  Sub(f)
                      Dim options As frmOption = CType(f, frmOption)
                      Assert.Equal("10", options.txtSubjectByte.Text)
                      Assert.False(options.FolderPath.Checked)
                      options.FolderPath.Checked = True
                      options.txtFolderPath.Text = folder
                      ' 51 is outside 1 to 50, so applying with btnDo must save nothing, which the
                      ' empty FolderPath setting then shows.
                      options.txtSubjectByte.Text = "51"
                      options.btnDo.PerformClick()
                      Assert.Equal("", GetSetting("VMGtoEML", "Option", "FolderPath"))
                      ' OK with the same bad value keeps the form open and repeats the range
                      ' message, giving the two texts checked after the dialog.
                      options.btnOk.PerformClick()
                      Assert.True(options.Visible)
                      options.txtSubjectByte.Text = "20"
                      options.Option1.Checked = True
                      ' With 20 the values are valid, so OK saves them and closes the form.
                      options.btnOk.PerformClick()
                  End Sub, Reply(DialogResult.OK), Reply(DialogResult.OK))
        Assert.Equal({"1 ～ 50の間で設定して下さい．．．　　", "1 ～ 50の間で設定して下さい．．．　　"}, Messages)
        Assert.Equal(folder & "\VMGtoEML", frm1.Txt_output.Text)
        frm1.Close()

        ' fresh False keeps the saved settings, so this start has to read them back.
        StartMain(fresh:=False)
        Assert.Equal(Path.Combine(folder, "VMGtoEML"), frm1.Txt_output.Text)
        Assert.Equal("20", optSubjectByte)
        Answering(Sub() MenuPath(frm1.Menu, "オプション", "環境設定").PerformClick(),
                  Sub(f)
                      Dim options As frmOption = CType(f, frmOption)
                      Assert.Equal("20", options.txtSubjectByte.Text)
                      Assert.True(options.Option1.Checked)
                      Assert.Equal(folder, options.txtFolderPath.Text)
                      options.txtSubjectByte.Text = "5"
                      ' Cancel after typing 5 must leave both the saved value and optSubjectByte
                      ' at 20.
                      options.btnCancel.PerformClick()
                  End Sub)
        Assert.Equal("20", GetSetting("VMGtoEML", "Option", "SubjectByte"))
        Assert.Equal("20", optSubjectByte)
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Model_MovesTheCheckAndIsCheckedAgainOnTheNextStart()
        ClearSettings()
        ' RunMain goes through Sub Main, so what the program saves on closing is in place for the
        ' second run.
        RunMain(Sub()
                    MenuPath(frm1.Menu, "機種設定", "TOSHIBA系").PerformClick()
                    Assert.True(MenuPath(frm1.Menu, "機種設定", "TOSHIBA系").Checked)
                    Assert.False(MenuPath(frm1.Menu, "機種設定", "SHARP系").Checked)
                End Sub)
        RunMain(Sub()
                    Assert.True(MenuPath(frm1.Menu, "機種設定", "TOSHIBA系").Checked)
                    ' After the restart, ModelCode holds the code of the item checked before.
                    Assert.Equal("TO", ModelCode)
                End Sub)
    End Sub

    <Fact>
    Public Sub Help_ShowsTheVersionWindowAndReachesReadmeBesideTheProgram()
        StartMain()
        Answering(Sub() MenuPath(frm1.Menu, "ヘルプ", "バージョン情報").PerformClick(),
                  Sub(f)
                      Assert.Contains("VMGtoEML", f.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                      Assert.Contains("バージョン " & GetType(frmMain).Assembly.GetName().Version.ToString(), f.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                      CType(f, frmAbout).btnOk.PerformClick()
                  End Sub)
        ' StartMain pointed execPath at an empty folder; here it is moved to the assembly's
        ' folder, where readme.txt is present.
        execPath = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        Assert.True(File.Exists(Path.Combine(execPath, "readme.txt")))
        ' The test expects the ReadMe item's click to raise a Win32Exception even though the file
        ' exists.
        Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() MenuPath(frm1.Menu, "ヘルプ", "ReadMe").PerformClick())
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Exit_ClosesTheProgramAndTheNextStartRestoresItsPlace()
        ClearSettings()
        RunMain(Sub()
                    ' The location is moved before Exit so the saved MainX of 40 shows that the
                    ' current place is what gets stored.
                    frm1.Location = New Drawing.Point(40, 30)
                    MenuPath(frm1.Menu, "ファイル", "終了").PerformClick()
                    Assert.True(frm1.IsDisposed)
                End Sub)
        Assert.Equal("40", GetSetting("VMGtoEML", "Settings", "MainX"))
        ' A second run through Sub Main must open the window at the stored place.
        RunMain(Sub() Assert.Equal(New Drawing.Point(40, 30), frm1.Location))
    End Sub

End Class
