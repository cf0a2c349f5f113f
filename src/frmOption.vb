' Lets the user view and change conversion options, which are stored with GetSetting and
' SaveSetting under the executing assembly's name in the "Option" section. Load reads six keys
' into shared variables, falls back to defaults when nothing is stored yet, and sets the check
' boxes and enabled states from them. btnDo_Click checks the subject length, writes every key and
' sets frm1.Txt_output.Text to the output folder. btnOk_Click runs the same steps and then closes
' unless the length was refused. After any close, the Closed handler reloads the shared variables
' from the stored settings.
Option Strict Off
Option Explicit On 
Imports System.Windows.Forms.Application
Public Class frmOption
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' True when btnDo_Click stopped at the length check, so that OK keeps the form open.
	''' </summary>
	Private lengthRefused As Boolean
	
	''' <summary>
	''' Nothing is written here, so after the Closed handler runs the shared variables hold whatever
	''' was last saved.
	''' </summary>
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub

    Private Sub BtnFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnFolder.Click
        '**********************************************************************************
        '処理概要：フォルダ選択ダイアログを表示する
        '引き数　：
        '戻り値　：
        '**********************************************************************************

        FolderBrowserDialog1.Description = "フォルダを選択して下さい。"

        ' A cancelled dialog or an empty path leaves the current text box value in place.
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        If Len(FolderBrowserDialog1.SelectedPath) = 0 Then Exit Sub

        ' オブジェクトのプロパティに表示
        txtFolderPath.Text = FolderBrowserDialog1.SelectedPath

    End Sub

	Private Sub frmOption_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '****************************************
        ' 処理概要：アドレスを置き換えるか？
        '           0：置き換えない
        '           1：置き換える
        ' 引　数　：(I) なし
        ' 戻り　値：(O) なし
        '****************************************

        'レジストリから値を得る
        optAddressEdit = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "AddressEdit", "")
        optSubjectEdit = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectEdit", "")
        optSubjectType = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectType", "")
        optSubjectByte = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectByte", "")
        optFolderGene = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "FolderGene", "")
        optFolderPath = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "FolderPath", "")

        ' An empty AddressEdit is taken to mean that no settings were ever saved, and all six
        ' values then get defaults, even those just read.
        If optAddressEdit = "" Then
            optAddressEdit = "1"
            optSubjectEdit = "1"
            optSubjectType = "2"
            optSubjectByte = "10"
            optFolderGene = "1"
            optFolderPath = ""
        End If

        'アドレスを置き換えるか？
        If optAddressEdit = "1" Then
            Me.AddressEdit.Checked = True
        Else
            Me.AddressEdit.Checked = False
        End If

        '件名を生成するか？
        If optSubjectEdit = "1" Then
            Me.SubjectEdit.Checked = True
            Me.txtSubjectByte.Text = optSubjectByte

            ' SubjectType "1" checks Option1 and "2" checks Option2; any other value leaves both
            ' unchecked, and btnDo_Click would then save "2".
            If optSubjectType = "1" Then
                Me.Option1.Checked = True
                Me.Option2.Checked = False
            ElseIf optSubjectType = "2" Then
                Me.Option1.Checked = False
                Me.Option2.Checked = True
            Else
                Me.Option1.Checked = False
                Me.Option2.Checked = False
            End If

        Else
            ' When subject generation is off, txtSubjectByte keeps the text it already had, and
            ' btnDo_Click still saves that text under SubjectByte.
            Me.SubjectEdit.Checked = False
            Me.Option1.Enabled = False
            Me.Option2.Enabled = False
            Me.txtSubjectByte.Enabled = False
        End If

        ' An empty FolderGene counts as on.
        If optFolderGene = "1" Or optFolderGene = "" Then
            Me.FolderGene.Checked = True
        Else
            Me.FolderGene.Checked = False
        End If

        ' Whether a custom folder is used has no key of its own; it is on exactly when a non-empty
        ' FolderPath is stored.
        If optFolderPath = "" Then
            Me.FolderPath.Checked = False
            Me.BtnFolder.Enabled = False
            Me.txtFolderPath.Enabled = False
            Me.txtFolderPath.Text = ""
            Me.txtFolderPath.BackColor = System.Drawing.SystemColors.Control
        Else
            Me.FolderPath.Checked = True
            Me.BtnFolder.Enabled = True
            Me.txtFolderPath.Enabled = True
            Me.txtFolderPath.Text = optFolderPath
            Me.txtFolderPath.BackColor = System.Drawing.SystemColors.Window
        End If

    End Sub

	''' <summary>
	''' Runs after every close, whether through OK or Cancel, and takes the stored values as they
	''' are, so the shared variables stay empty rather than defaulted when nothing was ever saved.
	''' </summary>
	Private Sub frmOption_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		'レジストリから値を得る
		optAddressEdit = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "AddressEdit", "")
		optSubjectEdit = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectEdit", "")
		optSubjectType = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectType", "")
		optSubjectByte = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectByte", "")
		optFolderGene = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "FolderGene", "")
		optFolderPath = GetSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "FolderPath", "")
	End Sub

	''' <summary>
	''' Keeps the subject type and length controls usable only while subject generation is on,
	''' matching the state set in load.
	''' </summary>
	Private Sub SubjectEdit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SubjectEdit.CheckedChanged
		If Me.SubjectEdit.Checked = True Then
			Me.Option1.Enabled = True
			Me.Option2.Enabled = True
			Me.txtSubjectByte.Enabled = True
            Me.txtSubjectByte.BackColor = System.Drawing.SystemColors.Window
		Else
			Me.Option1.Enabled = False
			Me.Option2.Enabled = False
			Me.txtSubjectByte.Enabled = False
            Me.txtSubjectByte.BackColor = System.Drawing.SystemColors.Control
		End If

	End Sub

    Private Sub FolderPath_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderPath.CheckedChanged
        '**********************************************************************************
        '処理概要：出力フォルダの設定
        '　　　　　チェックボックスをON/OFFする
        '引き数　：
        '戻り値　：
        '**********************************************************************************

        If FolderPath.Checked = True Then

            ' ボタン・テキストボックスをアクティブにする
            Me.BtnFolder.Enabled = True
            Me.txtFolderPath.Enabled = True
            Me.txtFolderPath.BackColor = System.Drawing.SystemColors.Window

        Else
            ' ボタン・テキストボックスをグレーアウト
            Me.BtnFolder.Enabled = False
            ' 値をクリア
            Me.txtFolderPath.Text = ""
            ' グレーアウト＆クリア
            Me.txtFolderPath.Enabled = False
            ' Unchecking clears the path, so a later save stores an empty FolderPath, which load
            ' reads back as unchecked.
            Me.txtFolderPath.BackColor = System.Drawing.SystemColors.Control
        End If

    End Sub

    ''' <summary>
    ''' Validates first and writes nothing if that fails. Otherwise it saves every option and then
    ''' updates frm1.Txt_output.Text. It leaves the form open, so btnOk_Click decides whether to
    ''' close.
    ''' </summary>
    Private Sub btnDo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnDo.Click
        Dim subjectLength As Integer

        lengthRefused = False
        If Me.SubjectEdit.Checked Then
            ' Val reads only the leading number and CInt rounds it. For example, "12abc" gives 12
            ' and passes, while "abc" gives 0 and fails. The raw text, not this number, is what
            ' gets saved.
            subjectLength = CInt(Val(Me.txtSubjectByte.Text))

            ' The range is checked only while subject generation is on; when it is off, any text,
            ' even empty, is saved.
            If subjectLength < 1 Or subjectLength > 50 Then
                MessageBox.Show( _
                "1 ～ 50の間で設定して下さい．．．　　", _
                "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Me.txtSubjectByte.Focus()

                ' Tells btnOk_Click to keep the form open; because of the Exit Sub, no key has
                ' been written at this point.
                lengthRefused = True
                Exit Sub
            End If
        End If

        If Me.AddressEdit.Checked Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "AddressEdit", "1")
        Else
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "AddressEdit", "0")
        End If

        If Me.SubjectEdit.Checked Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectEdit", "1")
            ' "2" is saved whenever Option1 is not checked, including when neither option is
            ' checked.
            If Me.Option1.Checked Then
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectType", "1")
            Else
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectType", "2")
            End If
        Else
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectEdit", "0")
            ' With subject generation off, SubjectType is stored as "0".
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectType", "0")
        End If

        ' The subject length, read back under the same name by frmMain and this form.
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "SubjectByte", Me.txtSubjectByte.Text)

        If Me.FolderGene.Checked Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "FolderGene", "1")
        Else
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "FolderGene", "0")
        End If

        ' The path is saved even when the folder check box is off, but it is empty then because
        ' unchecking clears it.
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Option", "FolderPath", Me.txtFolderPath.Text)

        ' Not binds tighter than Or here. The text box path is used unchanged when folder creation
        ' is off or the path is empty; otherwise a VMGtoEML subfolder is appended.
        If Not Me.FolderGene.Checked Or _
               Me.txtFolderPath.Text = "" Then


            frm1.Txt_output.Text = Me.txtFolderPath.Text

        Else

            ' Avoids a doubled separator. For example, "C:\" becomes "C:\VMGtoEML" and "C:\out"
            ' becomes "C:\out\VMGtoEML".
            If Microsoft.VisualBasic.Right(Me.txtFolderPath.Text, 1) = "\" Then
                frm1.Txt_output.Text = Me.txtFolderPath.Text & "VMGtoEML"
            Else
                frm1.Txt_output.Text = Me.txtFolderPath.Text & "\VMGtoEML"
            End If

        End If


    End Sub

    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        ' Passes the same event arguments on; btnDo_Click resets lengthRefused before checking, so
        ' a refusal from an earlier click does not carry over.
        btnDo_Click(eventSender, eventArgs)
        ' The form stays open when btnDo_Click stopped at the length check, so the edits are kept.
        If Not lengthRefused Then Me.Close()
	End Sub
	
	Private Sub txtSubjectByte_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSubjectByte.TextChanged
		
	End Sub
	
	Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
		
	End Sub
	
	''' <summary>
	''' The Option1 and Option2 states are read only when btnDo_Click saves SubjectType, so changing
	''' a selection needs no immediate action.
	''' </summary>
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged

	End Sub
End Class
