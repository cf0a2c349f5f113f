''' <summary>
''' 実行 on the main window: .vmg files the tests write, converted as a user would convert them.
''' </summary>
Public Class ConvertTests

    ''' <summary>
    ''' Example of the naming: the Date Mon, 01 Jan 2007 12:34:56 gives the prefix 20070101123456.
    ''' </summary>
    Private Const HanakoDate As String = "Date: Mon, 01 Jan 2007 12:34:56 +0900"
    ''' <summary>
    ''' A file name is the date stamp, a dot, the sender address, then .eml.
    ''' </summary>
    Private Const HanakoFile As String = "20070101123456.hanako@example.jp.eml"

    ''' <summary>
    ''' One vMessage: the vCards of sender and receiver, then the mail's headers and body.
    ''' </summary>
    Friend Shared Function Vmsg(ByVal headers As String(), Optional ByVal body As String = "本文です。よろしく", Optional ByVal irmcType As String = "INET") As String()
        Dim lines As New List(Of String) From {"BEGIN:VMSG", "VERSION:1.1", "X-IRMC-BOX:INBOX", "X-IRMC-TYPE:" & irmcType,
            "BEGIN:VCARD", "VERSION:2.1", "EMAIL:hanako@example.jp", "END:VCARD", "BEGIN:VENV",
            "BEGIN:VCARD", "VERSION:2.1", "TEL:09012345678", "END:VCARD", "BEGIN:VENV", "BEGIN:VBODY"}
        lines.AddRange(headers)
        ' The blank line separates the headers from the body.
        lines.AddRange({"", body, "END:VBODY", "END:VENV", "END:VENV", "END:VMSG"})
        Return lines.ToArray()
    End Function

    Friend Shared Function VmgFile(ByVal ParamArray messages As String()()) As String
        Dim file As String = Path.Combine(NewFolder(), "mail.vmg")
        ' All messages are joined into one file, so one conversion reads several messages.
        WriteSjis(file, messages.SelectMany(Function(m) m).ToArray())
        Return file
    End Function

    ''' <summary>
    ''' Picks the files with 入力ファイルを選択 (いいえ: files) and the output folder, and presses
    ''' 実行; the completion message and the failing opening of the output folder are answered.
    ''' </summary>
    Friend Shared Function Convert(ByVal ParamArray files As String()) As String
        ' The "out" folder does not exist yet, so any file in it comes from the conversion.
        Dim output As String = Path.Combine(NewFolder(), "out")
        ' Button1 first asks whether to pick a folder. The No answer leads to the file dialog that
        ' PickFiles answers.
        Answering(Sub() frm1.Button1.PerformClick(), Reply(DialogResult.No), PickFiles(files))
        frm1.Txt_output.Text = output
        ' Button3 runs the conversion, and the two replies take the completion message and the
        ' failing opening of the output folder.
        Answering(Sub() frm1.Button3.PerformClick(), Reply(DialogResult.OK), Reply(DialogResult.OK))
        Return output
    End Function

    Private Shared Function ReadOut(ByVal output As String, ByVal name As String) As String
        Return File.ReadAllText(Path.Combine(output, name), Sjis)
    End Function

    Private Shared Function OutNames(ByVal output As String) As String()
        ' The names are sorted so that the assertions do not depend on the directory's listing
        ' order.
        Return Directory.GetFiles(output).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function

    <Fact>
    Public Sub Eml_WritesOneFilePerMessageNamedByDateAndSender()
        StartMain()
        Dim output As String = Convert(VmgFile(
            Vmsg({HanakoDate, "From: hanako@example.jp", "To: taro@example.jp", "Subject: こんにちは"}),
            Vmsg({"Date: Tue, 02 Jan 2007 08:00:00 +0900", "From: 09012345678", "Subject: SMS"}, irmcType:="SMS")))

        ' The SMS sender has no @, so "@VMGtoEML.example" is appended to form its address part.
        Assert.Equal({HanakoFile, "20070102080000.09012345678@VMGtoEML.example.eml"}, OutNames(output))
        Dim eml As String = ReadOut(output, HanakoFile)
        ' The Message-Id is the file name without .eml, and it is the first line.
        Assert.StartsWith("Message-Id: 20070101123456.hanako@example.jp" & vbCrLf, eml)
        Assert.Contains(vbCrLf & "Subject: こんにちは" & vbCrLf & vbCrLf & "本文です。よろしく" & vbCrLf, eml)
        Assert.Equal("コンバートが終了しました．．．　　", Messages(1))
        ' None of the messages has an attachment, and the attachment folder is gone after the run.
        Assert.False(Directory.Exists(AttachFolderPath))
        Assert.Empty(Application.OpenForms.OfType(Of frmRun)())
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Eml_KeepsTheSourceMessageIdAndTakesTheDateFromReceivedWithoutDate()
        StartMain()
        ' With no Date header, the date comes from the Received header after the semicolon, with
        ' "(JST)" dropped. The From header is reduced to its bare address for the name.
        Dim output As String = Convert(VmgFile(Vmsg({"Received: from mx.example.jp by mail.example.jp; Mon, 01 Jan 2007 12:34:56 +0900 (JST)", "Message-ID: <abc@example.jp>", "From: Hanako <hanako@example.jp>", "Subject: x"})))
        Assert.Equal({HanakoFile}, OutNames(output))
        ' The source Message-ID is kept, so no date-based id is written.
        Assert.DoesNotContain("Message-Id: 2007", ReadOut(output, HanakoFile))
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Eml_MakesAnEmptyOrMissingSubjectFromTheBody()
        StartMain()
        Dim output As String = Convert(VmgFile(
            Vmsg({HanakoDate, "From: hanako@example.jp", "Subject: "}, body:="本文です。" & vbTab & "よろしくお願いします"),
            Vmsg({"Date: Tue, 02 Jan 2007 08:00:00 +0900", "From: hanako@example.jp"})))
        ' An empty Subject is built from the body, with the tab turned into spaces and the text
        ' cut short.
        Assert.Contains(vbCrLf & "Subject: 本文です。   よろ" & vbCrLf, ReadOut(output, HanakoFile))
        ' When the Subject header is missing, the built Subject becomes the file's first line.
        Assert.StartsWith("Subject: 本文です。よろしく" & vbCrLf, ReadOut(output, "20070102080000.hanako@example.jp.eml"))
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Eml_MakesSubjectsOnlyForSmsWhenTheOptionSaysSo()
        ClearSettings()
        SaveSetting("VMGtoEML", "Option", "AddressEdit", "1")
        SaveSetting("VMGtoEML", "Option", "SubjectEdit", "1")
        SaveSetting("VMGtoEML", "Option", "SubjectType", "1")
        SaveSetting("VMGtoEML", "Option", "SubjectByte", "3")
        ' fresh:=False keeps the Option values saved above for the start of the program.
        StartMain(fresh:=False)
        Dim output As String = Convert(VmgFile(
            Vmsg({HanakoDate, "From: hanako@example.jp", "Subject: "}),
            Vmsg({"Date: Tue, 02 Jan 2007 08:00:00 +0900", "From: hanako@example.jp", "Subject: "}, irmcType:="SMS")))
        ' With these settings the INET mail keeps its empty Subject, while the SMS gets one cut
        ' from the body.
        Assert.Contains(vbCrLf & "Subject: " & vbCrLf, ReadOut(output, HanakoFile))
        Assert.Contains(vbCrLf & "Subject: 本文で" & vbCrLf, ReadOut(output, "20070102080000.hanako@example.jp.eml"))
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Eml_PutsAddressBookNamesOnFromAndTo()
        StartMain()
        WriteSjis(Path.Combine(execPath, "address.txt"), "# address,name", "", "hanako@example.jp,花子", "taro@example.jp,太郎")
        ' The To header continues on a second line. The expected output joins both lines and names
        ' only the address that is in the book.
        Dim output As String = Convert(VmgFile(Vmsg({HanakoDate, "From: hanako@example.jp", "To: jiro@example.jp,", " taro@example.jp", "Subject: x"})))
        Dim eml As String = ReadOut(output, HanakoFile)
        Assert.Contains(vbCrLf & "From: 花子 <hanako@example.jp>" & vbCrLf, eml)
        Assert.Contains(vbCrLf & "To: jiro@example.jp, 太郎 <taro@example.jp>" & vbCrLf, eml)
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Eml_AddsNoFileForTheSameMessageAndNumbersAnotherOneWithTheSameName()
        StartMain()
        Dim input As String = VmgFile(
            Vmsg({HanakoDate, "From: hanako@example.jp", "Subject: 一通目"}),
            Vmsg({HanakoDate, "From: hanako@example.jp", "Subject: 二通目"}),
            Vmsg({"Date: Tue, 02 Jan 2007 08:00:00 +0900", "From: hanako@example.jp"}))
        Dim output As String = Convert(input)
        ' Converting the same input again into the same folder adds no file.
        Answering(Sub() frm1.Button3.PerformClick(), Reply(DialogResult.OK), Reply(DialogResult.OK))
        ' Two messages with the same date and sender share a name, so the second gets _1.
        Assert.Equal({HanakoFile, "20070101123456.hanako@example.jp_1.eml", "20070102080000.hanako@example.jp.eml"}, OutNames(output))
        Assert.StartsWith("Message-Id: 20070101123456.hanako@example.jp_1" & vbCrLf, ReadOut(output, "20070101123456.hanako@example.jp_1.eml"))
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Sharp_AddsFromAndToOfTheVCardsWhenTheMailHasNone()
        StartMain()
        Dim output As String = Convert(VmgFile(Vmsg({HanakoDate, "Subject: x"})))
        ' The vCard addresses are written in angle brackets right after the Message-Id.
        Assert.StartsWith("Message-Id: 20070101123456.hanako@example.jp" & vbCrLf & "From: <hanako@example.jp>" & vbCrLf & "To: <09012345678>" & vbCrLf, ReadOut(output, HanakoFile))
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Sanyo_AddsFromToAndCharsetOnlyToSms()
        StartMain()
        MenuPath(frm1.Menu, "機種設定", "SANYO系").PerformClick()
        Dim output As String = Convert(VmgFile(
            Vmsg({HanakoDate, "CHARSET=ISO-2022-JP", "Subject: x"}),
            Vmsg({"Date: Tue, 02 Jan 2007 08:00:00 +0900", "Subject: y"}, irmcType:="SMS")))
        ' After SANYO系 is chosen, the INET message gets no From, so its name has an empty sender
        ' part.
        Assert.Equal({"20070101123456.@VMGtoEML.example.eml", "20070102080000.hanako@example.jp.eml"}, OutNames(output))
        ' The SMS gets From and To from the vCards and a Shift_JIS Content-Type.
        Assert.StartsWith("Message-Id: 20070102080000.hanako@example.jp" & vbCrLf & "From: <hanako@example.jp>" & vbCrLf & "To: <09012345678>" & vbCrLf & "Content-Type: text/plain; charset=SHIFT_JIS" & vbCrLf, ReadOut(output, "20070102080000.hanako@example.jp.eml"))
        frm1.Close()
    End Sub

    <Fact>
    Public Sub Digest_WhoseDataRunsToTheEndOfTheFileEndsTheRun()
        StartMain()
        ' The second message's digest data runs to the end of the file with no END lines.
        Dim input As String = VmgFile(Vmsg({HanakoDate, "From: hanako@example.jp"}), {"BEGIN:VMSG", "X-JPG-MSGTYPE:DIGEST", "X-JPG-DIGESTDATA:0123", "4567"})
        ' A conversion that never ends would stop the whole run; this ends it with a failure.
        Using watchdog As New Threading.Timer(Sub(state) Environment.Exit(1), Nothing, 60000, Threading.Timeout.Infinite)
            Dim output As String = Convert(input)
            ' Only the complete first message is written, and the run still reports completion.
            Assert.Equal({HanakoFile}, OutNames(output))
        End Using
        Assert.Equal("コンバートが終了しました．．．　　", Messages(1))
        frm1.Close()
    End Sub

    <Theory>
    <InlineData(DialogResult.Yes, 2)>
    <InlineData(DialogResult.No, 1)>
    <InlineData(DialogResult.Cancel, 0)>
    Public Sub Custom_AppendsEachMessageWithTheDelimiterLine(ByVal answer As DialogResult, ByVal runs As Integer)
        StartMain()
        ' Option2 selects the single delimited text output, with Text1 as the delimiter line.
        frm1.Option2.Checked = True
        frm1.Text1.Text = "----"
        Dim input As String = VmgFile(Vmsg({HanakoDate, "Subject: 一通目"}), Vmsg({HanakoDate, "Subject: 二通目"}))
        Dim output As String = Convert(input)
        Dim once As String = ReadOut(output, "VMGtoEML.txt")
        If answer = DialogResult.Cancel Then
            ' The second run over the existing file asks a question first. Cancel is followed by
            ' one more box, while Yes and No are each followed by two.
            Answering(Sub() frm1.Button3.PerformClick(), Reply(answer), Reply(DialogResult.OK))
        Else
            Answering(Sub() frm1.Button3.PerformClick(), Reply(answer), Reply(DialogResult.OK), Reply(DialogResult.OK))
        End If
        Assert.Equal({"VMGtoEML.txt"}, OutNames(output))
        ' Each of the two messages is followed by the delimiter line.
        Assert.Equal(2, Split(once, vbCrLf & "----" & vbCrLf).Length - 1)
        Assert.Contains("Subject: 二通目", once)
        ' Yes appends a second copy, No rewrites one copy, and Cancel leaves the first run's file
        ' as it was.
        Assert.Equal(If(runs = 0, 1, runs) * once.Length, ReadOut(output, "VMGtoEML.txt").Length)
        frm1.Close()
    End Sub

    <Fact>
    Public Sub FolderInput_ConvertsEveryVmgInTheFolderAndItsSubfolders()
        StartMain()
        Dim folder As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        WriteSjis(Path.Combine(folder, "a.vmg"), Vmsg({HanakoDate, "From: hanako@example.jp"}))
        WriteSjis(Path.Combine(folder, "sub", "b.vmg"), Vmsg({"Date: Tue, 02 Jan 2007 08:00:00 +0900", "From: hanako@example.jp"}))
        frm1.FolderBrowserDialog1.SelectedPath = folder
        ' The Yes answer chooses a folder instead of files, and PickFolder accepts the path preset
        ' above.
        Answering(Sub() frm1.Button1.PerformClick(), Reply(DialogResult.Yes), PickFolder())
        Dim output As String = Path.Combine(NewFolder(), "out")
        frm1.Txt_output.Text = output
        Answering(Sub() frm1.Button3.PerformClick(), Reply(DialogResult.OK), Reply(DialogResult.OK))
        ' The .vmg in the subfolder is converted too.
        Assert.Equal({HanakoFile, "20070102080000.hanako@example.jp.eml"}, OutNames(output))
        frm1.Close()
    End Sub

    <Theory>
    <InlineData("", "out", False, "入力ファイルを選択して下さい。　　")>
    <InlineData("in", "", False, "出力先フォルダを選択して下さい。　　")>
    <InlineData("in", "out", True, "区切り文字を指定して下さい。　　")>
    Public Sub Refusals_GiveTheirMessageAndWriteNothing(ByVal input As String, ByVal output As String, ByVal custom As Boolean, ByVal expected As String)
        StartMain()
        Dim folder As String = NewFolder()
        ' Each case leaves one required value empty, or both the input and the output set but no
        ' delimiter for the custom output.
        frm1.Txt_input.Text = If(input = "", "", VmgFile(Vmsg({HanakoDate})))
        frm1.Txt_output.Text = If(output = "", "", Path.Combine(folder, output))
        frm1.Option2.Checked = custom
        frm1.Text1.Text = ""
        Answering(Sub() frm1.Button3.PerformClick(), Reply(DialogResult.OK))
        Assert.Equal({expected}, Messages)
        ' VmgFile writes into a folder of its own, so this folder stays empty unless a refused run
        ' still creates output.
        Assert.Empty(Directory.GetFileSystemEntries(folder))
        frm1.Close()
    End Sub

End Class
