''' <summary>
''' Names shared by the forms, the start of the program and the helpers of the conversion.
''' </summary>
Public Module modMain

    Public execPath As String
    Public AttachFolderPath As String
    ''' <summary>
    ''' "ve" converts VMG to EML, "ev" the other way.
    ''' </summary>
    Public ExecMode As String
    Public optX As String
    Public optY As String
    Public optAddressEdit As String
    Public optSubjectEdit As String
    Public optSubjectType As String
    Public optSubjectByte As String
    Public optFolderGene As String
    Public optFolderPath As String
    Public optModelCode As String
    ''' <summary>
    ''' "SH", "SH3G", "SA" or "TO", from the 機種設定 menu.
    ''' </summary>
    Public ModelCode As String
    ''' <summary>
    ''' The BASP21 mail component that parses each message.
    ''' </summary>
    Public bobj As Object
    Public FileTbl As String()
    ''' <summary>
    ''' Parallel lists read from address.txt: AddressTbl(i) has the name NameTbl(i).
    ''' </summary>
    Public AddressTbl As New ArrayList
    Public NameTbl As New ArrayList
    Public ERRSTR As String
    Public frm1 As frmMain
    Public frmAdd As frmAddEdit
    ''' <summary>
    ''' The entry dialog's mode ("add", "edit", or "cancel" when it was not accepted) and values.
    ''' </summary>
    Public addExecMode As String
    Public addExecName As String
    Public addExecAddress As String
    ''' <summary>
    ''' Position within the address book's selected rows that F3 has reached.
    ''' </summary>
    Public selIndex As Integer
    Public toolbarName2 As String()

    Public Sub Main()
        frm1 = New frmMain
        Application.Run(frm1)
    End Sub

    ''' <summary>
    ''' Captions of the address book's nine toolbar buttons, by position; separators get "".
    ''' </summary>
    Public Sub toolbarName2Set()
        toolbarName2 = New String() {"", "インポート", "保存", "", "新規", "編集", "削除", "", "検索"}
    End Sub

    ''' <summary>
    ''' Returns the bare address of a header line ("From: Taro &lt;taro@example.jp&gt;"), a header
    ''' value or one address: the text inside &lt;&gt; when there is one, else the value without
    ''' its header name. A header name alone ("from:") gives "".
    ''' </summary>
    Public Function PicUpAddress(ByVal s As String) As String
        Dim posStart As Integer
        Dim posEnd As Integer
        s = Trim(s)
        posStart = InStr(s, "<")
        If posStart > 0 Then
            posEnd = InStr(posStart, s, ">")
            If posEnd > 0 Then
                Return Trim(Mid(s, posStart + 1, posEnd - posStart - 1))
            End If
        End If
        posStart = InStr(s, ":")
        If posStart > 0 AndAlso (posStart = Len(s) OrElse Mid(s, posStart + 1, 1) = " ") Then
            s = Mid(s, posStart + 1)
        End If
        Return Trim(s)
    End Function

    ''' <summary>
    ''' Converts the time part of a Received header to a Date, dropping a trailing comment such as
    ''' "(JST)".
    ''' </summary>
    Public Function PicUpDate(ByVal s As String) As Date
        s = Trim(s)
        If s.EndsWith(")") AndAlso InStrRev(s, "(") > 0 Then
            s = Trim(Left(s, InStrRev(s, "(") - 1))
        End If
        Return CDate(s)
    End Function

    ''' <summary>
    ''' Adds the full path of every file matching pattern in folder and its subfolders to list.
    ''' </summary>
    Public Sub GetAllFiles(ByVal folder As String, ByVal pattern As String, ByVal list As ArrayList)
        list.AddRange(System.IO.Directory.GetFiles(folder, pattern, System.IO.SearchOption.AllDirectories))
    End Sub

End Module
