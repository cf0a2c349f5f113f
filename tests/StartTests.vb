<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start: the main window as Sub Main opens it, and the helpers the conversion rests on.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ShowsTheMenusWithSharpCheckedAndSavesTheFirstRunDefaults()
        ' Clearing settings first makes this a first run: five top menus in order, SHARP checked,
        ' and the defaults saved.
        ClearSettings()
        RunMain(
            Sub()
                Dim captions As String() = frm1.Menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text).ToArray()
                Assert.Equal(New String() {"ファイル(&F)", "アドレス帳(&A)", "機種設定(&M)", "オプション(&O)", "ヘルプ(&H)"}, captions)
                Assert.True(MenuPath(frm1.Menu, "機種設定", "SHARP系").Checked)
                Assert.False(MenuPath(frm1.Menu, "機種設定", "SANYO系").Checked)
            End Sub)
        ' These are read after RunMain returns, so the four values were written by the time the
        ' window closed.
        Assert.Equal("1", GetSetting("VMGtoEML", "Option", "AddressEdit"))
        Assert.Equal("2", GetSetting("VMGtoEML", "Option", "SubjectType"))
        Assert.Equal("10", GetSetting("VMGtoEML", "Option", "SubjectByte"))
        Assert.Equal("SH", GetSetting("VMGtoEML", "Option", "ModelCode"))
    End Sub

    ''' <summary>
    ''' An address in angle brackets is taken from inside them, a leading From: label and spaces are
    ''' dropped, and a label alone gives an empty string.
    ''' </summary>
    <Theory>
    <InlineData("From: Taro <taro@example.jp>", "taro@example.jp")>
    <InlineData("Taro <taro@example.jp>", "taro@example.jp")>
    <InlineData(" taro@example.jp", "taro@example.jp")>
    <InlineData("From: 09012345678", "09012345678")>
    <InlineData("from:", "")>
    Public Sub PicUpAddress_GivesTheBareAddress(ByVal value As String, ByVal expected As String)
        Assert.Equal(expected, PicUpAddress(value))
    End Sub

    <Fact>
    Public Sub PicUpDate_DropsTheCommentAndConvertsAsTheDateHeaderIs()
        ' The parenthesized comment is removed, and the rest must convert exactly as CDate
        ' converts the header text.
        Assert.Equal(CDate("Mon, 01 Jan 2007 12:34:56 +0900"), PicUpDate(" Mon, 01 Jan 2007 12:34:56 +0900 (JST)"))
    End Sub

    <Fact>
    Public Sub GetAllFiles_FindsMatchingFilesInSubfolders()
        Dim folder As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        File.WriteAllText(Path.Combine(folder, "a.vmg"), "")
        File.WriteAllText(Path.Combine(folder, "sub", "b.vmg"), "")
        File.WriteAllText(Path.Combine(folder, "c.txt"), "")
        Dim list As New ArrayList
        ' GetAllFiles appends to list and searches subfolders; the result is sorted because its
        ' order is not asserted, and c.txt is excluded by the pattern.
        GetAllFiles(folder, "*.vmg", list)
        Assert.Equal(New String() {Path.Combine(folder, "a.vmg"), Path.Combine(folder, "sub", "b.vmg")}, list.Cast(Of String)().OrderBy(Function(s) s).ToArray())
    End Sub

End Class
