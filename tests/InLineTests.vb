Imports System.Xml

''' <summary>
''' One test for each task a user does with the form, then the rules and error paths those
''' tasks rest on.
''' </summary>
Public Class InLineTests
    ''' <summary>
    ''' There is a title row, then three records. "A123" and "a123" differ only in case, which the
    ''' filter tests rely on to show that matching is case-sensitive.
    ''' </summary>
    Private Shared ReadOnly Data As String() = {"名称,编号,城市", "张三,A123,北京", "李四,B456,上海", "王五,a123,广州"}

    ''' <summary>
    ''' Builds one saved task with titles on. The default FillCols "3;1;" names source columns 3 and
    ''' 1, which the load test expects to read back as 城市 then 名称. DSheetName is the file name
    ''' without its extension, which matches the stub's one sheet.
    ''' </summary>
    Private Shared Function Task(ByVal name As String, ByVal path As String, Optional ByVal fillCols As String = "3;1;", Optional ByVal widths As String = "", Optional ByVal range As String = "$A$1:$C$4") As String
        Return String.Format("<task Name=""{0}"" FilePath=""{1}"" DSheetName=""{2}"" DRange=""{3}"" IsContainTitle=""1"" FillCols=""{4}"" FillColsWidth=""{5}"" />",
                             name, path, IO.Path.GetFileNameWithoutExtension(path), range, fillCols, widths)
    End Function

    ''' <summary>
    ''' The config is read from disk on every call, so each assertion sees what the form actually
    ''' wrote, not a copy it holds in memory.
    ''' </summary>
    Private Shared Function SavedTasks() As XmlNodeList
        Dim config As New XmlDocument()
        config.Load(Session.ConfigPath)
        Return config.GetElementsByTagName("task")
    End Function

    ''' <summary>
    ''' Every item is set, not only the listed ones, so any selection left from an earlier step is
    ''' cleared first.
    ''' </summary>
    Private Shared Sub SelectOnly(ByVal list As ListView, ByVal ParamArray indexes() As Integer)
        For Each item As ListViewItem In list.Items
            item.Selected = indexes.Contains(item.Index)
        Next
    End Sub

    <Fact>
    Public Sub Start_ListsPlaceholderThenSavedNames()
        ' The expected list holds the placeholder, then each name once. The entry without a
        ' FilePath is left out, and the second "A" adds nothing.
        Using s As New Session(Task("A", "/a.csv") & "<task Name=""B"" DSheetName=""b"" />" & Task("A", "/b.csv") & Task("C", "/c.csv"))
            Assert.Equal("整行录入 V1.1.0 Beta", s.Form.Text)
            Assert.Equal({"新建配置", "A", "C"}, s.Form.cb_settings.Items.Cast(Of String)())
            Assert.Equal("已新建用户自定义配置", s.Form.lbl_stat.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PickSource_ShowsRangeCutToUsedArea()
        Using s As New Session()
            Dim path As String = s.Book("book", Data)
            ' A1:C9 runs past the data, which ends at row 4. The expected text $A$1:$C$4 is that
            ' range cut down to the sheet's used area, and there is one "列" entry per column.
            s.Pick(s.Form.Button1, Session.Ref(path, "A1:C9"))
            Assert.Equal(FormWindowState.Normal, s.Form.WindowState)
            Assert.Equal("book!$A$1:$C$4", s.Form.TextBox1.Text)
            Assert.Equal("数据文件:" & path, s.Form.lbl_src_info.Text)
            Assert.Equal({"A列", "B列", "C列"}, Session.Texts(s.Form.lv_src))
        End Using
    End Sub

    <Fact>
    Public Sub PickSource_CancelBadReferenceAndRangeOutsideData()
        Using s As New Session()
            Dim path As String = s.Book("book", Data)
            ' First a valid pick is made. The Cancel that follows and the unreadable "1A" must
            ' both leave it in place. Only the bad reference shows a message, and that message
            ' quotes the reference.
            s.Pick(s.Form.Button1, Session.Ref(path, "A1:B2"))
            s.Answer("Cancel")
            s.Form.Button1.PerformClick()
            s.Pick(s.Form.Button1, Session.Ref(path, "1A"))
            Assert.Equal("book!$A$1:$B$2", s.Form.TextBox1.Text)
            Assert.Equal({"A列", "B列"}, Session.Texts(s.Form.lv_src))
            Assert.Single(s.Messages)
            Assert.Contains("book!1A", s.Messages(0))

            ' E6:F9 shares no cell with the used area A1:C4, so the overlap is Nothing. The same
            ' warning then goes to both a message box and the status label.
            s.Pick(s.Form.Button1, Session.Ref(path, "E6:F9"))
            Assert.Equal("请重新选择 有数据的区域!", s.Messages(1))
            Assert.Equal("请重新选择 有数据的区域!", s.Form.lbl_stat.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Titles_ComeFromFirstRowWithLetterForBlank()
        Using s As New Session()
            ' The title cell for column B is empty, so with titles on, that column falls back to
            ' its letter name "B列".
            Dim path As String = s.Book("book", "名称,,城市", "张三,A123,北京")
            s.Pick(s.Form.Button1, Session.Ref(path, "A1:C2"))
            s.Form.CheckBox1.Checked = True
            Assert.Equal({"名称", "B列", "城市"}, Session.Texts(s.Form.lv_src))
            s.Form.CheckBox1.Checked = False
            Assert.Equal({"A列", "B列", "C列"}, Session.Texts(s.Form.lv_src))
        End Using
    End Sub

    <Fact>
    Public Sub ChooseColumns_AddAllRemoveAndMove()
        Using s As New Session()
            ' The add and add-all buttons stay off until a source range has been picked.
            Assert.False(s.Form.Button3.Enabled Or s.Form.Button6.Enabled)
            s.Pick(s.Form.Button1, Session.Ref(s.Book("book", Data), "A1:C4"))
            SelectOnly(s.Form.lv_src, 0, 2)
            s.Form.Button3.PerformClick()
            Assert.Equal({"A列", "C列"}, Session.Texts(s.Form.lv_dst))
            SelectOnly(s.Form.lv_src, 0)
            s.Form.Button3.PerformClick()
            Assert.Equal("A列已经存在本列了", s.Form.lbl_stat.Text)
            ' After A and C are added, add-all appends only the missing B and keeps the order
            ' already chosen, giving A, C, B.
            s.Form.Button6.PerformClick()
            Assert.Equal({"A列", "C列", "B列"}, Session.Texts(s.Form.lv_dst))

            SelectOnly(s.Form.lv_dst, 1)
            s.Form.Button8.PerformClick()
            Assert.Equal({"C列", "A列", "B列"}, Session.Texts(s.Form.lv_dst))
            SelectOnly(s.Form.lv_dst, 0)
            s.Form.Button7.PerformClick()
            Assert.Equal({"A列", "C列", "B列"}, Session.Texts(s.Form.lv_dst))
            SelectOnly(s.Form.lv_dst, 0, 2)
            s.Form.Button4.PerformClick()
            Assert.Equal({"C列"}, Session.Texts(s.Form.lv_dst))
            SelectOnly(s.Form.lv_dst, 0)
            s.Form.Button4.PerformClick()
            ' Once the chosen list is empty, remove, move-down and move-up are all expected to be
            ' disabled.
            Assert.False(s.Form.Button4.Enabled Or s.Form.Button7.Enabled Or s.Form.Button8.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The list starts as A, B, C, D. Moving A and B up leaves them in place, since A is first, and
    ''' moving C and D down changes nothing either. Moving B and C down takes D above them (A, D, B,
    ''' C), and moving them back up restores the order.
    ''' </summary>
    <Fact>
    Public Sub MoveBlock_ShiftsAsOneAndStaysAtEitherEnd()
        Using s As New Session()
            s.Pick(s.Form.Button1, Session.Ref(s.Book("book", "1,2,3,4"), "A1:D1"))
            s.Form.Button6.PerformClick()
            SelectOnly(s.Form.lv_dst, 0, 1)
            s.Form.Button8.PerformClick()
            SelectOnly(s.Form.lv_dst, 2, 3)
            s.Form.Button7.PerformClick()
            Assert.Equal({"A列", "B列", "C列", "D列"}, Session.Texts(s.Form.lv_dst))
            SelectOnly(s.Form.lv_dst, 1, 2)
            s.Form.Button7.PerformClick()
            Assert.Equal({"A列", "D列", "B列", "C列"}, Session.Texts(s.Form.lv_dst))
            SelectOnly(s.Form.lv_dst, 2, 3)
            s.Form.Button8.PerformClick()
            Assert.Equal({"A列", "B列", "C列", "D列"}, Session.Texts(s.Form.lv_dst))
        End Using
    End Sub

    <Fact>
    Public Sub PickTarget_ShowsCellAndEnablesApply()
        Using s As New Session()
            Assert.False(s.Form.Button5.Enabled)
            s.Pick(s.Form.Button2, Session.Ref(s.Book("book", Data), "E2"))
            Assert.Equal("book!$E$2", s.Form.TextBox2.Text)
            Assert.True(s.Form.Button5.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Apply_MakesOneBoxAndColumnPerChosenColumn()
        Using s As New Session()
            s.Apply(s.Book("book", Data))
            ' With no saved widths, each of the three chosen columns gets a 120-wide box.
            Assert.Equal({120, 120, 120}, s.Boxes().Select(Function(box) box.Width))
            Assert.Equal({"A列", "B列", "C列"}, s.Form.ListView1.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
            Assert.True(s.Form.Button10.Visible And s.Form.Button11.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Apply_WithoutSourceShowsMessage()
        Using s As New Session()
            s.Pick(s.Form.Button2, Session.Ref(s.Book("book", Data), "E2"))
            s.Form.Button5.PerformClick()
            Assert.Equal({"源数据区 未选择。请先在Excel中选择单元格。"}, s.Messages)
            Assert.Empty(s.Boxes())
        End Using
    End Sub

    <Fact>
    Public Sub Filter_ListsMatchingRowsAndDownSelectsFirst()
        Using s As New Session()
            s.Apply(s.Book("book", Data))
            ' Box 1 filters the 编号 column. "123" is found in A123 and in a123, so 张三 and 王五 are
            ' listed, but not the title row. ProcessCmdKey is protected, so the Down key is sent
            ' through reflection.
            s.Boxes()(1).Text = "123"
            Assert.Equal({"张三", "王五"}, Session.Texts(s.Form.ListView1))
            Dim down As Object() = {New Message(), Keys.Down}
            GetType(Global.InLine.InLine).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.Form, down)
            Assert.True(s.Form.ListView1.Items(0).Selected)
        End Using
    End Sub

    <Fact>
    Public Sub Filter_EveryBoxMustBeContainedCaseSensitively()
        Using s As New Session()
            s.Apply(s.Book("book", Data))
            ' "A1" matches A123 but not a123. Emptying the box brings back all four rows, the
            ' title row included, since titles are off. With boxes 0 and 1 both set, 王五 fails on
            ' "B", so every box must match for a row to be listed.
            s.Boxes()(1).Text = "A1"
            Assert.Equal({"张三"}, Session.Texts(s.Form.ListView1))
            s.Boxes()(1).Text = ""
            Assert.Equal({"名称", "张三", "李四", "王五"}, Session.Texts(s.Form.ListView1))
            s.Boxes()(0).Text = "王"
            s.Boxes()(1).Text = "B"
            Assert.Empty(s.Form.ListView1.Items)
        End Using
    End Sub

    <Fact>
    Public Sub WriteRow_EnterFillsFirstBlankRowAtTarget()
        Using s As New Session()
            Dim path As String = s.Book("book", Data)
            s.Apply(path)
            s.Boxes()(0).Text = "李"
            s.Form.ListView1.Items(0).Selected = True
            Dim enter As Object() = {New KeyEventArgs(Keys.Enter)}
            ' Enter on the selected row already writes it once, into row 2, because E2 is blank.
            ' DoWriteExcel then finds E2 filled and writes to row 3, which is why the status names
            ' E3. Column D stays empty because only E to G are written.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.Form.ListView1, enter)
            Assert.True(s.Form.DoWriteExcel())
            Assert.Equal("已成功写入一条记录到 E3 所在行", s.Form.lbl_stat.Text)
            Dim rows As String() = IO.File.ReadAllLines(path)
            Assert.Equal("张三,A123,北京,,李四,B456,上海", rows(1))
            Assert.Equal("李四,B456,上海,,李四,B456,上海", rows(2))
            IO.File.Delete(path)
            ' A folder now stands where the file was, so writing the sheet back fails.
            ' DoWriteExcel must then report False and the error status.
            IO.Directory.CreateDirectory(path)
            Assert.False(s.Form.DoWriteExcel())
            Assert.Equal("无法写入，发生错误", s.Form.lbl_stat.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FitBoxes_TakeColumnWidthLessSix()
        Using s As New Session()
            s.Apply(s.Book("book", Data))
            ' A column widened to 200 gives a box 6 narrower, 194. The other two boxes keep 120.
            s.Form.ListView1.Columns(1).Width = 200
            s.Form.Button10.PerformClick()
            Assert.Equal({120, 194, 120}, s.Boxes().Select(Function(box) box.Width))
        End Using
    End Sub

    <Fact>
    Public Sub ClearBoxes_EmptiesThemAndFilterRunsOnNextKey()
        Using s As New Session()
            s.Apply(s.Book("book", Data))
            s.Boxes()(0).Text = "张"
            s.Boxes()(2).Text = "北"
            ' The clear button empties every box and lists all rows again. The filter then reacts
            ' as usual to the next change, so "B" leaves only 李四.
            s.Form.Button11.PerformClick()
            Assert.All(s.Boxes(), Sub(box) Assert.Equal("", box.Text))
            Assert.Equal({"名称", "张三", "李四", "王五"}, Session.Texts(s.Form.ListView1))
            s.Boxes()(1).Text = "B"
            Assert.Equal({"李四"}, Session.Texts(s.Form.ListView1))
        End Using
    End Sub

    <Fact>
    Public Sub Fold_HidesSetupAndShrinksThenRestores()
        Using s As New Session()
            s.Form.Button9.PerformClick()
            Assert.False(s.Form.GroupBox1.Visible Or s.Form.GroupBox3.Visible)
            Assert.Equal(274, s.Form.Height)
            Assert.Equal("展开设置", s.Form.Button9.Text)
            s.Form.Button9.PerformClick()
            Assert.True(s.Form.GroupBox1.Visible And s.Form.GroupBox3.Visible)
            Assert.Equal(597, s.Form.Height)
            Assert.Equal("收起设置", s.Form.Button9.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Save_WritesTaskAndAddsName()
        Using s As New Session()
            Dim path As String = s.Book("book", Data)
            s.Apply(path)
            ' The queued answers confirm the name prompt with "mine". IsContainTitle is "0"
            ' because the title box was never ticked. FillCols holds 1-based column numbers, and
            ' each of the three boxes' width 120 is stored, each followed by ";".
            s.Answer("OK", "mine")
            s.Form.saveSetting.PerformClick()
            Dim task As XmlElement = SavedTasks()(0)
            Assert.Equal({"mine", path, "book", "$A$1:$C$4", "0", "1;2;3;", "120;120;120;"},
                         {"Name", "FilePath", "DSheetName", "DRange", "IsContainTitle", "FillCols", "FillColsWidth"}.Select(Function(a) task.GetAttribute(a)))
            Assert.Contains("mine", s.Form.cb_settings.Items.Cast(Of String)())
            Assert.Equal("已保存配置：mine", s.Form.lbl_stat.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Save_IncompleteEmptyNameAndOverwrite()
        Using s As New Session()
            ' With nothing picked, saving is refused with a message. Then an empty name, after a
            ' complete setup, must leave the config without any task.
            s.Form.saveSetting.PerformClick()
            Assert.Equal("当前配置不完整，无法保存。 至少需要完成源数据区 、待填写区的设置", s.Messages(0))
            Assert.Equal("当前配置不完整，无法保存", s.Form.lbl_stat.Text)
            s.Apply(s.Book("book", Data))
            s.Answer("OK", "")
            s.Form.saveSetting.PerformClick()
            Assert.Empty(SavedTasks())
        End Using
        Using s As New Session(Task("mine", "{dir}/book.csv"))
            s.Book("book", Data)
            s.Form.cb_settings.SelectedItem = "mine"
            s.Form.CheckBox1.Checked = False
            s.Answer("Yes")
            ' Answering Yes overwrites the existing "mine" rather than adding a second entry, so
            ' exactly one task remains, now with titles off.
            s.Form.saveSetting.PerformClick()
            Assert.Equal("是否覆盖配置:mine", s.Messages(0))
            Assert.Equal("0", SavedTasks().Cast(Of XmlElement).Single().GetAttribute("IsContainTitle"))
        End Using
    End Sub

    <Fact>
    Public Sub Load_RestoresRangeTitlesAndColumns()
        Using s As New Session(Task("mine", "{dir}/book.csv"))
            s.Book("book", Data)
            s.Form.cb_settings.SelectedItem = "mine"
            Assert.Equal("book!$A$1:$C$4", s.Form.TextBox1.Text)
            Assert.True(s.Form.CheckBox1.Checked)
            ' With titles on, the saved FillCols "3;1;" comes back as the first-row titles of
            ' columns 3 and 1, in that order.
            Assert.Equal({"城市", "名称"}, Session.Texts(s.Form.lv_dst))
            Assert.Equal("已成功加载配置", s.Form.lbl_stat.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Load_MissingFileFirstOfRepeatedNameOrBrokenEntry()
        Using s As New Session(Task("gone", "{dir}/gone.csv") & Task("gone", "{dir}/book.csv") & Task("broken", "{dir}/book.csv", range:=""))
            s.Book("book", Data)
            ' Two entries are named "gone", and selecting the name uses the first one, whose file
            ' does not exist. The "broken" entry has an empty DRange, which gives the error status
            ' and leaves the source list empty.
            s.Form.cb_settings.SelectedItem = "gone"
            Assert.Equal("无法找到 此配置中的数据文件。请重新编辑", s.Form.lbl_stat.Text)
            s.Form.cb_settings.SelectedItem = "broken"
            Assert.Equal("本配置存在错误。请重新编辑", s.Form.lbl_stat.Text)
            Assert.Empty(s.Form.lv_src.Items)
        End Using
    End Sub

    <Fact>
    Public Sub Apply_UsesSavedWidthsOnlyWhenOnePerColumn()
        ' "100;80;" gives one width for each of the two loaded columns, so it is used. "100;"
        ' gives one width for two columns, so the defaults of 120 apply instead.
        Using s As New Session(Task("fits", "{dir}/book.csv", widths:="100;80;") & Task("odd", "{dir}/book.csv", widths:="100;"))
            Dim path As String = s.Book("book", Data)
            For Each name As String In {"fits", "odd"}
                s.Form.cb_settings.SelectedItem = name
                s.Pick(s.Form.Button2, Session.Ref(path, "E2"))
                s.Form.Button5.PerformClick()
                Assert.Equal(If(name = "fits", {100, 80}, {120, 120}), s.Boxes().Select(Function(box) box.Width))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Delete_RemovesTaskAfterConfirmButNotPlaceholder()
        Using s As New Session(Task("mine", "{dir}/book.csv") & Task("other", "{dir}/book.csv"))
            ' With the placeholder selected, delete removes nothing, and both saved tasks remain.
            s.Form.delSetting.PerformClick()
            Assert.Equal(2, SavedTasks().Count)
            s.Form.cb_settings.SelectedItem = "mine"
            s.Answer("Yes")
            s.Form.delSetting.PerformClick()
            Assert.Equal("确认删除配置:mine", s.Messages(0))
            Assert.Equal({"other"}, SavedTasks().Cast(Of XmlElement).Select(Function(task) task.GetAttribute("Name")))
            Assert.Equal({"新建配置", "other"}, s.Form.cb_settings.Items.Cast(Of String)())
            Assert.Equal("已删除", s.Form.lbl_stat.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Mono looks a URL up as a program on PATH before any browser, so a script at
    ''' "http:/www.velnomex.com" under a folder put first on PATH stands in for the browser.
    ''' </summary>
    <Fact>
    Public Sub Link_HandsStudioPageToSystem()
        Using s As New Session()
            Dim opened As String = IO.Path.Combine(s.Folder, "opened")
            Dim browser As String = IO.Path.Combine(s.Folder, "http:", "www.velnomex.com")
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(browser))
            ' The script writes its own path ($0) to the "opened" file, so the test can see which
            ' program the link started.
            IO.File.WriteAllText(browser, "#!/bin/sh" & vbLf & "echo ""$0"" > '" & opened & "'" & vbLf)
            Process.Start("chmod", "+x '" & browser & "'").WaitForExit()
            Dim path As String = Environment.GetEnvironmentVariable("PATH")
            Environment.SetEnvironmentVariable("PATH", s.Folder & IO.Path.PathSeparator & path)
            ' PATH is restored in Finally even if the invoked click throws, so later tests still
            ' see the original search path.
            Try
                Dim click As Object() = {New LinkLabelLinkClickedEventArgs(s.Form.LinkLabel1.Links(0))}
                GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.Form.LinkLabel1, click)
            Finally
                Environment.SetEnvironmentVariable("PATH", path)
            End Try
            ' The started program runs on its own, so the test waits up to 50 × 100 ms for its
            ' output file.
            For wait As Integer = 1 To 50
                If IO.File.Exists(opened) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' $0 is the PATH folder joined to the URL as given, so the expected text keeps the
            ' URL's double slash after "http:".
            Assert.Equal(s.Folder & "/http://www.velnomex.com", IO.File.ReadAllText(opened).Trim())
        End Using
    End Sub

    <Fact>
    Public Sub OpExcel_ColumnLettersPastZAndBlankRowPastPartlyFilledOne()
        Using s As New Session()
            ' The four rows are "1,2,3", ",x,", ",," and "4,,". Across 3 columns, row 2 is not
            ' blank because of the x in B, so the first blank row is A3. Across 1 column, A2 is
            ' already empty.
            Dim sheet = Global.InLine.OpExcel.Instance.AskForWorkbook(s.Book("book", "1,2,3", ",x,", ",,", "4,,")).Worksheets("book")
            ' Tracing BA, which is column 53: (53−1) Mod 26 = 0 gives "A", then (53−1) \ 26 = 2,
            ' and (2−1) Mod 26 = 1 gives "B", so the result is "BA".
            Assert.Equal({"Z", "AA", "AZ", "BA"}, {"Z1", "AA1", "AZ1", "BA1"}.Select(Function(a) Global.InLine.OpExcel.Instance.GetRangeColStr(sheet.Range(a))))
            Dim target As Microsoft.Office.Interop.Excel.Range = Nothing
            Assert.True(Global.InLine.OpExcel.Instance.GetLastBlankRow(sheet.Range("A1"), 3, target))
            Assert.Equal("$A$3", target.Address())
            Assert.True(Global.InLine.OpExcel.Instance.GetLastBlankRow(sheet.Range("A1"), 1, target))
            Assert.Equal("$A$2", target.Address())
        End Using
    End Sub
End Class
