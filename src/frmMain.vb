' Main window that takes an input selection, an output folder and a phone model, then converts
' vMessage (.vmg) files into mail text. Output is either one .eml file per message, or every
' message appended to VMGtoEML.txt followed by a user-chosen separator line. Load restores the
' window position and options from the registry (writing defaults on first run) and builds the
' menus; Closed saves the position and the model code. menuOpen_Click or a drop on Txt_input sets
' openMode and FileTbl, and Button3_Click then checks the fields, loads the address book through
' AddressOpen, creates the attachment folder and, in "ve" mode, runs Exec_ve. Exec_ve gathers each
' message's lines, lets the basp21 object parse them through temp.tmp, then rewrites From, To and
' Subject before writing.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Reflection
Imports System.IO
Imports System.Text

Partial Public Class frmMain

    '外部から変更不可
    Private FileCount As Integer
    ''' <summary>
    ''' "e" writes one .eml file per message, "c" appends every message to VMGtoEML.txt;
    ''' Button3_Click sets it from Option1 before each run.
    ''' </summary>
    Private EditMode As String
    ''' <summary>
    ''' Separator text from Text1, written on its own line after each message in "c" mode.
    ''' </summary>
    Private CustomMoji As String
    ''' <summary>
    ''' "folder" or "file". menuOpen_Click sets it; a drop of files onto Txt_input sets "file".
    ''' </summary>
    Private openMode As String
    ''' <summary>
    ''' Full paths that Exec_ve converts, filled either by GetAllFiles or by copying FileTbl;
    ''' Exec_ve clears it again before filling, so earlier contents never carry over into a run.
    ''' </summary>
    Private fileNameArray As New ArrayList
    ''' <summary>
    ''' Set from Txt_output at the start of Exec_ve and later passed to Process.Start by
    ''' Button3_Click to open the output folder.
    ''' </summary>
    Private outFolder As String

    ''' <summary>
    ''' InitializeComponent must run first because MenuBuild, called from Load, reads ImageList1 and
    ''' adds to MainMenu1.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Startup order matters: paths and ExecMode first, then MenuBuild, because the model check
    ''' marks set further down belong to menu items that MenuBuild creates.
    ''' </summary>
    Private Sub frmMain_Load( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
    ) Handles MyBase.Load
        ' AttachFolderPath is where ReadMail in Exec_ve drops attachments; Button3_Click creates
        ' it before a run and deletes it afterwards.
        execPath = Application.StartupPath
        AttachFolderPath = System.IO.Path.Combine(execPath, "attach")
        ' "ve" matches menuVtoE.Checked = True in MenuBuild, so mode and check mark agree at
        ' start.
        ExecMode = "ve"
        ' Must come before the Select Case below; until MenuBuild runs, menuSharp and the other
        ' model items are Nothing.
        Call MenuBuild()

        '設定を読み出す
        optX = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Settings", "MainX", "")
        ' Both values are strings; Option Strict Off converts them to Integer when the Point is
        ' built. Closed writes them.
        optY = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Settings", "MainY", "")
        ' Manual keeps the start position from moving the restored place.
        If optX <> "" Then Me.StartPosition = FormStartPosition.Manual : Me.Location = New Point(optX, optY)

        ' Each read returns "" for a key that was never saved.
        optAddressEdit = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "AddressEdit", "")
        optSubjectEdit = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "SubjectEdit", "")
        optSubjectType = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "SubjectType", "")
        optSubjectByte = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "SubjectByte", "")
        optFolderGene = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "FolderGene", "")
        optFolderPath = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "FolderPath", "")
        '決定した設定を保存
        If optAddressEdit = "" Then
            optAddressEdit = "1"
            optSubjectEdit = "1"
            optSubjectType = "2"
            optSubjectByte = "10"
            optFolderGene = "1"
            optFolderPath = ""
            Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "AddressEdit", optAddressEdit)
            Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "SubjectEdit", optSubjectEdit)
            Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "SubjectType", optSubjectType)
            Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "SubjectByte", optSubjectByte)
            Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "FolderGene", optFolderGene)
            Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "FolderPath", optFolderPath)
        End If

        '設定を読み出す
        optModelCode = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "ModelCode", "")
        If optModelCode = "" Then
            optModelCode = "SH"
            Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "ModelCode", optModelCode)
        End If
        '機種設定
        ModelCode = optModelCode
        ' Sets exactly one model check mark. An unknown stored code falls back to "SH", and Closed
        ' then saves that in its place.
        Select Case ModelCode
            Case "SH"
                menuSharp.Checked = True
                menuSharp3G.Checked = False
                menuSanyo.Checked = False
                menuToshiba.Checked = False
            Case "SH3G"
                menuSharp.Checked = False
                menuSharp3G.Checked = True
                menuSanyo.Checked = False
                menuToshiba.Checked = False
            Case "SA"
                menuSharp.Checked = False
                menuSharp3G.Checked = False
                menuSanyo.Checked = True
                menuToshiba.Checked = False
            Case "TO"
                menuSharp.Checked = False
                menuSharp3G.Checked = False
                menuSanyo.Checked = False
                menuToshiba.Checked = True
            Case Else
                ModelCode = "SH"
                menuSharp.Checked = True
                menuSharp3G.Checked = False
                menuSanyo.Checked = False
                menuToshiba.Checked = False
        End Select

        Me.Text = "VMGtoEML"

        '出力先設定
        If optFolderPath <> "" Then
            If optFolderGene = "0" Then
                Txt_output.Text = optFolderPath
            Else
                Txt_output.Text = System.IO.Path.Combine(optFolderPath, "VMGtoEML")
            End If
        End If
        '添付ファイル情報処理
        bobj = CreateObject("basp21")
    End Sub

    ''' <summary>
    ''' The position is saved only for a normal or maximized window, since a minimized form does not
    ''' report a usable restore position. ModelCode is saved in every case.
    ''' </summary>
    Private Sub frmMain_Closed( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
    ) Handles MyBase.Closed
        If Me.WindowState <> FormWindowState.Minimized Then
            Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Settings", "MainX", CStr(Me.Location.X))
            Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Settings", "MainY", CStr(Me.Location.Y))
        End If
        ' The model menu handlers change ModelCode only in memory, so this is where a model choice
        ' is kept for the next start.
        Call SaveSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "ModelCode", ModelCode)
    End Sub

    ''' <summary>
    ''' These WithEvents fields are assigned in MenuBuild, not by the designer; the Handles clauses
    ''' below attach when each field is assigned.
    ''' </summary>
    Friend WithEvents menuFile As System.Windows.Forms.MenuItem
    Friend WithEvents menuExec As System.Windows.Forms.MenuItem
    Friend WithEvents menuAddress As System.Windows.Forms.MenuItem
    Friend WithEvents menuModel As System.Windows.Forms.MenuItem
    Friend WithEvents menuOption As System.Windows.Forms.MenuItem
    Friend WithEvents menuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents menuOpen As ImageMenuItem
    Friend WithEvents menuSave As ImageMenuItem
    Friend WithEvents menuExit As ImageMenuItem
    Friend WithEvents menuVtoE As ImageMenuItem
    Friend WithEvents menuEtoV As ImageMenuItem
    Friend WithEvents menuAddEdit As ImageMenuItem
    Friend WithEvents menuSharp As ImageMenuItem
    Friend WithEvents menuSharp3G As ImageMenuItem
    Friend WithEvents menuSanyo As ImageMenuItem
    Friend WithEvents menuToshiba As ImageMenuItem
    Friend WithEvents menuSetting As ImageMenuItem
    Friend WithEvents menuHelp2 As ImageMenuItem
    Friend WithEvents menuVersion As ImageMenuItem

    ''' <summary>
    ''' Creates every menu item and attaches the groups to MainMenu1. The ImageList1 indexes used
    ''' are: 0 open, 1 output folder, 2 exit, 3 address edit, 4 settings, 5 version, 6 readme.
    ''' Reordering the image list changes the icons to match.
    ''' </summary>
    Private Sub MenuBuild()
        ' メニューの構成
        ' [ファイル]
        '   +- 入力ファイルを選択
        '   +- 出力フォルダを選択
        '   +- -------------------
        '   +- 終了
        ' [アドレス帳]
        '   +- 編集
        ' [機種設定]
        '   +- SHARP系
        '   +- SHARP系(3G)
        '   +- SANYO系
        '   +- TOSHIBA系
        ' [オプション]
        '   +- 環境設定
        ' [ヘルプ]
        '   +- Readme
        '   +- バージョン情報

        ' メニューコントロールを操作し
        ' まず標準のメインメニューを定義
        ' 共通親の作成と、その内容を生成
        menuFile = New MenuItem("ファイル(&F)")
        menuExec = New MenuItem("実行(&R)")
        menuAddress = New MenuItem("アドレス帳(&A)")
        menuModel = New MenuItem("機種設定(&M)")
        menuOption = New MenuItem("オプション(&O)")
        menuHelp = New MenuItem("ヘルプ(&H)")

        '「ファイル」メニュー群
        menuOpen = New ImageMenuItem("入力ファイルを選択(&I)...")
        menuOpen.Shortcut = Shortcut.CtrlI
        ' アイコンを設定する
        menuOpen.Image = ImageList1.Images(0)
        menuSave = New ImageMenuItem("出力フォルダを選択(&O)...")
        menuSave.Image = ImageList1.Images(1)
        menuSave.Shortcut = Shortcut.CtrlO
        menuExit = New ImageMenuItem("終了(&X)")
        menuExit.Image = ImageList1.Images(2)
        menuFile.MenuItems.Add(menuOpen)
        menuFile.MenuItems.Add(menuSave)
        ' A MenuItem whose text is "-" is drawn as a separator line.
        menuFile.MenuItems.Add(New MenuItem("-"))
        menuFile.MenuItems.Add(menuExit)
        MainMenu1.MenuItems.Add(menuFile)

        '「実行」メニュー群
        menuVtoE = New ImageMenuItem("VMG → EML(&V)")
        ' Matches ExecMode "ve" set in Load; menuVtoE_Click and menuEtoV_Click keep the pair
        ' exclusive after that.
        menuVtoE.Checked = True
        menuEtoV = New ImageMenuItem("EML → VMG(&E)")

        '「アドレス帳」メニュー群
        menuAddEdit = New ImageMenuItem("編集(&E)...")
        menuAddEdit.Image = ImageList1.Images(3)
        menuAddress.MenuItems.Add(menuAddEdit)
        MainMenu1.MenuItems.Add(menuAddress)

        '「機種設定」メニュー群
        menuSharp = New ImageMenuItem("SHARP系")
        menuSharp3G = New ImageMenuItem("SHARP系(3G)")
        menuSanyo = New ImageMenuItem("SANYO系")
        menuToshiba = New ImageMenuItem("TOSHIBA系")
        menuModel.MenuItems.Add(menuSharp)
        menuModel.MenuItems.Add(menuSharp3G)
        menuModel.MenuItems.Add(menuSanyo)
        menuModel.MenuItems.Add(menuToshiba)
        MainMenu1.MenuItems.Add(menuModel)

        '「オプション」メニュー群
        menuSetting = New ImageMenuItem("環境設定(&S)...")
        menuSetting.Image = ImageList1.Images(4)
        menuOption.MenuItems.Add(menuSetting)
        MainMenu1.MenuItems.Add(menuOption)

        '「ヘルプ」メニュー群
        menuHelp2 = New ImageMenuItem("ReadMe(&R)...")
        menuHelp2.Image = ImageList1.Images(6)
        menuVersion = New ImageMenuItem("バージョン情報(&V)")
        menuVersion.Image = ImageList1.Images(5)
        menuHelp.MenuItems.Add(menuHelp2)
        menuHelp.MenuItems.Add(menuVersion)
        MainMenu1.MenuItems.Add(menuHelp)
    End Sub

    ''' <summary>
    ''' Asks whether to take a whole folder or pick files. The default button is No, so a plain
    ''' Enter leads to the file dialog. Yes sets openMode to "folder", and Exec_ve later scans that
    ''' folder for *.vmg. No sets "file", and the dialog result goes into FileTbl.
    ''' </summary>
    Private Sub menuOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuOpen.Click
        Dim ans As Integer

        If ExecMode = "ve" Then
            ans = MessageBox.Show("フォルダを指定して、その中の全てのvmgファイルを取り込みますか？　　" & vbCrLf & "（『いいえ』を選択した場合、大量のファイルは取り込めない場合があります。）　　", "質問", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        Else
            ans = MessageBox.Show("フォルダを指定して、その中の全てのemlファイルを取り込みますか？　　" & vbCrLf & "（『いいえ』を選択した場合、大量のファイルは取り込めない場合があります。）　　", "質問", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        End If

        ' A Yes/No box returns only those two results, so openMode is always set before the branch
        ' below.
        Select Case ans
            Case System.Windows.Forms.DialogResult.Yes
                openMode = "folder"
            Case System.Windows.Forms.DialogResult.No
                openMode = "file"
        End Select

        fileNameArray.Clear()

        If openMode = "folder" Then
            FolderBrowserDialog1.Description = "フォルダを選択して下さい。"
            FolderBrowserDialog1.ShowNewFolderButton = False
            ' On Cancel the method leaves with openMode already changed but Txt_input as it was.
            If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            Txt_input.Text = FolderBrowserDialog1.SelectedPath
        Else
            OpenFileDialog1.Title = "ファイルを開く"
            ' Multi-select is turned on for .vmg and .eml; the all-files filter leaves Multiselect
            ' as it was last set.
            If ExecMode = "ve" Then
                OpenFileDialog1.Filter = "vMessageファイル (*.vmg)|*.vmg"
                OpenFileDialog1.Multiselect = True
            ElseIf Option1.Checked Then
                OpenFileDialog1.Filter = "(*.eml)|*.eml"
                OpenFileDialog1.Multiselect = True
            Else
                OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*"
            End If
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            ' Repaints the form where the dialog covered it.
            Me.Refresh()

            ' One file gives UBound 0, and Txt_input shows its full path. With three files, UBound
            ' is 2, FileCount is 2, and Txt_input shows the folder of the first file.
            FileTbl = OpenFileDialog1.FileNames
            If UBound(FileTbl) = 0 Then
                FileCount = 0
                Txt_input.Text = OpenFileDialog1.FileName
            Else
                FileCount = UBound(FileTbl)
                Txt_input.Text = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same subfolder rule as Load: the chosen folder itself when optFolderGene is 0,
    ''' otherwise a VMGtoEML subfolder inside it.
    ''' </summary>
    Private Sub menuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSave.Click
        FolderBrowserDialog1.Description = "出力先フォルダを選択して下さい。"
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' Guards against an empty selection that is not reported as Cancel.
        If Len(FolderBrowserDialog1.SelectedPath) = 0 Then Exit Sub
        ' The option string is compared with a number under Option Strict Off, so a stored "0"
        ' matches.
        If optFolderGene = 0 Then
            Txt_output.Text = FolderBrowserDialog1.SelectedPath
        Else
            Txt_output.Text = System.IO.Path.Combine(FolderBrowserDialog1.SelectedPath, "VMGtoEML")
        End If
    End Sub

    ''' <summary>
    ''' Close raises Closed, which saves the position and model, before Application.Exit ends the
    ''' message loop.
    ''' </summary>
    Private Sub menuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuExit.Click
        Me.Close()
        System.Windows.Forms.Application.Exit()
    End Sub

    ''' <summary>
    ''' Clears Txt_input because files chosen for one direction do not fit the other; Frame1 is
    ''' relabelled to match the direction.
    ''' </summary>
    Private Sub menuVtoE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuVtoE.Click
        ExecMode = "ve"
        menuVtoE.Checked = True
        menuEtoV.Checked = False
        Frame1.Text = "出力形式"
        Txt_input.Text = ""
    End Sub

    Private Sub menuEtoV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuEtoV.Click
        ExecMode = "ev"
        menuEtoV.Checked = True
        menuVtoE.Checked = False
        Frame1.Text = "入力形式"
        Txt_input.Text = ""
    End Sub

    Private Sub menuAddEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuAddEdit.Click
        Dim dlg As New frmAddEdit
        dlg.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Each model handler sets one check mark and ModelCode. At END:VBODY, Exec_ve adds missing
    ''' From/To for "SA", "TO" and "SH3G" only on SMS messages, and for "SH" whenever a vCard
    ''' address was found.
    ''' </summary>
    Private Sub menuSharp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSharp.Click
        menuSharp.Checked = True
        menuSharp3G.Checked = False
        menuSanyo.Checked = False
        menuToshiba.Checked = False
        ModelCode = "SH"
    End Sub

    Private Sub menuSharp3G_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSharp3G.Click
        menuSharp.Checked = False
        menuSharp3G.Checked = True
        menuSanyo.Checked = False
        menuToshiba.Checked = False
        ModelCode = "SH3G"
    End Sub

    Private Sub menuSanyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSanyo.Click
        menuSharp.Checked = False
        menuSharp3G.Checked = False
        menuSanyo.Checked = True
        menuToshiba.Checked = False
        ModelCode = "SA"
    End Sub

    Private Sub menuToshiba_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuToshiba.Click
        menuSharp.Checked = False
        menuSharp3G.Checked = False
        menuSanyo.Checked = False
        menuToshiba.Checked = True
        ModelCode = "TO"
    End Sub

    Private Sub menuSetting_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSetting.Click
        Dim dlg As New frmOption
        dlg.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Process.Start opens readme.txt next to the executable in the program associated with .txt
    ''' files.
    ''' </summary>
    Private Sub menuHelp2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuHelp2.Click
        Dim filePath As String
        filePath = System.IO.Path.Combine(execPath, "readme.txt")
        System.Diagnostics.Process.Start(filePath)
    End Sub

    Private Sub menuVersion_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuVersion.Click
        Dim dlg As New frmAbout
        dlg.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Option1 selects one-file-per-message output, so the separator box Text1 is greyed out. In
    ''' "ev" mode the input is cleared, because the accepted file type changes with this choice.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        If Option1.Checked Then
            If ExecMode = "ev" Then Txt_input.Text = ""
            If Option1.Checked Then
                Text1.BackColor = System.Drawing.SystemColors.Control
                Text1.Enabled = False
            Else
                Text1.BackColor = System.Drawing.SystemColors.Window
                Text1.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of Option1: enables Text1 so a separator can be typed. It acts only when this
    ''' button becomes checked.
    ''' </summary>
    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        If Option2.Checked Then
            If ExecMode = "ev" Then Txt_input.Text = ""
            If Option2.Checked Then
                Text1.BackColor = System.Drawing.SystemColors.Window
                Text1.Enabled = True
            Else
                Text1.BackColor = System.Drawing.SystemColors.Control
                Text1.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The buttons reuse the menu handlers, so both paths share the same dialogs and state changes.
    ''' </summary>
    Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click
        Call menuOpen_Click(eventSender, eventArgs)
    End Sub

    Private Sub Button2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button2.Click
        Call menuSave_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' The run sequence is: check inputs, pick the edit mode, make the output folder, load the
    ''' address book, make the attachment folder, convert, remove the attachment folder, then open
    ''' the output. Any runtime error jumps to ERH.
    ''' </summary>
    Private Sub Button3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button3.Click
        On Error GoTo ERH
        If Txt_input.Text = "" Then
            MessageBox.Show("入力ファイルを選択して下さい。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If Txt_output.Text = "" Then
            MessageBox.Show("出力先フォルダを選択して下さい。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' CustomMoji is taken only in "c" mode; in "e" mode it keeps its last value but is not
        ' written.
        If Option1.Checked Then
            EditMode = "e"
        Else
            EditMode = "c"
            CustomMoji = Text1.Text
        End If
        ' Catches an empty separator, which would make appended messages run together with only a
        ' blank line between them.
        If EditMode = "c" And Text1.Text = "" Then
            MessageBox.Show("区切り文字を指定して下さい。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If (Not System.IO.Directory.Exists(Txt_output.Text)) Then
            MkDir(Txt_output.Text)
        End If
        ' Must run before Exec_ve: it fills AddressTbl and NameTbl, and it may set optAddressEdit
        ' to "0" when address.txt is missing, which turns off name replacement.
        Call AddressOpen()
        ' ReadMail is given this folder as the destination for extracted attachments, so it has to
        ' exist first.
        If (Not System.IO.Directory.Exists(AttachFolderPath)) Then
            MkDir(AttachFolderPath)
        End If

        If ExecMode = "ve" Then
            Call Exec_ve()
        End If

        ' Removes the folder and everything ReadMail extracted into it; attachments are not kept
        ' in the output.
        If System.IO.Directory.Exists(AttachFolderPath) Then
            System.IO.Directory.Delete(AttachFolderPath, True)
        End If
        ' outFolder is set only in Exec_ve, from Txt_output.
        System.Diagnostics.Process.Start(outFolder)
        Exit Sub
ERH:
        ' The message starts from the runtime's own description, which is replaced by fixed text
        ' for codes 76 and 53. A retry line is then added to either.
        If Err.Number <> 0 Then
            ERRSTR = Err.Description & Chr(13)
            Select Case Err.Number
                ' 76 and 53 are the VB runtime codes for path not found and file not found.
                Case 76
                    ERRSTR = "出力先のパスが見つかりません！" & Chr(13)
                Case 53
                    ERRSTR = "入力ファイルが見つかりません！" & Chr(13)
                Case Else
            End Select
            ERRSTR = ERRSTR & "確認してもう一度やり直してください。　　"
            MessageBox.Show(ERRSTR, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    'VMG-->EML形式の変換
    '解釈→添付ファイルをコピー
    Private Sub Exec_ve()
        ' Works in two passes over the chosen files: the first counts lines to scale the progress
        ' bar, the second converts each BEGIN:VMSG block. A block's lines gather in cEML until
        ' END:VBODY. The block is then written to temp.tmp and parsed by ReadMail to build a file
        ' name, then re-read line by line so From, To and Subject can be rewritten.
        Dim i As Integer
        ' NowProgress counts lines over all files and is never reset between files. With three
        ' files of 200 lines, TotalLines is 600; 350 lines in, the bar shows Int(58.33) = 58.
        ' LastProgress limits repaints to changes in that percentage.
        Dim LastProgress, NowProgress As Long
        Dim TotalLines As Long
        Dim flgAttach As Boolean
        Dim flgDigest As Boolean
        ' Counts BEGIN:VCARD lines in the current message: the first vCard supplies the sender
        ' (cFROM), the second the recipient (cTO).
        Dim flgVCard As Integer
        ' True once the message has its own Message-Id line; otherwise one is made from the output
        ' file name.
        Dim flgMsgId As Boolean
        ' Set by the first "to: " line so that later "to: " lines of the same message are left out
        ' of cEML.
        Dim flgAddTo As Boolean
        Dim flgSubject As Boolean
        Dim flgBody As Boolean
        ' Set from an X-IRMC-TYPE:SMS line; for the "SA", "TO" and "SH3G" models it decides
        ' whether headers are filled in.
        Dim flgIrmcSms As Boolean
        Dim FileNow As Integer
        Dim vmgFileName As String
        Dim cEMLFile As String
        Dim objTempFile As String
        Dim tmpTime As Date
        Dim ans As Integer
        Dim mailItems As Object
        Dim subjectItems As Object
        Dim bodyItems As Object
        Dim headerItems As Object
        Dim lineItems As Object
        Dim toItems As Object
        Dim receivedItems As Object
        Dim cReceived As Object
        Dim cEML As String
        Dim errMsg As String
        Dim cColumn1 As String
        Dim cOneLine1 As String
        Dim cOneLine2 As String
        Dim tmpToLine As String
        Dim bodyHead As String
        Dim cCharSet As String
        Dim cFROM As String
        Dim cTO As String
        Dim cSubject As String
        Dim cVSMSBODY As String
        Dim cTime As String
        Dim cFROMADDRESS As String
        Dim cFileNameTmp As String
        Dim cFileNameTmp2 As String
        Dim cIRMCTYPE As String
        Dim cHeaderName As String
        Dim cSavedSubject As String
        Dim cNewSubject As String
        Dim cAddress As String
        Dim cName As String
        Dim tmpOneLine As String
        Dim tmpOneLine2 As String
        Dim TempCount As Integer
        Dim AddrCount As Integer
        Dim objWriter1 As System.IO.StreamWriter
        Dim objWriter2 As System.IO.StreamWriter
        Dim tempWriter As System.IO.StreamWriter
        Dim objWriter3 As System.IO.StreamWriter
        Dim objWriter4 As System.IO.StreamWriter
        Dim objCountReader As System.IO.StreamReader
        Dim objReader1 As System.IO.StreamReader
        Dim objReader2 As System.IO.StreamReader
        Dim objTempFileDelete As System.IO.FileInfo

        On Error GoTo ERH

        outFolder = Txt_output.Text

        ' In "c" mode the shared output file is prepared once per run. It is created empty if
        ' missing; if it exists, Yes keeps it for appending, No empties it, and Cancel stops
        ' before any progress window opens.
        If EditMode = "c" Then
            cEMLFile = System.IO.Path.Combine(outFolder, "VMGtoEML.txt")
            If (Not System.IO.File.Exists(cEMLFile)) Then
                objWriter1 = New System.IO.StreamWriter(cEMLFile, False, System.Text.Encoding.GetEncoding(932))
                objWriter1.Write("")
                objWriter1.Close()
            Else
                ans = MessageBox.Show("出力ファイルが既に存在します。追加モードで実行しますか？" & vbCrLf & "　（『いいえ』を選択した場合、現在の内容は完全に失われます。）　　", "質問", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Select Case ans
                    Case System.Windows.Forms.DialogResult.No
                        objWriter2 = New System.IO.StreamWriter(cEMLFile, False, System.Text.Encoding.GetEncoding(932))
                        objWriter2.Write("")
                        objWriter2.Close()
                    Case System.Windows.Forms.DialogResult.Cancel
                        Exit Sub
                End Select
            End If
        End If
        Cursor.Current = Cursors.WaitCursor

        ' frmRun shows Label1 for the phase, ProgressBar1 for the percentage and Label2 for its
        ' number.
        Dim ProgressForm As New frmRun
        ProgressForm.Show()
        ProgressForm.Refresh()

        fileNameArray.Clear()

        ProgressForm.Label1.Text = "読み込むファイルを特定しています．．．" & vbNewLine & vbNewLine & "しばらくお待ち下さいm(_ _)m"
        ProgressForm.Label1.Refresh()
        ' The folder branch uses GetAllFiles with the *.vmg pattern; the file branch copies
        ' FileTbl, updating the bar per file (the second of four shows 25).
        If openMode = "folder" Then
            Call GetAllFiles(Txt_input.Text, "*.vmg", fileNameArray)
        Else
            For i = 0 To FileTbl.Length - 1
                ProgressForm.ProgressBar1.Value = Int((i / FileTbl.Length) * 100)
                ProgressForm.Label2.Text = CStr(ProgressForm.ProgressBar1.Value)
                ProgressForm.ProgressBar1.Refresh()
                ProgressForm.Label2.Refresh()
                ProgressForm.Refresh()
                fileNameArray.Add(FileTbl(i))
            Next
            ProgressForm.ProgressBar1.Value = 100
            ProgressForm.Label2.Text = CStr(ProgressForm.ProgressBar1.Value)
            ProgressForm.ProgressBar1.Refresh()
            ProgressForm.Label2.Refresh()
            ProgressForm.Refresh()
        End If
        ' Nothing to convert: the progress window closes and no completion message appears.
        If fileNameArray.Count = 0 Then
            ProgressForm.Close()
            Exit Sub
        End If

        ' First pass, used only to learn TotalLines for the percentage; every file is read as
        ' Shift_JIS (code page 932).
        TotalLines = 0
        For i = 0 To fileNameArray.Count - 1
            vmgFileName = fileNameArray.Item(i)
            objCountReader = New System.IO.StreamReader(vmgFileName, System.Text.Encoding.GetEncoding(932))
            While objCountReader.Peek() > -1
                cOneLine1 = objCountReader.ReadLine
                TotalLines = TotalLines + 1
            End While
            objCountReader.Close()
        Next
        ProgressForm.ProgressBar1.Value = 0
        ProgressForm.Label1.Text = "メールデータをコンバートしています．．．" & vbNewLine & vbNewLine & "しばらくお待ち下さいm(_ _)m"
        ProgressForm.Label1.Refresh()

        For i = 0 To fileNameArray.Count - 1
            vmgFileName = fileNameArray.Item(i)
            objReader1 = New System.IO.StreamReader(vmgFileName, System.Text.Encoding.GetEncoding(932))
            ' Skips everything up to and including the first BEGIN:VMSG line. That line is
            ' consumed here rather than reaching the ElseIf branch below, so the per-message state
            ' is reset explicitly next.
            Const cBeginVmsg As String = "BEGIN:VMSG"
            Do
            Loop Until (objReader1.Peek() = -1) OrElse (objReader1.ReadLine = cBeginVmsg)

            cEML = ""
            ' One scratch file next to the executable holds the current message; each message
            ' overwrites it and it is deleted after the last file.
            objTempFile = System.IO.Path.Combine(execPath, "temp.tmp")
            flgVCard = 0
            cFROM = ""
            cTO = ""
            cCharSet = ""
            flgIrmcSms = False
            flgMsgId = False
            flgDigest = False
            flgAddTo = False '追加TOフラグ

            ' Each line either ends a message body (END:VBODY), starts a new message (BEGIN:VMSG),
            ' or is examined as a header or vCard line and usually added to cEML.
            While objReader1.Peek() > -1
                cOneLine1 = objReader1.ReadLine
                NowProgress = NowProgress + 1
                '処理中プログレスバーの更新
                ProgressForm.ProgressBar1.Value = Int((NowProgress / TotalLines) * 100)
                If LastProgress <> ProgressForm.ProgressBar1.Value Then
                    ProgressForm.Label2.Text = CStr(ProgressForm.ProgressBar1.Value)
                    ProgressForm.ProgressBar1.Refresh()
                    ProgressForm.Label2.Refresh()
                    LastProgress = ProgressForm.ProgressBar1.Value
                End If
                '終了したらVMG→EMLへ変換
                If cOneLine1 = "END:VBODY" Then
                    '終了行が来たらFROM,TOを追加
                    If ModelCode = "SA" Or ModelCode = "TO" Or ModelCode = "SH3G" Then
                        '3G機種の場合は解釈が必要
                        If flgIrmcSms Then
                            ' For the "SA", "TO" and "SH3G" models, headers are added only to SMS
                            ' messages. A "sjis" or "iso" charset seen in the block adds a
                            ' matching Content-Type and quoted-printable header. With no charset
                            ' line, a Shift_JIS Content-Type is added only if cEML has no
                            ' content-type text anywhere.
                            Select Case cCharSet
                                Case "sjis"
                                    cEML = "Content-Type: text/plain; charset=SHIFT_JIS" & vbNewLine & "Content-Transfer-Encoding: QUOTED-PRINTABLE" & vbNewLine & cEML
                                Case "iso"
                                    cEML = "Content-Type: text/plain; charset=ISO-2022-JP" & vbNewLine & "Content-Transfer-Encoding: QUOTED-PRINTABLE" & vbNewLine & cEML
                                Case ""
                                    If InStr(cEML.ToLower, "content-type:") = 0 Then
                                        cEML = "Content-Type: text/plain; charset=SHIFT_JIS" & vbNewLine & "Content-Transfer-Encoding: QUOTED-PRINTABLE" & vbNewLine & cEML
                                    End If
                            End Select

                            ' A header counts as present only at the start of a line, so a "to:"
                            ' inside a line such as a mail link does not. To is prepended before
                            ' From, so From ends up on top.
                            If InStr(vbNewLine & cEML.ToLower, vbNewLine & "to:") = 0 Then
                                cEML = cTO & cEML
                            End If
                            If InStr(vbNewLine & cEML.ToLower, vbNewLine & "from:") = 0 Then
                                cEML = cFROM & cEML
                            End If
                        End If
                    Else
                        ' For "SH", To and From are added only when a vCard supplied them and the
                        ' collected lines do not already start a line with that header.
                        If InStr(vbNewLine & cEML.ToLower, vbNewLine & "to:") = 0 AndAlso cTO <> "" Then
                            cEML = cTO & cEML
                        End If
                        If InStr(vbNewLine & cEML.ToLower, vbNewLine & "from:") = 0 AndAlso cFROM <> "" Then
                            cEML = cFROM & cEML
                        End If
                    End If

                    ' Written as Shift_JIS so that ReadMail can parse the message as a mail file.
                    tempWriter = New System.IO.StreamWriter(objTempFile, False, System.Text.Encoding.GetEncoding(932))
                    tempWriter.Write(cEML)
                    tempWriter.Close()

                    ' Skips the rest of the block through END:VMSG, so nothing after END:VBODY
                    ' reaches this or any later message. Those lines are not counted in
                    ' NowProgress.
                    Const cEndVmsg As String = "END:VMSG"
                    Do
                    Loop Until (objReader1.Peek() = -1) OrElse (objReader1.ReadLine = cEndVmsg)

                    ' The results are read by position: 0 is X-IRMC-TYPE, 1 From, 2 Date, 3
                    ' Received, and 5 a "body: ..." item. A missing header comes back as its bare
                    ' name, so a message without Date has "date:" at index 2. A non-array result
                    ' skips the message and writes nothing.
                    mailItems = bobj.ReadMail(objTempFile, "X-IRMC-TYPE:from:date:received:subject:", AttachFolderPath)
                    If IsArray(mailItems) Then
                        If InStr(mailItems(0), "SMS") > 0 Then
                            cIRMCTYPE = "SMS"
                        Else
                            cIRMCTYPE = "INET"
                        End If
                        ' Splits only at the first ": ", so colons inside the body survive in
                        ' cVSMSBODY.
                        bodyItems = Split(mailItems(5), ": ", 2)
                        bodyHead = bodyItems(0)
                        If bodyHead.ToLower = "body" Then
                            cVSMSBODY = bodyItems(1)
                        Else
                            cVSMSBODY = ""
                        End If
                        ' Without a Date header, the time comes from the Received line. PicUpDate
                        ' gets only the part after its first ";", and an empty Received leaves
                        ' tmpTime as it was.
                        If mailItems(2) = "date:" Then
                            cReceived = Replace(mailItems(3), "Received: ", "", 1, 10)
                            If Not (cReceived = "received:") And Not (cReceived = "Received:") Then
                                receivedItems = Split(cReceived, ";")
                                tmpTime = PicUpDate(receivedItems(1))
                            End If
                        Else
                            ' The remaining text is assigned to a Date through Option Strict Off
                            ' conversion.
                            tmpTime = Replace(mailItems(2), "Date: ", "", 1, 6)
                        End If
                        ' Gives a 14-digit time stamp that starts the output file name.
                        cTime = Format(tmpTime, "yyyyMMddHHmmss")
                        cFROMADDRESS = PicUpAddress(mailItems(1))
                        If InStr(cFROMADDRESS, "@") = 0 Then
                            cFileNameTmp = cTime & "." & cFROMADDRESS & "@VMGtoEML.example"
                        Else
                            cFileNameTmp = cTime & "." & cFROMADDRESS
                        End If

                        ' Removes each character that Windows does not allow in file names.
                        ' cFileNameTmp2 starts equal and may get a "_n" suffix below; it is also
                        ' what a generated Message-Id uses.
                        cFileNameTmp = Replace(cFileNameTmp, "\", "")
                        cFileNameTmp = Replace(cFileNameTmp, "/", "")
                        cFileNameTmp = Replace(cFileNameTmp, ":", "")
                        cFileNameTmp = Replace(cFileNameTmp, "*", "")
                        cFileNameTmp = Replace(cFileNameTmp, "?", "")
                        cFileNameTmp = Replace(cFileNameTmp, Chr(34), "")
                        cFileNameTmp = Replace(cFileNameTmp, "<", "")
                        cFileNameTmp = Replace(cFileNameTmp, ">", "")
                        cFileNameTmp = Replace(cFileNameTmp, "|", "")
                        cFileNameTmp2 = cFileNameTmp

                        If EditMode = "e" Then
                            cEMLFile = System.IO.Path.Combine(outFolder, cFileNameTmp)
                            cEMLFile = cEMLFile & ".eml"

                            ' Resolves name clashes in "e" mode. An existing file whose subject
                            ' equals the new one, as it would be written, counts as the same
                            ' message and ends the search. Otherwise the base name is followed by
                            ' _1 up to _9; on the tenth pass the name becomes _10 without being
                            ' checked. The write below happens only if that final name is free, so
                            ' an existing file is never overwritten.
                            For FileNow = 1 To 10
                                If Not System.IO.File.Exists(cEMLFile) Then
                                    Exit For
                                End If
                                subjectItems = bobj.ReadMail(cEMLFile, "subject:nobody:nofile:", AttachFolderPath)
                                cSavedSubject = subjectItems(0)
                                subjectItems = bobj.ReadMail(objTempFile, "subject:nobody:nofile:", AttachFolderPath)
                                cNewSubject = subjectItems(0)
                                ' A subject that is made from the body below is compared as it
                                ' will be written.
                                If (optSubjectEdit = 1) And (cNewSubject = "subject:" Or cNewSubject = "Subject: ") And (optSubjectType <> 1 Or cIRMCTYPE = "SMS") Then
                                    cNewSubject = "Subject: " & Mid(Replace(Replace(Replace(Replace(cVSMSBODY, Chr(13) & Chr(10), ""), Chr(13), ""), Chr(10), ""), Chr(9), "   "), 1, optSubjectByte)
                                End If
                                If cSavedSubject = cNewSubject Then
                                    Exit For
                                End If
                                cFileNameTmp2 = cFileNameTmp & "_" & CStr(FileNow)
                                cEMLFile = System.IO.Path.Combine(outFolder, cFileNameTmp2)
                                cEMLFile = cEMLFile & ".eml" '拡張子付加
                            Next FileNow
                        End If

                        ' Second pass over temp.tmp rebuilds cEML from scratch, one line at a
                        ' time, with the header rewrites applied.
                        cEML = ""
                        flgSubject = False
                        flgBody = False
                        objReader2 = New System.IO.StreamReader(objTempFile, System.Text.Encoding.GetEncoding(932))
                        Do While objReader2.Peek() > -1
                            cOneLine2 = objReader2.ReadLine
                            ' Split at every ": "; element 0 is the header name, and element 1 is
                            ' the first value piece.
                            headerItems = Split(cOneLine2, ": ")
                            cHeaderName = headerItems(0)
                            ' Lines after the first empty one are the body and are not read as
                            ' headers.
                            If cOneLine2 = "" Then flgBody = True
                            If flgBody Then cHeaderName = ""
                            ' Compared as a number under Option Strict Off; AddressOpen may have
                            ' set the string to "0" for this run.
                            If optAddressEdit = 1 Then
                                ' The sender is looked up by exact string match in AddressTbl, and
                                ' the first match wins. "From: <addr>" with an address-book entry
                                ' becomes "From: Name <addr>"; with no entry the line is left
                                ' unchanged.
                                If cHeaderName.ToLower = "from" Then
                                    cAddress = PicUpAddress(headerItems(1))
                                    cName = ""
                                    For TempCount = 0 To AddressTbl.Count - 1
                                        If AddressTbl.Item(TempCount) = cAddress Then
                                            cName = NameTbl.Item(TempCount)
                                            Exit For
                                        End If
                                    Next TempCount
                                    If cName <> "" Then
                                        cAddress = cName & " <" & cAddress & ">"
                                        cOneLine2 = headerItems(0) & ": " & cAddress
                                    End If
                                End If
                                ' Continuation lines are joined while the value ends with ",",
                                ' then ", " is collapsed to "," and split into addresses. Each
                                ' address with an entry becomes "Name <addr>", others keep their
                                ' text. All are joined again with ", ".
                                If cHeaderName.ToLower = "to" Then
                                    Do Until (headerItems(1).EndsWith(",") = False)
                                        tmpToLine = objReader2.ReadLine
                                        headerItems(1) = headerItems(1) + tmpToLine
                                    Loop
                                    headerItems(1) = Replace(headerItems(1), ", ", ",")
                                    toItems = Split(headerItems(1), ",")
                                    For AddrCount = 0 To UBound(toItems)
                                        cAddress = PicUpAddress(toItems(AddrCount))
                                        cName = ""
                                        For TempCount = 0 To AddressTbl.Count - 1
                                            If AddressTbl.Item(TempCount) = cAddress Then
                                                cName = NameTbl.Item(TempCount)
                                                Exit For
                                            End If
                                        Next TempCount
                                        If cName <> "" Then
                                            toItems(AddrCount) = cName & " <" & cAddress & ">"
                                        End If
                                    Next AddrCount
                                    cOneLine2 = headerItems(0) & ": "
                                    For AddrCount = 0 To UBound(toItems)
                                        If AddrCount <> 0 Then
                                            cOneLine2 = cOneLine2 & ", "
                                        End If
                                        cOneLine2 = cOneLine2 + toItems(AddrCount)
                                    Next AddrCount
                                End If
                            End If
                            ' flgSubject records that a Subject header existed. Without one, a
                            ' Subject line is prepended after the loop.
                            If cHeaderName.ToLower = "subject" Then
                                flgSubject = True
                                ' An empty Subject is filled from the body only when subject
                                ' editing is on. Type 1 limits this to SMS; any other type fills
                                ' every message. Line breaks are removed, tabs become three
                                ' spaces, and Mid keeps the first optSubjectByte characters:
                                ' "Hello" CRLF "world" with 10 gives "Helloworld".
                                If (optSubjectEdit = 1) And (headerItems(1) = "") Then
                                    If (optSubjectType = 1) Then
                                        If cIRMCTYPE = "SMS" Then
                                            cSubject = cVSMSBODY
                                            cSubject = Replace(cSubject, Chr(13) & Chr(10), "")
                                            cSubject = Replace(cSubject, Chr(13), "")
                                            cSubject = Replace(cSubject, Chr(10), "")
                                            cSubject = Replace(cSubject, Chr(9), "   ")
                                            cOneLine2 = headerItems(0) & ": " & Mid(cSubject, 1, optSubjectByte)
                                        End If
                                    Else
                                        cSubject = cVSMSBODY
                                        ' 改行コードの置き換え
                                        cSubject = Replace(cSubject, Chr(13) & Chr(10), "")
                                        cSubject = Replace(cSubject, Chr(13), "")
                                        cSubject = Replace(cSubject, Chr(10), "")
                                        cSubject = Replace(cSubject, Chr(9), "   ")
                                        cOneLine2 = headerItems(0) & ": " & Mid(cSubject, 1, optSubjectByte)
                                    End If
                                End If
                            End If
                            ' Every line is re-ended with vbNewLine, so the written message uses
                            ' CR LF throughout.
                            cEML = cEML & cOneLine2 & vbNewLine
                        Loop
                        objReader2.Close()
                        ' The generated Message-Id is the bare file name, including any "_n"
                        ' suffix, without angle brackets.
                        If flgMsgId = False Then
                            cEML = "Message-Id: " & cFileNameTmp2 & vbNewLine & cEML
                        End If
                        ' The message had no Subject line at all: one is built with the same rules
                        ' and placed at the top, above any generated Message-Id.
                        If (flgSubject = False) AndAlso (optSubjectEdit = 1) Then
                            If optSubjectType = 1 Then
                                If cIRMCTYPE = "SMS" Then
                                    cSubject = cVSMSBODY
                                    cSubject = Replace(cSubject, Chr(13) & Chr(10), "")
                                    cSubject = Replace(cSubject, Chr(13), "")
                                    cSubject = Replace(cSubject, Chr(10), "")
                                    cSubject = Replace(cSubject, Chr(9), "   ")
                                    cSubject = "Subject: " & Mid(cSubject, 1, optSubjectByte)
                                    cEML = cSubject & vbNewLine & cEML
                                End If
                            Else
                                cSubject = cVSMSBODY
                                cSubject = Replace(cSubject, Chr(13) & Chr(10), "")
                                cSubject = Replace(cSubject, Chr(13), "")
                                cSubject = Replace(cSubject, Chr(10), "")
                                cSubject = Replace(cSubject, Chr(9), "   ")
                                cSubject = "Subject: " & Mid(cSubject, 1, optSubjectByte)
                                cEML = cSubject & vbNewLine & cEML
                            End If
                        End If
                        ' In "e" mode an existing file is left as it is, so a duplicate found by
                        ' the subject check is not written again. In "c" mode the message and a
                        ' separator line are appended to VMGtoEML.txt.
                        If EditMode = "e" Then
                            If Not System.IO.File.Exists(cEMLFile) Then
                                objWriter3 = New System.IO.StreamWriter(cEMLFile, False, System.Text.Encoding.GetEncoding(932))
                                objWriter3.Write(cEML)
                                objWriter3.Close()
                            End If
                        Else
                            objWriter4 = New System.IO.StreamWriter(cEMLFile, True, System.Text.Encoding.GetEncoding(932))
                            objWriter4.Write(cEML & CustomMoji & vbNewLine)
                            objWriter4.Close()
                        End If
                    End If

                ElseIf cOneLine1 = "BEGIN:VMSG" Then
                    ' Every message starts with an empty buffer and cleared flags, so sender,
                    ' recipient and charset never carry over from the previous message.
                    cEML = "" '行情報を開放
                    flgMsgId = False
                    flgVCard = 0
                    cFROM = ""
                    cTO = ""
                    cCharSet = ""
                    flgIrmcSms = False
                    flgDigest = False
                    flgAddTo = False '追加TOフラグ
                Else
                    ' The first split, at ": ", only detects Message-Id and To lines in mail-style
                    ' header form.
                    lineItems = Split(cOneLine1, ": ")
                    cColumn1 = lineItems(0)
                    If cColumn1.ToLower = "message-id" Then
                        flgMsgId = True
                    End If
                    ' A digest message changes how X-JPG-DIGESTDATA and "Content-Type:
                    ' text/plain;" lines are joined below.
                    If cOneLine1 = "X-JPG-MSGTYPE:DIGEST" Then
                        flgDigest = True
                    End If
                    '次がTOの時は保存
                    If cColumn1.ToLower = "to" And flgAddTo Then
                        '処理なし
                    Else
                        ' The first To line is kept and sets flgAddTo; any later To line in the
                        ' same message skips this whole branch, so it is neither examined nor
                        ' copied.
                        If cColumn1.ToLower = "to" Then
                            flgAddTo = True
                        End If
                        If cOneLine1 = "BEGIN:VCARD" Then
                            flgVCard = flgVCard + 1
                        End If

                        ' The second split, at ":" without a space, reads vCard-style lines such
                        ' as "TEL:value", where lineItems(1) is the value.
                        lineItems = Split(cOneLine1, ":")
                        cColumn1 = lineItems(0)
                        '3G機種
                        If cColumn1 = "X-JPG-DIGESTDATA" Then
                            ' Following lines are appended straight onto the DIGESTDATA line until
                            ' a BEGIN:VCARD line, which is joined after a CR before the loop
                            ' stops. The joined lines are not counted in NowProgress.
                            If flgDigest Then
                                Do
                                    tmpOneLine = objReader1.ReadLine
                                    'コピー中処理
                                    If tmpOneLine = "BEGIN:VCARD" Then
                                        cOneLine1 = cOneLine1 & vbCr & tmpOneLine
                                        Exit Do
                                    Else
                                        cOneLine1 = cOneLine1 & tmpOneLine
                                    End If
                                Loop Until objReader1.Peek() = -1
                            End If
                        End If
                        '複数行データ
                        If cColumn1 = "X-JPG-FOLDERNAME;CHARSET=SHIFT_JIS;ENCODING=QUOTED-PRINTABLE" Or cColumn1 = "X-VFG-FOLDERNAME;CHARSET=SHIFT_JIS;ENCODING=QUOTED-PRINTABLE" Or cColumn1 = "X-S-FOLDERNAME;CHARSET=SHIFT_JIS;ENCODING=QUOTED-PRINTABLE" Then
                            ' A trailing "=" marks a folder name continued on the next line. The
                            ' first line's "=" is removed, and following lines are appended as
                            ' read until one does not end with "=".
                            If cOneLine1.EndsWith("=") Then
                                cOneLine1 = cOneLine1.Remove(Len(cOneLine1) - 1, 1)
                                Do
                                    tmpOneLine2 = objReader1.ReadLine
                                    'コピー中処理
                                    cOneLine1 = cOneLine1 & tmpOneLine2
                                Loop Until (tmpOneLine2.EndsWith("=") = False)
                            End If
                        End If
                        If cColumn1 = "X-IRMC-TYPE" Then
                            If lineItems(1) = "SMS" Then
                                flgIrmcSms = True
                            Else
                                flgIrmcSms = False
                            End If
                        End If
                        ' An empty value is ignored. In the first vCard the value becomes the From
                        ' line, in the second the To line, and a later TEL or EMAIL in the same
                        ' vCard replaces the earlier one. A third vCard's values are not used.
                        If cColumn1 = "TEL" Or cColumn1 = "EMAIL" Then
                            If lineItems(1) <> "" Then
                                Select Case flgVCard
                                    Case 1
                                        cFROM = "From: <" & lineItems(1) & ">" & vbNewLine
                                    Case 2
                                        cTO = "To: <" & lineItems(1) & ">" & vbNewLine
                                End Select
                            End If
                        End If

                        ' Bare charset lines only record the charset for the END:VBODY step, and
                        ' bare encoding lines are dropped; neither is copied into cEML. Every
                        ' other line is copied.
                        Select Case cOneLine1.ToLower
                            Case "charset=shift_jis"
                                cCharSet = "sjis"
                            Case "charset=iso-2022-jp"
                                cCharSet = "iso"
                            Case "encoding=quoted-printable", "content-transfer-encoding:quoted-printable"
                            Case Else
                                ' In a digest, a Content-Type line that ends in ";" is joined with
                                ' the next line so the parameter stays on the same header line.
                                If cOneLine1 = "Content-Type: text/plain;" Then
                                    'Chatメール・複数行データ・Content-Type用
                                    If flgDigest Then
                                        cOneLine1 = cOneLine1 & objReader1.ReadLine
                                    End If
                                End If
                                If cOneLine1 = "Content-Type: image/jpeg;" Then
                                    flgAttach = True
                                Else
                                    ' Puts quotes around an encoded-word file name so the parser
                                    ' reads it as one value: name==?...?= becomes name="=?...?=".
                                    If InStr(cOneLine1, "name==?") > 0 Then
                                        cOneLine1 = Replace(cOneLine1, "name==?", "name=" & Chr(34) & "=?")
                                        cOneLine1 = cOneLine1 & Chr(34)
                                    End If
                                    flgAttach = False
                                End If
                                cEML = cEML & cOneLine1 & vbNewLine
                        End Select
                    End If
                End If
            End While
            objReader1.Close()
        Next
        ' Forces 100 at the end, since the lines skipped while seeking BEGIN:VMSG or END:VMSG were
        ' never counted.
        ProgressForm.ProgressBar1.Value = 100
        ProgressForm.Label2.Text = CStr(ProgressForm.ProgressBar1.Value)
        ProgressForm.ProgressBar1.Refresh()
        ProgressForm.Label2.Refresh()

        ' Deleted only if some message reached END:VBODY and wrote it.
        If System.IO.File.Exists(objTempFile) Then
            objTempFileDelete = New System.IO.FileInfo(objTempFile)
            objTempFileDelete.Delete()
        End If

        ProgressForm.Close()
        MessageBox.Show("コンバートが終了しました．．．　　", "終了", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Exit Sub
ERH:
        ' Error 5 is reported as too many selected files; every other error gets a general failure
        ' message. Both end the run.
        If Err.Number = 5 Then
            errMsg = "選択されたファイルが多すぎて処理を続行できません。　　" & vbNewLine
            errMsg = errMsg & "フォルダを指定して開くか、選択するファイルの数を減らしてやり直して下さい。　　"
            MessageBox.Show(errMsg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            errMsg = "読み込み中に想定外のエラーが発生しました。　　" & vbNewLine
            errMsg = errMsg & "処理を中断します。。　　"
            MessageBox.Show(errMsg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ' Releases the input file and temp.tmp that were being read when the error came.
        If Not objReader1 Is Nothing Then objReader1.Close()
        If Not objReader2 Is Nothing Then objReader2.Close()
        ' The wait cursor set earlier is not restored here; Cursor.Current applies only until the
        ' next message processing resets it.
        ProgressForm.Close()
    End Sub

    ''' <summary>
    ''' Reads address.txt as one "address,name" line per entry, skipping blank lines and lines
    ''' starting with "#". A line without a comma raises an error that Button3_Click reports. A
    ''' missing file turns replacement off for this run; the saved option is read again on each.
    ''' </summary>
    Private Sub AddressOpen()
        Dim tempArray As Object
        Dim TempLine As String
        Dim readpath As String

        ' Reread on each run, so a "0" set below for a missing file affects only the current run.
        optAddressEdit = GetSetting(Assembly.GetExecutingAssembly.GetName.Name, "Option", "AddressEdit", "")
        readpath = System.IO.Path.Combine(execPath, "address.txt")
        If Not System.IO.File.Exists(readpath) Then
            optAddressEdit = "0"
            Exit Sub
        End If
        Using objReader2 As New System.IO.StreamReader(readpath, System.Text.Encoding.GetEncoding(932))
            ' The tables are cleared only when the file exists. When it is missing they keep
            ' earlier contents, which go unused because optAddressEdit is "0".
            AddressTbl.Clear()
            NameTbl.Clear()
            While objReader2.Peek() > -1
                TempLine = objReader2.ReadLine
                '空白か?
                If TempLine <> "" Then
                    '#で始まっていないか?
                    If Mid(TempLine, 1, 1) <> "#" Then
                        ' Splits at the first comma only, so "addr,Name, Dept" gives the name
                        ' "Name, Dept"; the address must match the mail text exactly to be
                        ' replaced.
                        tempArray = Split(TempLine, ",", 2)
                        AddressTbl.Add(tempArray(0))
                        NameTbl.Add(tempArray(1))
                    End If
                End If
            End While
        End Using
    End Sub

    ''' <summary>
    ''' Accepts any file drop here; DragDrop filters by type and extension afterwards.
    ''' </summary>
    Private Sub Txt_input_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Txt_input.DragEnter
        'ドラッグされてきたオブジェクトがファイルなら、ドロップ可とする
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Keeps the dropped paths whose extension fits the mode and packs them to the front of
    ''' FileTbl. Dropping three files, two of them .vmg, gives counter 2, FileCount 1, and FileTbl
    ''' trimmed to two entries. A single dropped item that is not a file, such as a folder, is
    ''' rejected at once.
    ''' </summary>
    Private Sub Txt_input_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Txt_input.DragDrop
        Dim files As String() = _
            CType(e.Data.GetData(Windows.Forms.DataFormats.FileDrop, False), String())
        If files.Length = 0 Then
            Exit Sub
        End If
        If files.Length = 1 And Not System.IO.File.Exists(files(0)) Then
            MessageBox.Show("ファイルをドロップしてくださいm(__)m　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Txt_input.Text = ""
            Exit Sub
        End If
        Dim counter As Integer
        Dim i As Integer
        FileCount = 0
        ReDim FileTbl(files.Length - 1)
        For i = 0 To files.Length - 1
            If ExecMode = "ve" Then
                If System.IO.Path.GetExtension(files(i)).ToLower = ".vmg" Then
                    FileTbl(counter) = files(i)
                    counter = counter + 1
                End If
            ElseIf Option1.Checked Then
                If System.IO.Path.GetExtension(files(i)).ToLower = ".eml" Then
                    FileTbl(counter) = files(i)
                    counter = counter + 1
                End If
            Else
                ' In the all-files mode only the first dropped item is taken, whatever its
                ' extension.
                FileTbl(0) = files(i)
                counter = 1
                Exit For
            End If
        Next
        If counter > 0 Then
            FileCount = counter - 1
            ' Drops the slots of the files that were not taken, so none is left as Nothing.
            ReDim Preserve FileTbl(FileCount)
        End If

        ' No file was taken: FileTbl(0) is still Nothing, and in VB comparing Nothing with ""
        ' gives True.
        If FileCount = 0 And FileTbl(0) = "" Then
            Select Case ExecMode
                Case "ve"
                    MessageBox.Show("vMessageファイルではありませんm(__)m　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Txt_input.Text = ""
                Case Else
                    MessageBox.Show("emlファイルではありませんm(__)m　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Txt_input.Text = ""
            End Select
            Exit Sub
        Else
            ' Sets the same state as the No answer in menuOpen_Click, so Exec_ve reads FileTbl.
            ' Several files show their folder in Txt_input, one file shows its own path.
            openMode = "file"
            If FileCount > 0 Then
                Txt_input.Text = System.IO.Path.GetDirectoryName(FileTbl(0))
            Else
                Txt_input.Text = FileTbl(0)
            End If
        End If

    End Sub

    Private Sub Txt_output_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Txt_output.DragEnter
        'ドラッグされてきたオブジェクトがファイルなら、ドロップ可とする
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Only the first dropped item is used. A single item that is not an existing folder is
    ''' rejected, and the VMGtoEML subfolder rule is the same as in menuSave_Click.
    ''' </summary>
    Private Sub Txt_output_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Txt_output.DragDrop
        Dim folders As String() = _
            CType(e.Data.GetData(Windows.Forms.DataFormats.FileDrop, False), String())
        If folders.Length = 0 Then
            Exit Sub
        End If
        If folders.Length = 1 And Not System.IO.Directory.Exists(folders(0)) Then
            MessageBox.Show("フォルダをドロップしてくださいm(__)m　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Txt_output.Text = ""
            Exit Sub
        End If
        If optFolderGene = "0" Then
            Txt_output.Text = folders(0)
        Else
            Txt_output.Text = System.IO.Path.Combine(folders(0), "VMGtoEML")
        End If
    End Sub

End Class
