Imports System.Reflection

''' <summary>
''' The address book (アドレス帳 > 編集) as the main window opens it, with its dialogs answered.
''' </summary>
Public Class AddressBookTests

    ''' <summary>
    ''' Opens the address book from the main window; script works on it, then the answers take the
    ''' dialogs that follow in order.
    ''' </summary>
    Private Shared Sub InAddressBook(ByVal script As Action(Of frmAddEdit), ByVal ParamArray answers As Action(Of Form)())
        ' The address book that the menu opens is the first form to appear, so the script is
        ' queued as the first answer ahead of the dialogs.
        Dim all As New List(Of Action(Of Form)) From {Sub(f) script(CType(f, frmAddEdit))}
        all.AddRange(answers)
        Answering(Sub() MenuPath(frm1.Menu, "アドレス帳", "編集").PerformClick(), all.ToArray())
    End Sub

    ''' <summary>
    ''' Raises an event of a control as Windows Forms does for user input, such as OnKeyDown.
    ''' </summary>
    Private Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        ' GetMethod needs the exact runtime type of args, for example OnKeyDown(KeyEventArgs). A
        ' mismatch leaves Nothing, and Invoke then throws.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    Private Shared Function Rows(ByVal book As frmAddEdit) As String()
        ' SubItems 1 and 2 hold the name and the address. The file stores address,name, so rows
        ' read in the opposite order.
        Return book.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text & "," & i.SubItems(2).Text).ToArray()
    End Function

    Private Shared Function Selected(ByVal book As frmAddEdit) As String()
        Return book.ListView1.SelectedItems.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray()
    End Function

    Private Shared Sub WriteBook()
        ' The book opens with a comment line and a blank line. The tests expect only the three
        ' rows after them, so neither line becomes an entry.
        WriteSjis(Path.Combine(execPath, "address.txt"), "# address,name", "", "hanako@example.jp,花子", "09012345678,太郎", "jiro@docomo.ne.jp,次郎")
    End Sub

    ''' <summary>
    ''' An entry dialog answer: types name and address, then presses the button.
    ''' </summary>
    Private Shared Function Entry(ByVal name As String, ByVal address As String, ByVal button As String) As Action(Of Form)
        Return Sub(f)
                   Dim dialog As frmAddEdit2 = CType(f, frmAddEdit2)
                   dialog.txtName.Text = name
                   dialog.txtAddress.Text = address
                   ' Any text other than "OK" presses Cancel.
                   If button = "OK" Then dialog.btnOk.PerformClick() Else dialog.btnCancel.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub Open_ShowsTheEntriesWithTheirTypeAndCountAndRestoresTheSavedSize()
        StartMain()
        WriteBook()
        InAddressBook(Sub(book)
                          Assert.Equal({"花子,hanako@example.jp", "太郎,09012345678", "次郎,jiro@docomo.ne.jp"}, Rows(book))
                          ' Each row's image index is checked in file order.
                          Assert.Equal({9, 8, 8}, book.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.ImageIndex).ToArray())
                          ' The status panel starts with the row count.
                          Assert.StartsWith("3 件", book.StatusBarPanel2.Text)
                          book.Location = New Drawing.Point(30, 20)
                          book.Width = 500
                          book.ListView1.Columns(1).Width = 111
                          book.Close()
                      End Sub)
        ' Reopening must show the position, width and column width set before closing, so closing
        ' stores them and opening reads them back.
        InAddressBook(Sub(book)
                          Assert.Equal(New Drawing.Point(30, 20), book.Location)
                          Assert.Equal(500, book.Width)
                          Assert.Equal(111, book.ListView1.Columns(1).Width)
                          book.Close()
                      End Sub)
        frm1.Close()
    End Sub

    <Fact>
    Public Sub ImportVCard_AddsNamePhoneAndMailRowsNotThereYet()
        StartMain()
        WriteBook()
        Dim vcf As String = Path.Combine(NewFolder(), "book.vcf")
        WriteSjis(vcf, "BEGIN:VCARD", "VERSION:2.1", "N;CHARSET=SHIFT_JIS:山田;花子;;;", "TEL;CELL:09087654321", "EMAIL;INTERNET:yamada@example.jp", "TEL;HOME:0312345678", "END:VCARD",
                  "BEGIN:VCARD", "VERSION:2.1", "N;CHARSET=SHIFT_JIS:花子;;;;", "EMAIL;INTERNET:hanako@example.jp", "END:VCARD")
        InAddressBook(Sub(book)
                          ' Button 1 is the import button (インポート in toolbarName2). PickFiles
                          ' answers the file dialog it opens.
                          Raise(book.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(book.ToolBar1.Buttons(1)))
                          ' Only the cell number and the mail address are added, under the joined
                          ' surname and given name. The home phone and the existing address add no
                          ' row, and 花子 keeps its name.
                          Assert.Equal({"花子,hanako@example.jp", "太郎,09012345678", "次郎,jiro@docomo.ne.jp", "山田花子,09087654321", "山田花子,yamada@example.jp"}, Rows(book))
                          ' Row 4 is the imported mail row.
                          Assert.Equal(9, book.ListView1.Items(4).ImageIndex)
                          book.menuSave.PerformClick()
                          book.Close()
                      End Sub, PickFiles(vcf))
    End Sub

    <Fact>
    Public Sub AddAndEdit_ChangeRowsOnOkOnlyAndRefuseAnEmptyAddress()
        StartMain()
        WriteBook()
        InAddressBook(Sub(book)
                          ' The first add is answered by Entry with Cancel, so no row is added.
                          book.menuAdd.PerformClick()
                          ' The second add first presses OK with an empty address. That raises the
                          ' error box, answered by Reply(OK), and then 三郎 is entered with OK.
                          book.menuAdd.PerformClick()
                          book.ListView1.Items(1).Focused = True
                          ' Double-clicking the focused row opens the edit dialog for it, answered
                          ' with 太郎さん and OK. The following menu edit is cancelled.
                          Raise(book.ListView1, "OnDoubleClick", EventArgs.Empty)
                          book.menu2Edit.PerformClick()
                          ' The accepted add is appended at the end, and the accepted edit
                          ' replaces row 1 in place.
                          Assert.Equal({"花子,hanako@example.jp", "太郎さん,taro@example.jp", "次郎,jiro@docomo.ne.jp", "三郎,saburo@example.jp"}, Rows(book))
                          Assert.Equal({"太郎さん"}, Selected(book))
                          book.menuSave.PerformClick()
                          book.Close()
                      End Sub,
                      Entry("四郎", "shiro@example.jp", "Cancel"),
                      Sub(f)
                          CType(f, frmAddEdit2).btnOk.PerformClick()
                          Entry("三郎", "saburo@example.jp", "OK")(f)
                      End Sub, Reply(DialogResult.OK),
                      Entry("太郎さん", "taro@example.jp", "OK"),
                      Entry("x", "x@example.jp", "Cancel"))
        ' Only the empty-address refusal produced a message.
        Assert.Equal({"アドレスを入力して下さい。　　"}, Messages)
    End Sub

    <Fact>
    Public Sub Delete_RemovesTheSelectedRowsAndSelectsTheNext()
        StartMain()
        WriteBook()
        InAddressBook(Sub(book)
                          book.menu2SelAll.PerformClick()
                          Assert.Equal(3, book.ListView1.SelectedItems.Count)
                          book.ListView1.Items(0).Selected = False
                          book.ListView1.Items(2).Selected = False
                          book.menuDelete.PerformClick()
                          ' After deleting the middle row, the row that followed it becomes the
                          ' selection.
                          Assert.Equal({"次郎"}, Selected(book))
                          Raise(book.ListView1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                          Assert.Equal({"花子,hanako@example.jp"}, Rows(book))
                          ' 次郎 was the last row, so after deleting it the selection moves to the
                          ' row now at the end.
                          Assert.Equal({"花子"}, Selected(book))
                          Assert.StartsWith("1 件", book.StatusBarPanel2.Text)
                          book.menuSave.PerformClick()
                          book.Close()
                      End Sub)
    End Sub

    <Fact>
    Public Sub Search_SelectsEveryMatchAndF3StepsThroughThem()
        StartMain()
        ' There are no comment lines, and two rows share the name 太郎.
        WriteSjis(Path.Combine(execPath, "address.txt"), "hanako@example.jp,花子", "09012345678,太郎", "taro@example.jp,太郎")
        InAddressBook(Sub(book)
                          book.menuSearch.PerformClick()
                          ' The search dialog presses empty (error box), then "jiro" (not found,
                          ' since no row holds it), then "example". That text matches rows 0 and 2
                          ' and closes the dialog.
                          Assert.Equal({"花子", "太郎"}, Selected(book))
                          Assert.Same(book.ListView1.Items(0), book.ListView1.FocusedItem)
                          ' F3 moves the focus from the first selected row to the next selected
                          ' one.
                          Raise(book.ListView1, "OnKeyDown", New KeyEventArgs(Keys.F3))
                          Assert.Same(book.ListView1.Items(2), book.ListView1.FocusedItem)
                          book.menu2Search.PerformClick()
                          ' The second search matches by name, selecting rows 1 and 2.
                          Assert.Equal({"太郎", "太郎"}, Selected(book))
                          book.Close()
                      End Sub,
                      Sub(f)
                          Dim search As frmAddSearch = CType(f, frmAddSearch)
                          search.btnSearch.PerformClick()
                          search.txtSearch.Text = "jiro"
                          search.btnSearch.PerformClick()
                          search.txtSearch.Text = "example"
                          search.btnSearch.PerformClick()
                      End Sub, Reply(DialogResult.OK), Reply(DialogResult.OK),
                      Sub(f)
                          CType(f, frmAddSearch).txtSearch.Text = "太郎"
                          CType(f, frmAddSearch).btnSearch.PerformClick()
                      End Sub)
        ' The two boxes appear in order: first the empty search, then the search with no match.
        Assert.Equal({"検索する文字列を入力して下さい。　　", "該当するアドレスは見つかりませんでした。　　"}, Messages)
    End Sub

    <Fact>
    Public Sub ColumnClick_SortsByThatColumnAndReversesOnTheSecondClick()
        StartMain()
        WriteBook()
        InAddressBook(Sub(book)
                          Raise(book.ListView1, "OnColumnClick", New ColumnClickEventArgs(2))
                          ' Column 2 holds the address. Ascending text order puts "09012345678"
                          ' before "hanako@" and "jiro@".
                          Assert.Equal({"太郎", "花子", "次郎"}, Rows(book).Select(Function(r) Split(r, ",")(0)).ToArray())
                          ' A second click on the same column reverses the order.
                          Raise(book.ListView1, "OnColumnClick", New ColumnClickEventArgs(2))
                          Assert.Equal({"次郎", "花子", "太郎"}, Rows(book).Select(Function(r) Split(r, ",")(0)).ToArray())
                          Raise(book.ListView1, "OnColumnClick", New ColumnClickEventArgs(0))
                          ' Sorting by column 0 is checked through each row's image index in its
                          ' new order.
                          Assert.Equal({8, 8, 9}, book.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.ImageIndex).ToArray())
                          book.Close()
                      End Sub, Reply(DialogResult.No))
    End Sub

    <Theory>
    <InlineData(DialogResult.Yes)>
    <InlineData(DialogResult.No)>
    <InlineData(DialogResult.Cancel)>
    Public Sub Close_AsksToSaveChangesAndTheConversionReadsTheSavedNames(ByVal answer As DialogResult)
        StartMain()
        WriteBook()
        InAddressBook(Sub(book)
                          book.menuAdd.PerformClick()
                          book.menuQuit.PerformClick()
                          ' Only Cancel keeps the book open after quitting.
                          Assert.Equal(answer = DialogResult.Cancel, book.Visible)
                          If book.Visible Then
                              ' After Cancel, the test saves explicitly so that the file holds the
                              ' new row in that case too.
                              book.menuSave.PerformClick()
                              book.Close()
                          End If
                      End Sub, Entry("四郎", "shiro@example.jp", "OK"), Reply(answer))
        Dim saved As String() = File.ReadAllLines(Path.Combine(execPath, "address.txt"), Sjis)
        ' Yes saves on quit and Cancel is followed by menuSave, so only No leaves the file without
        ' 四郎.
        Assert.Equal(answer <> DialogResult.No, saved.Contains("shiro@example.jp,四郎"))
        If answer = DialogResult.Yes Then
            Dim output As String = ConvertTests.Convert(ConvertTests.VmgFile(ConvertTests.Vmsg({"Date: Mon, 01 Jan 2007 12:34:56 +0900", "From: shiro@example.jp"})))
            Assert.Contains(vbCrLf & "From: 四郎 <shiro@example.jp>" & vbCrLf, File.ReadAllText(Directory.GetFiles(output)(0), Sjis))
        End If
        frm1.Close()
    End Sub

End Class
