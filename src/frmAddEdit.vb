' Runs the address-book window: a list of name and address rows loaded from address.txt next to
' the program, edited through the menus, toolbar, context menu and keys, and written back in the
' same comma-separated form. Rows can also be imported from a vCard file. addTypeGet sorts each
' address into cell, email or neither, which sets a hidden fourth column and the row icon. Add and
' edit talk to the frmAddEdit2 dialog through the shared addExecMode, addExecName and
' addExecAddress values. EditFlag tracks unsaved changes and is checked on close, while window
' position, size and column widths persist through the application's registry settings.
Imports vb = Microsoft.VisualBasic
Imports System.IO
Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
''' Form whose ListView1 rows each hold four texts: an empty first cell that carries the icon, then
''' the name, the address and the type text from addTypeGet. ListView2 is used here only as a
''' scratch copy for sorting.
''' </summary>
Public Class frmAddEdit
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' The menus are built in the Load handler, not by the designer. Because these fields are
    ''' WithEvents, the Handles clauses below take effect only once Load assigns them. menuEdit is
    ''' the top-level edit menu, while menuEdit2 and menu2Edit are the edit commands in the main and
    ''' context menus.
    ''' </summary>
    Friend WithEvents menuFile As System.Windows.Forms.MenuItem
    Friend WithEvents menuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents menuOpen As ImageMenuItem
    Friend WithEvents menuSave As ImageMenuItem
    Friend WithEvents menuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuQuit As ImageMenuItem
    Friend WithEvents menuAdd As ImageMenuItem
    Friend WithEvents menuEdit2 As ImageMenuItem
    Friend WithEvents menuDelete As ImageMenuItem
    Friend WithEvents menu2Edit As ImageMenuItem
    Friend WithEvents menuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents menuSearch As ImageMenuItem
    Friend WithEvents menu2SelAll As ImageMenuItem
    Friend WithEvents menu2Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents menu2Add As ImageMenuItem
    Friend WithEvents menu2Delete As ImageMenuItem
    Friend WithEvents menu2Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents menu2Search As ImageMenuItem

    ''' <summary>
    ''' Set to 1 after any change not yet written to address.txt and to 0 after load or save; the
    ''' Closing handler offers to save only when it is 1.
    ''' </summary>
    Private EditFlag As Short
    ''' <summary>
    ''' Column last clicked for sorting; -1 means none yet, so the first click on any column sorts
    ''' ascending.
    ''' </summary>
    Private intPrevSortColumn As Integer = -1
    Private intPrevSorting As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.None

    ''' <summary>
    ''' Restores the saved geometry, builds the menus and toolbar captions, then fills ListView1
    ''' from address.txt and selects the first row.
    ''' </summary>
    Private Sub frmAddEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strXpos As String
        Dim strYpos As String
        Dim strHeight As String
        Dim strWidth As String
        Dim strCol1 As String
        Dim strCol2 As String
        ' フォームサイズ・桁幅復元処理 =========================================================
        strXpos = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressX", "")
        strYpos = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressY", "")
        strHeight = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressHeight", "")
        strWidth = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressWidth", "")
        strCol1 = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressCol1", "")
        strCol2 = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressCol2", "")
        ' Y is read only when X is present, since both are written together on close. The Manual
        ' start position is needed, or Windows places the form itself and ignores Location.
        If strXpos <> "" Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New System.Drawing.Point(CInt(strXpos), CInt(strYpos))
        End If
        If strHeight <> "" Then
            Me.Height = CInt(strHeight)
        End If
        If strWidth <> "" Then
            Me.Width = CInt(strWidth)
        End If
        ' Whenever saved widths exist, column 3, which holds the type text used for sorting, is
        ' kept hidden at width 0; column 0 keeps its designer width.
        If strCol1 <> "" Then
            Me.ListView1.Columns(1).Width = CInt(strCol1)
            Me.ListView1.Columns(2).Width = CInt(strCol2)
            Me.ListView1.Columns(3).Width = 0
        End If

        ' Declare variables.
        Dim i As Integer
        Dim w As Object

        Dim s As String
        Dim st As String
        Dim objReader As System.IO.StreamReader
        Dim addQuery As Object
        Dim ary1 As Object

        ' Stores this instance in the shared frmAdd so code outside this form can reach the open
        ' list.
        frmAdd = Me

        'メニューバーを作る
        menuFile = New MenuItem("ファイル(&F)")
        menuEdit = New MenuItem("編集(&E)")
        menuOpen = New ImageMenuItem("vCardをインポート(&I)...")
        menuOpen.Shortcut = Shortcut.CtrlI
        menuOpen.Image = ImageList1.Images(0)
        menuSave = New ImageMenuItem("保存(&S)...")
        menuSave.Image = ImageList1.Images(1)
        menuSep1 = New MenuItem("-")
        menuQuit = New ImageMenuItem("閉じる(&C)")
        menuQuit.Image = ImageList1.Images(5)
        menuFile.MenuItems.Add(menuOpen)
        menuFile.MenuItems.Add(menuSave)
        menuFile.MenuItems.Add(menuSep1)
        menuFile.MenuItems.Add(menuQuit)
        Me.MainMenu1.MenuItems.Add(menuFile)

        menuAdd = New ImageMenuItem("新規追加(&A)...")
        menuAdd.Image = ImageList1.Images(2)
        menuEdit2 = New ImageMenuItem("修正(&E)...")
        menuEdit2.Image = ImageList1.Images(3)
        menuDelete = New ImageMenuItem("削除(&D)")
        menuDelete.Image = ImageList1.Images(4)
        menuSep2 = New MenuItem("-")
        menuSearch = New ImageMenuItem("検索(&F)...")
        menuSearch.Image = ImageList1.Images(7)
        menuEdit.MenuItems.Add(menuAdd)
        menuEdit.MenuItems.Add(menuEdit2)
        menuEdit.MenuItems.Add(menuDelete)
        menuEdit.MenuItems.Add(menuSep2)
        menuEdit.MenuItems.Add(menuSearch)
        Me.MainMenu1.MenuItems.Add(menuEdit)

        menu2SelAll = New ImageMenuItem("全て選択")
        menu2SelAll.Shortcut = Shortcut.CtrlA
        menu2SelAll.Image = ImageList1.Images(6)
        menu2Sep1 = New MenuItem("-")
        menu2Add = New ImageMenuItem("新規作成(&A)")
        menu2Add.Image = ImageList1.Images(2)
        menu2Edit = New ImageMenuItem("修正(&E)")
        menu2Edit.Image = ImageList1.Images(3)
        menu2Delete = New ImageMenuItem("削除(&D)")
        menu2Delete.Image = ImageList1.Images(4)
        menu2Sep2 = New MenuItem("-")
        menu2Search = New ImageMenuItem("検索(&F)")
        menu2Search.Image = ImageList1.Images(7)
        Me.ContextMenu1.MenuItems.Add(menu2SelAll)
        Me.ContextMenu1.MenuItems.Add(menu2Sep1)
        Me.ContextMenu1.MenuItems.Add(menu2Add)
        Me.ContextMenu1.MenuItems.Add(menu2Edit)
        Me.ContextMenu1.MenuItems.Add(menu2Delete)
        Me.ContextMenu1.MenuItems.Add(menu2Sep2)
        Me.ContextMenu1.MenuItems.Add(menu2Search)

        ' toolbarName2Set must run first to fill the toolbarName2 captions, which are indexed like
        ' the toolbar buttons.
        toolbarName2Set()
        For i = 0 To ToolBar1.Buttons.Count - 1
            ToolBar1.Buttons(i).Text = toolbarName2(i)
        Next
        ToolBar1.ButtonSize = New System.Drawing.Size(0, 0)
        Me.ToolBar1.Height = 40
        ToolBar1.ButtonSize = New System.Drawing.Size(16, 16)


        ' A missing address.txt just leaves the list empty; the first save creates it.
        s = System.IO.Path.Combine(execPath, "address.txt")
        If System.IO.File.Exists(s) = True Then

            ' Each line is "address,name" in code page 932, as menuSave writes it; empty lines and
            ' lines starting with "#" are skipped. The name is all that follows the first comma.
            objReader = New System.IO.StreamReader(s, System.Text.Encoding.GetEncoding(932))
            ListView1.BeginUpdate()
            ' w is the index of the row about to be added. It equals Items.Count because the list
            ' starts empty here, so Items(w) and the last item are the same row.
            w = 0
            Do While objReader.Peek > -1
                addQuery = objReader.ReadLine

                If addQuery <> "" And Mid(addQuery, 1, 1) <> "#" Then ' ヘッダ行＆空行
                    ' The limit of 2 keeps commas inside the name: "09012345678,A,B" gives address
                    ' "09012345678" and name "A,B".
                    ary1 = Split(addQuery, ",", 2)

                    ListView1.Items.Add(New ListViewItem(New String() {""}))
                    ListView1.Items(w).SubItems.Add(ary1(1))
                    ListView1.Items(w).SubItems.Add(ary1(0))

                    ' The type is worked out again from the address on every load, since the file
                    ' stores only address and name. Icon 8 marks cell, 9 marks email, and other
                    ' addresses get no icon.
                    st = addTypeGet(ary1(0))
                    If st = "cell" Then
                        ListView1.Items(w).SubItems.Add("cell")
                        ListView1.Items(ListView1.Items.Count - 1).ImageIndex = 8
                    ElseIf st = "email" Then
                        ListView1.Items(w).SubItems.Add("email")
                        ListView1.Items(ListView1.Items.Count - 1).ImageIndex = 9
                    Else
                        ListView1.Items(w).SubItems.Add("")
                    End If

                    w += 1
                End If
            Loop
            objReader.Close()
            ListView1.EndUpdate()
            If ListView1.Items.Count > 0 Then
                ListView1.Items(0).Selected = True
            End If
        End If

        '更新カウント表示
        StatusBarPanel2.Text = CStr(ListView1.Items.Count) & " 件" & "　　"

        ' Filling the list from the file does not count as a change.
        EditFlag = 0

    End Sub

    ''' <summary>
    ''' Runs before the window closes, while the rows are still there to be saved.
    ''' </summary>
    Private Sub frmAddEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim myResult As Integer
        If EditFlag = 1 Then
            ' Cancel keeps the window open and the changes unsaved. Otherwise the window closes
            ' once this handler returns.
            myResult = MsgBox("データが更新されています。" + Chr(13) + "保存しますか？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "確認")
            Select Case myResult
                ' The save runs synchronously and resets EditFlag, so the close goes ahead with
                ' the file already written.
                Case vbYes
                    '保存実行
                    menuSave_Click(sender, e)
                Case vbNo
                Case Else
                    e.Cancel = True
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Position, size and the name and address column widths are stored only in the normal window
    ''' state, so maximized or minimized bounds never replace the last normal ones.
    ''' </summary>
    Private Sub frmAddEdit_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        '終了時処理
        If Me.WindowState = FormWindowState.Normal Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressX", CStr(Me.Location.X))
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressY", CStr(Me.Location.Y))
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressHeight", CStr(Me.Height))
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressWidth", CStr(Me.Width))
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressCol1", CStr(Me.ListView1.Columns(1).Width))
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressCol2", CStr(Me.ListView1.Columns(2).Width))
        End If
    End Sub

    ''' <summary>
    ''' Imports the lines of a vCard file, read in code page 932, and appends cell numbers and mail
    ''' addresses as new rows, skipping any name and address pair already listed.
    ''' </summary>
    Private Sub menuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuOpen.Click
        Dim objReader As System.IO.StreamReader
        Dim addQuery As String, addName As String, addAddress As String
        Dim addWork(), addWork2() As Object
        Dim w As Integer, fname As String
        Dim xType As String
        Dim addRow As Boolean

        StatusBar1.Panels(0).Text = ""
        frm1.OpenFileDialog1.Filter = "vCardファイル (*.vcf)|*.vcf"
        ' Cancelling the file dialog leaves both the list and EditFlag unchanged.
        If frm1.OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        ' The list counts as changed as soon as a file is chosen, even if no row is imported.
        EditFlag = 1

        fname = frm1.OpenFileDialog1.FileName


        ListView1.BeginUpdate()

        objReader = New System.IO.StreamReader(fname, System.Text.Encoding.GetEncoding(932))

        Do While objReader.Peek > -1
            addQuery = objReader.ReadLine
            addRow = False
            ' Only lines with a colon are parsed. The text before the first colon is the property
            ' with its parameters, and the text between the first and second colon is the value.
            If addQuery <> "" And InStr(1, addQuery, ":") <> 0 Then ' 空行＆アドレス音声読み以外取り込み
                addWork = Split(addQuery, ":")
                xType = addWork(0)
                addAddress = addWork(1)
                ' The name comes from the N property only when it carries exactly this charset
                ' parameter. Its semicolon-separated parts are joined with no separator, so
                ' "A;B;;;" becomes "AB". addName keeps its value across lines, so each TEL or
                ' EMAIL line takes the name of the last N line before it.
                If xType.ToUpper = "N;CHARSET=SHIFT_JIS" Then
                    addWork2 = Split(addAddress, ";")
                    addName = ""
                    For w = 0 To UBound(addWork2, 1)
                        addName = addName + addWork2(w)
                    Next
                End If

                ' These property names are compared case-sensitively, and the two plain mail forms
                ' also need a non-empty value.
                If xType = "TEL;CELL" Then
                    addRow = True
                End If
                If xType = "EMAIL;INTERNET" And addAddress <> "" Then
                    addRow = True
                End If
                If xType = "EMAIL;CELL" And addAddress <> "" Then
                    addRow = True
                End If
                If xType = "TEL;PREF;CELL" Then
                    addRow = True
                End If
                If xType = "EMAIL;PREF;CELL" Then
                    addRow = True
                End If
                ' Any line whose value contains 090, 080 or 070 followed by eight digits is taken
                ' whatever its property, as with "TEL;HOME:09012345678".
                If Regex.IsMatch(addAddress, "090\d{8}", RegexOptions.Compiled) Or _
                    Regex.IsMatch(addAddress, "080\d{8}", RegexOptions.Compiled) Or _
                    Regex.IsMatch(addAddress, "070\d{8}", RegexOptions.Compiled) Then
                    addRow = True
                End If
                If addRow = True Then
                    Dim Itm As ListViewItem
                    ' The duplicate check needs both name and address to match exactly; the same
                    ' address under a different name is still added.
                    For Each Itm In ListView1.Items
                        If Itm.SubItems(1).Text = addName And Itm.SubItems(2).Text = addAddress Then
                            GoTo LOOP_NEXT
                        End If
                    Next
                    ' The fourth cell stores the type text so that sorting by the icon column can
                    ' group rows by kind.
                    Dim lvi As ListViewItem = ListView1.Items.Add(New ListViewItem(New String() {"", addName, addAddress, addTypeGet(addAddress)}))
                    If ListView1.Items.Count > 0 Then
                        Dim addType As String
                        addType = addTypeGet(addAddress)
                        If addType = "cell" Then
                            lvi.ImageIndex = 8
                        ElseIf addType = "email" Then
                            lvi.ImageIndex = 9
                        End If
                    End If
                End If
LOOP_NEXT:
            End If

        Loop

        objReader.Close()

        ListView1.EndUpdate()

        ' Selects and scrolls to the last row, which is the newest import whenever a row was
        ' added.
        If ListView1.Items.Count > 0 Then
            ListView1.Items(ListView1.Items.Count - 1).Selected = True
            ListView1.EnsureVisible(ListView1.Items.Count - 1)
        End If

        StatusBarPanel2.Text = CStr(ListView1.Items.Count) & " 件" & "　　"

    End Sub

    ''' <summary>
    ''' Writes each row as "address,name" with CRLF endings in code page 932, in the order the rows
    ''' appear, which is the form the Load handler reads back. The type column is not written.
    ''' </summary>
    Private Sub menuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSave.Click

        Dim strSendTo As String = ""
        Dim writeFile As System.IO.StreamWriter
        Dim fname As String
        StatusBar1.Panels(0).Text = ""
        Dim xItem As ListViewItem

        For Each xItem In ListView1.Items
            strSendTo += xItem.SubItems(2).Text & "," & xItem.SubItems(1).Text & vbCrLf
        Next

        fname = System.IO.Path.Combine(execPath, "address.txt")

        ' False makes the writer replace the file rather than append to it.
        writeFile = New System.IO.StreamWriter(fname, False, System.Text.Encoding.GetEncoding(932))
        writeFile.Write(strSendTo)
        writeFile.Close()

        EditFlag = 0

    End Sub

    ''' <summary>
    ''' Closing goes through the Closing handler, so unsaved changes still bring up the prompt.
    ''' </summary>
    Private Sub menuQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuQuit.Click

        StatusBar1.Panels(0).Text = ""
        Me.Close()

    End Sub

    ''' <summary>
    ''' Opens frmAddEdit2 in add mode with empty fields. The dialog returns its result through
    ''' addExecMode, addExecName and addExecAddress, and the mode "cancel" means nothing changes.
    ''' </summary>
    Private Sub menuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuAdd.Click, menu2Add.Click

        StatusBar1.Panels(0).Text = ""

        addExecMode = "add"
        addExecName = ""
        addExecAddress = ""

        Dim dlg As New frmAddEdit2

        dlg.ShowDialog(Me)

        If addExecMode = "cancel" Then
            Exit Sub
        End If

        EditFlag = 1


        Me.ListView1.BeginUpdate()

        Dim w As Integer
        ' Clears the old selection so that only the new row ends up selected and focused.
        For Each w In ListView1.SelectedIndices
            ListView1.Items(w).Selected = False
        Next
        Dim newItm As ListViewItem = Me.ListView1.Items.Add(New ListViewItem(New String() {"", addExecName, addExecAddress, addTypeGet(addExecAddress)}))
        newItm.Selected = True
        ListView1.EnsureVisible(newItm.Index)
        Dim xType As String
        ' Same classification and icon rule as in Load: 8 for cell, 9 for email, none otherwise.
        xType = addTypeGet(addExecAddress)
        If xType = "cell" Then
            newItm.ImageIndex = 8
        ElseIf xType = "email" Then
            newItm.ImageIndex = 9
        End If

        newItm.Focused = True
        Me.ListView1.EndUpdate()

        '更新カウント表示
        StatusBarPanel2.Text = CStr(ListView1.Items.Count) & " 件" & "　　"

    End Sub

    ''' <summary>
    ''' Opens frmAddEdit2 in edit mode, filled in from the focused row, then writes the returned
    ''' name and address back into that same row.
    ''' </summary>
    Private Sub menuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuEdit2.Click, menu2Edit.Click

        StatusBar1.Panels(0).Text = ""

        If ListView1.Items.Count = 0 Then
            Exit Sub
        End If

        ' Editing works on the focused row, not on the selection. With no focused row, as after load
        ' or import, the first selected row is taken; with none selected either, nothing is edited.
        If ListView1.FocusedItem Is Nothing Then
            If ListView1.SelectedItems.Count = 0 Then Exit Sub
            ListView1.SelectedItems(0).Focused = True
        End If
        addExecMode = "edit"
        addExecName = ListView1.FocusedItem.SubItems(1).Text
        addExecAddress = ListView1.FocusedItem.SubItems(2).Text

        Dim dlg As New frmAddEdit2

        ' The dialog sees the row's values only through addExecName and addExecAddress.
        dlg.ShowDialog(Me)

        If addExecMode = "cancel" Then
            Exit Sub
        End If

        EditFlag = 1

        Me.ListView1.BeginUpdate()

        Dim w As Integer
        For Each w In ListView1.SelectedIndices
            ListView1.Items(w).Selected = False
        Next

        ' FocusedItem is still the row being edited, since the deselect loop above does not move
        ' focus.
        Dim objItem As ListViewItem = ListView1.FocusedItem
        objItem.SubItems(1).Text = addExecName
        objItem.SubItems(2).Text = addExecAddress
        objItem.Selected = True
        objItem.Focused = True
        ListView1.EnsureVisible(objItem.Index)
        Dim xType As String
        xType = addTypeGet(addExecAddress)
        ' Type and icon are worked out again because the address may have changed kind; ImageIndex
        ' -1 removes the icon when the new address is neither cell nor email.
        objItem.SubItems(3).Text = xType
        If xType = "cell" Then
            objItem.ImageIndex = 8
        ElseIf xType = "email" Then
            objItem.ImageIndex = 9
        Else
            objItem.ImageIndex = -1
        End If


        Me.ListView1.EndUpdate()

    End Sub

    ''' <summary>
    ''' Removes every selected row, then selects the row that now sits where the first selected one
    ''' was, or the last row if that position is past the end.
    ''' </summary>
    Private Sub menuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDelete.Click, menu2Delete.Click
        Dim delIndex As Integer
        Dim larg As Integer

        StatusBar1.Panels(0).Text = ""

        ' Only the first selected index is kept: with rows 1 and 2 of five selected, delIndex is
        ' 1. With nothing selected it stays 0.
        For Each larg In ListView1.SelectedIndices
            If larg > 0 Then
                delIndex = larg
            Else
                delIndex = 0
            End If
            Exit For
        Next

        Me.ListView1.BeginUpdate()

        Dim litem As ListViewItem
        For Each litem In ListView1.SelectedItems
            ' EditFlag is raised only when at least one row is actually removed.
            EditFlag = 1
            ListView1.Items.Remove(litem)
        Next

        ListView1.Select()
        Me.ListView1.EndUpdate()

        ' Clamps to the new last row: deleting rows 3 and 4 of five leaves three rows, so delIndex
        ' 3 becomes 2. With every row gone, the count check below skips the reselect.
        If delIndex >= (ListView1.Items.Count - 1) Then
            delIndex = ListView1.Items.Count - 1
        End If
        If ListView1.Items.Count > 0 Then
            ListView1.Items(delIndex).Selected = True
            ListView1.Items(delIndex).Focused = True
            ListView1.Focus()
            ListView1.EnsureVisible(ListView1.SelectedItems.Item(0).Index)

        End If

        '更新カウント表示
        StatusBarPanel2.Text = CStr(ListView1.Items.Count) & " 件" & "　　"

    End Sub

    ''' <summary>
    ''' Opens frmAddSearch modally; nothing here reads a result from it.
    ''' </summary>
    Private Sub menuSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSearch.Click, menu2Search.Click

        Dim dlg As New frmAddSearch

        dlg.ShowDialog(Me)


    End Sub

    ''' <summary>
    ''' Selects every row and gives the list focus, so keyboard actions such as Delete then apply to
    ''' all rows.
    ''' </summary>
    Private Sub menu2SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2SelAll.Click
        Dim litem As ListViewItem
        For Each litem In ListView1.Items
            litem.Selected = True
        Next
        ListView1.Select()
    End Sub


    ''' <summary>
    ''' Dispatches by button position: 1 import, 2 save, 4 add, 5 edit, 6 delete, 8 search. Other
    ''' positions do nothing, so reordering the buttons means updating these cases.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 1
                menuOpen_Click(sender, e)
            Case 2
                menuSave_Click(sender, e)
            Case 4
                menuAdd_Click(sender, e)
            Case 5
                menuEdit_Click(sender, e)
            Case 6
                menuDelete_Click(sender, e)
            Case 8
                menuSearch_Click(sender, e)
        End Select

    End Sub

    Private Sub ListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown
        Select Case e.KeyCode

            Case Keys.Delete
                menuDelete_Click(sender, e)

            ' F3 steps selIndex through the current selection and moves focus and scroll to the
            ' next selected row. Past the last selected row it stops without wrapping; selIndex is
            ' only incremented here.
            Case Keys.F3
                selIndex += 1
                If selIndex >= ListView1.SelectedItems.Count Then
                    Exit Sub
                End If
                ListView1.EnsureVisible(ListView1.SelectedIndices(selIndex))
                ListView1.SelectedItems(selIndex).Focused = True

            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Sorts by copying all rows into ListView2, letting its ListViewItemSorter put them in order,
    ''' then rebuilding ListView1 from the sorted copy. ListView1 itself stays unsorted, so its item
    ''' order is what menuSave writes, which is why a sort counts as a change.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick

        Dim item As ListViewItem
        Dim newItem As ListViewItem
        Dim colIndex As Integer

        StatusBar1.Panels(0).Text = ""
        Cursor.Current = Cursors.WaitCursor

        Me.Refresh()

        Me.ListView2.Items.Clear()
        For Each item In Me.ListView1.Items
            newItem = Me.ListView2.Items.Add(New ListViewItem(New String() {item.SubItems(0).Text, item.SubItems(1).Text, item.SubItems(2).Text, item.SubItems(3).Text}))
            newItem.ImageIndex = item.ImageIndex
        Next

        colIndex = e.Column

        ' Clicking the same column again flips the order, while a new column starts ascending:
        ' clicking name, name, then address gives name ascending, name descending, then address
        ' ascending.
        If intPrevSortColumn = colIndex Then
            Select Case Me.ListView2.Sorting
                Case System.Windows.Forms.SortOrder.Ascending
                    Me.ListView2.Sorting = System.Windows.Forms.SortOrder.Descending
                Case System.Windows.Forms.SortOrder.Descending
                    Me.ListView2.Sorting = System.Windows.Forms.SortOrder.Ascending
            End Select
        Else
            Me.ListView2.Sorting = System.Windows.Forms.SortOrder.Ascending
            intPrevSortColumn = colIndex
        End If
        intPrevSorting = Me.ListView2.Sorting
        ' Column 0 shows only the icon, so clicking it sorts by the hidden type text in subitem 3.
        ' Assigning ListViewItemSorter makes ListView2 re-sort with the new comparer before its
        ' items are copied back.
        Select Case colIndex
            Case 0 '√   
                Me.ListView2.ListViewItemSorter = New SortComparer(3, SortComparer.DataTypeEnum.String, Me.ListView2.Sorting)

            Case 1  ' 氏名
                Me.ListView2.ListViewItemSorter = New SortComparer(1, SortComparer.DataTypeEnum.String, Me.ListView2.Sorting)

            Case 2   ' アドレス
                Me.ListView2.ListViewItemSorter = New SortComparer(2, SortComparer.DataTypeEnum.String, Me.ListView2.Sorting)
        End Select

        Me.ListView1.BeginUpdate()
        Me.ListView1.Items.Clear()
        For Each item In Me.ListView2.Items
            newItem = Me.ListView1.Items.Add(New ListViewItem(New String() {item.SubItems(0).Text, item.SubItems(1).Text, item.SubItems(2).Text, item.SubItems(3).Text}))
            newItem.ImageIndex = item.ImageIndex
        Next
        Me.ListView1.EndUpdate()
        ' The selection goes back to the first row because the rebuilt items are new objects.
        If ListView1.Items.Count > 0 Then
            Me.ListView1.Items(0).Selected = True
            Me.ListView1.Items(0).Focused = True
        End If

        EditFlag = 1

    End Sub

    ''' <summary>
    ''' Double-clicking a row edits it, using the row that the click focused.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        menuEdit_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Status-bar help while hovering. Index is the item's position within the File menu as added
    ''' in Load: 0 import, 1 save, 2 separator, 3 close.
    ''' </summary>
    Private Sub menufile_select(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuOpen.Select, menuQuit.Select, menuSave.Select, menuSep1.Select
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 0
                StatusBar1.Panels(0).Text = "vCard形式のアドレス帳をインポートします"
            Case 1
                StatusBar1.Panels(0).Text = "アドレス情報をファイルに保存します"
            Case 2
                StatusBar1.Panels(0).Text = ""
            Case 3
                StatusBar1.Panels(0).Text = "アドレス帳を閉じます"
        End Select

    End Sub
    ''' <summary>
    ''' Index follows the order the Edit menu is built in Load: 0 add, 1 edit, 2 delete, 3
    ''' separator, 4 search.
    ''' </summary>
    Private Sub menuedit_select(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuAdd.Select, menuDelete.Select, menuEdit2.Select, menuSearch.Select, menuSep2.Select
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 0
                StatusBar1.Panels(0).Text = "アドレス情報を１件新規に作成します"
            Case 1
                StatusBar1.Panels(0).Text = "現在選択中のアドレス情報を編集します"
            Case 2
                StatusBar1.Panels(0).Text = "現在選択中のアドレス情報を削除します"
            Case 3
                StatusBar1.Panels(0).Text = ""
            Case 4
                StatusBar1.Panels(0).Text = "アドレスを検索します"
        End Select
    End Sub
    ''' <summary>
    ''' Hovering a top-level menu clears the help text left over from an earlier item.
    ''' </summary>
    Private Sub menu_Clear(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuEdit.Select, menuFile.Select
        StatusBar1.Panels(0).Text = ""
    End Sub

    Private Function addTypeGet(ByVal parAddress As String) As String

        Dim xType As String = ""


        If Regex.IsMatch(parAddress, "090\d{8}", RegexOptions.Compiled) Or _
            Regex.IsMatch(parAddress, "080\d{8}", RegexOptions.Compiled) Or _
            Regex.IsMatch(parAddress, "070\d{8}", RegexOptions.Compiled) Then
            xType = "cell"
        Else
            If Regex.IsMatch(parAddress, "(([\w|\!\#\$\%\'\=\-\^\`\\\|\~\[\{\]\}\+\*\.\?\/]+)\@(\w+([-.]\w+)*\.\w+([-.]\w+)*))", RegexOptions.Compiled) Then
                ' The domain tests are plain substring checks on the whole address, not only on
                ' the part after the @.
                If InStr(parAddress, "docomo.ne.jp") > 0 Then
                    xType = "cell"
                ElseIf InStr(parAddress, "ezweb.ne.jp") > 0 Then
                    xType = "cell"
                ElseIf InStr(parAddress, "vodafone.ne.jp") > 0 Then
                    xType = "cell"
                ElseIf InStr(parAddress, "softbank.ne.jp") > 0 Then
                    xType = "cell"
                Else
                    xType = "email"
                End If
            End If
        End If
        Return (xType)

    End Function

End Class
