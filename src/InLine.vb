' Implements a Windows Forms lookup-and-entry tool over Excel through COM interop, with settings
' kept in an XML file next to the executable. The user picks a source range (m_src) and a
' destination anchor range (m_dst), then chooses source columns from lv_src into lv_dst. Button5
' then builds one filter TextBox per chosen column plus matching ListView1 columns, and caches the
' source values in m_data. Typing in the filters re-runs refreshDataList, which shows the rows
' whose chosen cells contain every filter text. Double-click or Enter writes the selected row into
' the next blank row at the destination. Named settings store the source location and column
' choices, keyed by name in m_dic and listed in cb_settings.
Imports System.Xml


''' <summary>
''' Form code-behind; the designer controls (list views, text boxes, buttons, FlowLayoutPanel1) are
''' used directly by the handlers below.
''' </summary>
Public Class InLine
    ''' <summary>
    ''' Workbook behind the current setting; cb_settings_SelectedIndexChanged reuses it when the
    ''' next setting names the same file path.
    ''' </summary>
    Dim m_srcbook As Microsoft.Office.Interop.Excel.Workbook = Nothing
    ''' <summary>
    ''' Source data range, trimmed to the sheet's used range by initByRangeSrc; its columns are
    ''' numbered 1..n, and those numbers are the keys of lv_src and lv_dst items.
    ''' </summary>
    Dim m_src As Microsoft.Office.Interop.Excel.Range = Nothing
    ''' <summary>
    ''' Destination anchor; only its first cell is passed to GetLastBlankRow when writing, and it is
    ''' not stored in saved settings.
    ''' </summary>
    Dim m_dst As Microsoft.Office.Interop.Excel.Range = Nothing


    ''' <summary>
    ''' Drops the workbook reference so the form holds no COM object after closing.
    ''' </summary>
    Private Sub InLine_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_srcbook = Nothing

    End Sub
   
    Private Sub InLine_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Placeholder headers only; Button5 clears and rebuilds the columns from lv_dst, and
        ' loading a setting clears ListView1.
        ListView1.Columns.Add("A列", 120)
        ListView1.Columns.Add("C列", 120)

        ListView1.FullRowSelect = True


        lv_src.View = View.LargeIcon
        lv_src.LargeImageList = ImageList1
        lv_src.Items.Clear()

        lv_dst.View = View.LargeIcon
        lv_dst.LargeImageList = ImageList1
        lv_dst.Items.Clear()

        ' Settings must be loaded before RefreshControlsStat, which decides whether delSetting is
        ' enabled from cb_settings.Text.
        initSetting()
        RefreshControlsStat()
    End Sub

    ''' <summary>
    ''' The combo always starts with the new-setting placeholder entry, followed by every name read
    ''' from the file, in m_dic order.
    ''' </summary>
    Private Function initSetting()
        cb_settings.Items.Clear()
        cb_settings.Items.Add(UserDefineSetting)
        cb_settings.Text = UserDefineSetting

        ReadAllSetting(m_dic)

        For Each item As KeyValuePair(Of String, SettingItem) In m_dic
            cb_settings.Items.Add(item.Key)
        Next
    End Function

    ''' <summary>
    ''' Rebuilds settingDic from every task element in the config file. Errors are resumed, so a
    ''' missing or unreadable file leaves the dictionary empty, and the function still returns True
    ''' on every path.
    ''' </summary>
    Private Function ReadAllSetting(ByRef settingDic As Dictionary(Of String, SettingItem)) As Boolean
        On Error Resume Next
        Dim xmls As XmlDocument = New XmlDocument()
        ' With no resolver, external resources referenced by the XML are not fetched while
        ' loading.
        xmls.XmlResolver = Nothing
        xmls.Load(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, UserSettingFileName))
        ' The clear comes after Load, so even a failed load leaves an empty dictionary rather than
        ' stale entries.
        settingDic.Clear()

        Dim node As XmlNode
        Dim nodes As XmlNodeList = xmls.GetElementsByTagName("task")
        Dim setItem As SettingItem

        For j As Integer = 0 To nodes.Count - 1
            node = nodes.Item(j)
            ' Only elements that carry a FilePath attribute become settings; any other attribute
            ' that is missing makes its read fail, and that error is resumed.
            If node.Attributes.ItemOf("FilePath") Is Nothing Then
                Continue For
            End If

            setItem = New SettingItem
            setItem.name = node.Attributes.GetNamedItem("Name").Value
            setItem.filePath = node.Attributes.GetNamedItem("FilePath").Value
            setItem.dSheetName = node.Attributes.GetNamedItem("DSheetName").Value
            setItem.dRange = node.Attributes.GetNamedItem("DRange").Value
            setItem.isContainTitle = node.Attributes.GetNamedItem("IsContainTitle").Value
            setItem.fillCols = node.Attributes.GetNamedItem("FillCols").Value
            setItem.fillColsWidth = node.Attributes.GetNamedItem("FillColsWidth").Value

            ' When two task elements share a name, the first one in document order wins.
            If Not settingDic.ContainsKey(setItem.name) Then
                settingDic.Add(setItem.name, setItem)
            End If
        Next

        xmls = Nothing
        Return True
    End Function


    ''' <summary>
    ''' Deletes the first task element whose Name matches and saves the file straight away. Returns
    ''' False when nothing matched; in that case the file is not rewritten.
    ''' </summary>
    Private Function RemoveSetting(ByVal settingName As String) As Boolean
        On Error Resume Next
        Dim xmls As XmlDocument = New XmlDocument()
        xmls.XmlResolver = Nothing
        xmls.Load(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, UserSettingFileName))

        Dim node As XmlNode
        Dim nodes As XmlNodeList = xmls.GetElementsByTagName("task")

        For j As Integer = 0 To nodes.Count - 1
            node = nodes.Item(j)
            If node.Attributes.ItemOf("Name") Is Nothing Then
                Continue For
            End If
            ' Names are compared by exact, case-sensitive string equality, so the match must be
            ' identical to the key used in m_dic.
            If node.Attributes.GetNamedItem("Name").Value = settingName Then
                node.ParentNode.RemoveChild(node)
                xmls.Save(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, UserSettingFileName))
                xmls = Nothing
                Return True
            End If
        Next

        xmls = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Upserts a setting: an existing task with the same name is removed, and a new element is
    ''' appended at the end of /InLine/UserSettings. Any failure, such as that parent node being
    ''' absent, jumps to hErr and returns False, and the file is left unsaved.
    ''' </summary>
    Private Function AddSetting(ByVal setItem As SettingItem) As Boolean
        On Error GoTo hErr:
        Dim xmls As XmlDocument = New XmlDocument()
        xmls.XmlResolver = Nothing
        xmls.Load(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, UserSettingFileName))


        Dim node As XmlNode
        Dim nodes As XmlNodeList = xmls.GetElementsByTagName("task")


        ' Only the first same-named element is removed, which matches ReadAllSetting keeping only
        ' the first duplicate.
        For j As Integer = 0 To nodes.Count - 1
            node = nodes.Item(j)
            If node.Attributes.ItemOf("Name") Is Nothing Then
                Continue For
            End If
            If node.Attributes.GetNamedItem("Name").Value = setItem.name Then
                node.ParentNode.RemoveChild(node)
                Exit For
            End If
        Next


        ' The config file must already contain this node; if it is absent, node is Nothing and
        ' AppendChild raises, so control goes to hErr.
        node = xmls.SelectSingleNode("/InLine/UserSettings")

        Dim element As XmlElement = xmls.CreateElement("task")
        element.SetAttribute("Name", setItem.name)
        element.SetAttribute("FilePath", setItem.filePath)
        element.SetAttribute("DSheetName", setItem.dSheetName)
        element.SetAttribute("DRange", setItem.dRange)
        element.SetAttribute("IsContainTitle", setItem.isContainTitle)
        element.SetAttribute("FillCols", setItem.fillCols)
        element.SetAttribute("FillColsWidth", setItem.fillColsWidth)

        ' Appending rather than replacing in place moves an overwritten setting to the end, which
        ' changes its order on the next ReadAllSetting.
        node.AppendChild(element)

        xmls.Save(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, UserSettingFileName))
        xmls = Nothing


        Return True
hErr:
        Return False
    End Function

    ''' <summary>
    ''' Loads the chosen setting. First it resets every source, destination and filter control. It
    ''' then validates the stored fields, opens or reuses the workbook, rebuilds lv_src from the
    ''' stored range, and restores the lv_dst column picks in their saved order.
    ''' </summary>
    Private Sub cb_settings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_settings.SelectedIndexChanged
        On Error GoTo hErr

        m_curSettingName = cb_settings.Text

        lv_dst.Clear()
        lv_src.Clear()
        TextBox1.Clear()
        TextBox2.Clear()
        m_dst = Nothing
        ' Filter TextBoxes are disposed from the last index down, and their tooltips detached,
        ' before the panel is cleared.
        For i As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
            ToolTip1.SetToolTip(FlowLayoutPanel1.Controls.Item(i), Nothing)
            FlowLayoutPanel1.Controls.Item(i).Dispose()
        Next
        FlowLayoutPanel1.Controls.Clear()
        ListView1.Clear()
        RefreshControlsStat()

        If m_curSettingName = UserDefineSetting Then
            lbl_stat.Text = "已新建用户自定义配置"
            Exit Sub
        End If

        If Not m_dic.ContainsKey(m_curSettingName) Then
            lbl_stat.Text = "不存在此配置"
            Exit Sub
        End If

        Dim item As SettingItem = m_dic.Item(m_curSettingName)

        If Not System.IO.File.Exists(item.filePath) Then
            lbl_stat.Text = "无法找到 此配置中的数据文件。请重新编辑"
            Exit Sub
        End If

        If item.dSheetName.Length = 0 Or item.dRange.Length = 0 Or item.fillCols.Length = 0 Then
            lbl_stat.Text = "本配置存在错误。请重新编辑"
            Exit Sub
        End If

        ' The workbook is asked for again only when the stored path differs from the open
        ' workbook's FullName; otherwise the open one is reused.
        If Not m_srcbook Is Nothing Then
            If m_srcbook.FullName <> item.filePath Then
                m_srcbook = OpExcel.Instance.AskForWorkbook(item.filePath)
            End If
        Else
            m_srcbook = OpExcel.Instance.AskForWorkbook(item.filePath)
        End If
        ' dRange holds the text of Range.Address(), for example "$A$1:$D$50", so it resolves on
        ' the stored sheet name.
        m_src = m_srcbook.Worksheets(item.dSheetName).Range(item.dRange)

        ' Setting Checked fires CheckBox1_CheckedChanged only when the value actually changes;
        ' initByRangeSrc below rebuilds lv_src either way.
        If (item.isContainTitle = "1") Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If

        ' initByRangeSrc clears lv_dst, so the saved columns must be restored after it.
        initByRangeSrc()

        ' fillCols is written with a trailing ';', so "1;3;" splits to "1", "3" and an empty
        ' string; the empty key is in neither list, so it is skipped.
        Dim fillColArr As String() = item.fillCols.Split(";")
        Dim key As String
        Dim lvItem As ListViewItem
        For Each key In fillColArr
            ' Keys absent from lv_src (the stored range now has fewer columns) are dropped
            ' quietly, and repeated keys are added only once.
            If lv_src.Items.ContainsKey(key) Then
                If Not lv_dst.Items.ContainsKey(key) Then
                    lvItem = lv_src.Items.Item(key)
                    lv_dst.Items.Add(lvItem.Name, lvItem.Text, lvItem.ImageKey)
                End If
            End If
        Next
        RefreshControlsStat()
        lbl_stat.Text = "已成功加载配置"
        Exit Sub
hErr:
        lbl_stat.Text = Err.Description
    End Sub

    ''' <summary>
    ''' Builds a SettingItem from the current source range, title flag, lv_dst column order and
    ''' filter box widths, then writes it through AddSetting. On success it re-reads m_dic so that
    ''' later loads see the new values.
    ''' </summary>
    Private Sub saveSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveSetting.Click
        On Error Resume Next
        ' Saving needs a source range and at least one chosen column; the destination range is not
        ' part of a setting.
        If m_src Is Nothing Or lv_dst.Items.Count <= 0 Or lv_src.Items.Count <= 0 Then
            MsgBox("当前配置不完整，无法保存。 至少需要完成源数据区 、待填写区的设置", MsgBoxStyle.OkOnly, "整行录入")
            lbl_stat.Text = "当前配置不完整，无法保存"
            Exit Sub
        End If

        Dim strName As String = ""
        ' A new setting always asks for a name. For an existing one, Yes overwrites under the same
        ' name, and No asks for a new name prefilled with the current one; an empty or cancelled
        ' input aborts the save.
        If m_curSettingName = UserDefineSetting Then
            strName = InputBox("输入配置名称", "请输入配置名称")
        Else
            If (MsgBox("是否覆盖配置:" + m_curSettingName, MsgBoxStyle.YesNo, "整行录入") = MsgBoxResult.Yes) Then
                strName = CStr(m_curSettingName)
            Else
                strName = InputBox("输入新的配置名称", "输入新的配置名称", CStr(m_curSettingName))
            End If
        End If

        If strName = "" Then
            Exit Sub
        End If

        Dim item As New SettingItem
        item.name = strName
        ' Worksheet.Parent is the workbook, so FullName gives the full file path that
        ' cb_settings_SelectedIndexChanged checks with File.Exists.
        item.filePath = m_src.Worksheet.Parent.FullName
        item.dSheetName = m_src.Worksheet.Name
        item.dRange = m_src.Address()

        If CheckBox1.Checked Then
            item.isContainTitle = "1"
        Else
            item.isContainTitle = "0"
        End If

        ' Example: lv_dst holding source columns 3 then 1 gives fillCols "3;1;". The order is
        ' kept, so the filter and output columns come back in the same order.
        item.fillCols = ""
        For index As Integer = 0 To lv_dst.Items.Count - 1
            item.fillCols &= lv_dst.Items.Item(index).Name & ";"
        Next

        ' Widths come from the filter TextBoxes that exist now, so saving before pressing Button5
        ' stores an empty width list.
        item.fillColsWidth = ""
        For index As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
            item.fillColsWidth &= FlowLayoutPanel1.Controls.Item(index).Width.ToString() & ";"
        Next

        ' The combo only gains an entry here and never loses one, so overwriting keeps a single
        ' listing for that name.
        If AddSetting(item) Then
            lbl_stat.Text = "已保存配置：" + item.name
            ReadAllSetting(m_dic)
            If Not cb_settings.Items.Contains(item.name) Then
                Call cb_settings.Items.Add(item.name)
            End If
        Else
            lbl_stat.Text = "保存配置失败！"
        End If

    End Sub

    ''' <summary>
    ''' Deletion order matters: the file is changed first, and m_dic and cb_settings are updated
    ''' only when RemoveSetting reports a match.
    ''' </summary>
    Private Sub delSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delSetting.Click
        If m_curSettingName = UserDefineSetting Then
            lbl_stat.Text = "不能删除 新建配置"
            Exit Sub
        End If

        If Not m_dic.ContainsKey(m_curSettingName) Then
            lbl_stat.Text = "不存在此配置"
            Exit Sub
        End If

        ' m_curSettingName is declared without a type, so it is an Object; CStr turns it into the
        ' String key expected by RemoveSetting and m_dic.
        If MsgBox("确认删除配置:" + m_curSettingName, MsgBoxStyle.YesNo, "请确认") = MsgBoxResult.Yes Then
            If RemoveSetting(CStr(m_curSettingName)) Then
                m_dic.Remove(CStr(m_curSettingName))
                Call cb_settings.Items.Remove(m_curSettingName)
                cb_settings.Text = UserDefineSetting
                lbl_stat.Text = "已删除"
            Else
                lbl_stat.Text = "删除配置 失败"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Picks the source range in Excel, then rebuilds the column list from it; a cancelled or
    ''' failed pick leaves m_src unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim tar As Microsoft.Office.Interop.Excel.Range = Nothing
        If Not UserGetRange(tar) Then
            Exit Sub
        End If

        m_src = tar
        initByRangeSrc()

    End Sub

    ''' <summary>
    ''' Normalises m_src to the part of the selection that holds data, shows where it came from, and
    ''' repopulates lv_src. It empties lv_dst, because the old column numbers may no longer refer to
    ''' the same columns.
    ''' </summary>
    Private Sub initByRangeSrc()
        ' Example: selecting whole columns A:Z on a sheet whose used range is A1:D50 gives A1:D50.
        ' With no overlap at all, Intersect returns Nothing.
        m_src = m_src.Application.Intersect(m_src, m_src.Worksheet.UsedRange)
        If m_src Is Nothing Then
            MsgBox("请重新选择 有数据的区域!", MsgBoxStyle.OkOnly, "整行录入")
            lbl_stat.Text = "请重新选择 有数据的区域!"
            Exit Sub
        End If

        lbl_src_info.Text = "数据文件:" + m_src.Worksheet.Parent.FullName
        TextBox1.Text = m_src.Worksheet.Name + "!" & m_src.Address()
        initLvSrc()
        ' Clearing lv_dst here is why callers that restore saved columns must do so after this
        ' call.
        lv_dst.Items.Clear()
        RefreshControlsStat()
    End Sub


    ''' <summary>
    ''' Fills lv_src with one item per column of m_src. The key is the 1-based column index within
    ''' the range, and the caption is either the first-row value or the sheet column letter followed
    ''' by a suffix.
    ''' </summary>
    Private Function initLvSrc()

        If m_src Is Nothing Then
            Return 0
        End If

        lv_src.View = View.LargeIcon
        lv_src.LargeImageList = ImageList1
        lv_src.Items.Clear()
        ' When the title option is on, the first row supplies the captions, but refreshDataList
        ' still scans that row as data.
        Dim isContainTitle As Boolean = CheckBox1.Checked
        Dim i As Integer
        Dim str As String = ""
        ' i is relative to m_src. For a range starting at column C, key "1" means sheet column C,
        ' and that column letter becomes the fallback caption.
        For i = 1 To m_src.Columns.Count
            str = ""
            If isContainTitle Then
                str = OpExcel.Instance.ReadRangeV(m_src.Cells(1, i), False)
            Else
                str = OpExcel.Instance.GetRangeColStr(m_src.Cells(1, i)) + "列"
            End If

            ' A blank header cell falls back to the column-letter caption, so no item has empty
            ' text.
            If str = "" Then
                str = OpExcel.Instance.GetRangeColStr(m_src.Cells(1, i)) + "列"
            End If

            ' Using the column index as the item Name lets lv_dst, fillCols and the ListView1
            ' column names all carry the same number into m_data lookups.
            lv_src.Items.Add(i.ToString(), str, "col.ico")
        Next

    End Function


    ''' <summary>
    ''' Picks the destination range; its first cell later anchors GetLastBlankRow, and setting it
    ''' enables Button5 through RefreshControlsStat.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim tar As Microsoft.Office.Interop.Excel.Range = Nothing
        If Not UserGetRange(tar) Then
            Exit Sub
        End If

        m_dst = tar
        TextBox2.Text = m_dst.Worksheet.Name + "!" & m_dst.Address()
        RefreshControlsStat()
    End Sub

    ''' <summary>
    ''' Toggling the title option rebuilds only lv_src captions; lv_dst items keep the captions they
    ''' were copied with.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        initLvSrc()
    End Sub

    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        Button1_Click(Nothing, System.EventArgs.Empty)
    End Sub

    Private Sub TextBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Click
        Button2_Click(Nothing, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Copies the selected source columns to the end of lv_dst. A column already present is skipped
    ''' and named in the status bar, so each key appears at most once.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If lv_src.SelectedItems.Count < 1 Then
            Exit Sub
        End If
        Dim listitem As ListViewItem
        For i As Integer = 0 To lv_src.SelectedItems.Count - 1
            listitem = lv_src.SelectedItems.Item(i)
            If Not lv_dst.Items.ContainsKey(listitem.Name) Then
                lv_dst.Items.Add(listitem.Name, listitem.Text, listitem.ImageKey)
            Else
                lbl_stat.Text = listitem.Text + "已经存在本列了"
            End If
        Next
        RefreshControlsStat()
    End Sub

    ''' <summary>
    ''' Adds every source column not yet chosen, keeping lv_src order after any columns already in
    ''' lv_dst.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        For Each listitem As ListViewItem In lv_src.Items
            If Not lv_dst.Items.ContainsKey(listitem.Name) Then
                lv_dst.Items.Add(listitem.Name, listitem.Text, listitem.ImageKey)
            End If
        Next
        RefreshControlsStat()
    End Sub

    ''' <summary>
    ''' Removes the selected chosen columns.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If lv_dst.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ' Walks backwards because each removal shrinks SelectedItems, which would skip entries if
        ' walked forwards.
        For list_i As Integer = lv_dst.SelectedItems.Count - 1 To 0 Step -1
            lv_dst.Items.RemoveByKey(lv_dst.SelectedItems(list_i).Name)
        Next
        RefreshControlsStat()
    End Sub

    ''' <summary>
    ''' Moves the selected block up by one position. The block spans the first to the last selected
    ''' index, and any unselected item inside that span moves with it.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If lv_dst.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' SelectedItems is ordered by index, so the first and last entries bound the block.
        Dim indexStart As Integer = lv_dst.SelectedItems.Item(0).Index
        Dim indexEnd As Integer = lv_dst.SelectedItems.Item(lv_dst.SelectedItems.Count - 1).Index

        Dim listitem As ListViewItem

        Dim List_1 As New List(Of ListViewItem)
        Dim List_2 As New List(Of ListViewItem)
        Dim List_3 As New List(Of ListViewItem)

        ' Example: items a,b,c,d,e with c and d selected (start 2, end 3). List_1 gets a; b sits
        ' just above the block and goes to List_3; List_2 gets c,d; e joins List_3 after b. The
        ' result is a,c,d,b,e. With the block already at the top, the order is unchanged.
        For list_i As Integer = 0 To lv_dst.Items.Count - 1
            listitem = lv_dst.Items.Item(list_i)

            If list_i < indexStart - 1 Then
                List_1.Add(listitem)
            ElseIf list_i = indexStart - 1 Then
                List_3.Add(listitem)
            ElseIf list_i >= indexStart And list_i <= indexEnd Then
                List_2.Add(listitem)
            ElseIf list_i > indexEnd Then
                List_3.Add(listitem)
            End If
        Next

        ' The list is cleared before the saved items are re-added, because a ListViewItem can
        ' belong to only one list view at a time.
        lv_dst.BeginUpdate()
        lv_dst.Items.Clear()
        lv_dst.Items.AddRange(List_1.ToArray())
        lv_dst.Items.AddRange(List_2.ToArray())
        lv_dst.Items.AddRange(List_3.ToArray())
        lv_dst.EndUpdate()
        lv_dst.Focus()
        If List_2.Count > 0 Then
            lv_dst.Items(List_2.Item(0).Name).Focused = True
            lv_dst.Items(List_2.Item(0).Name).EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected block down by one position by pulling the item just below it into the
    ''' front group.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If lv_dst.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim indexStart As Integer = lv_dst.SelectedItems.Item(0).Index
        Dim indexEnd As Integer = lv_dst.SelectedItems.Item(lv_dst.SelectedItems.Count - 1).Index

        Dim listitem As ListViewItem

        Dim List_1 As New List(Of ListViewItem)
        Dim List_2 As New List(Of ListViewItem)
        Dim List_3 As New List(Of ListViewItem)

        ' Example: items a,b,c,d,e with b and c selected (start 1, end 2). List_1 gets a and then
        ' d, the item at end+1; List_2 gets b,c; List_3 gets e. The result is a,d,b,c,e. A block
        ' already at the bottom stays where it is.
        For list_i As Integer = 0 To lv_dst.Items.Count - 1
            listitem = lv_dst.Items.Item(list_i)

            If list_i < indexStart Then
                List_1.Add(listitem)
            ElseIf list_i >= indexStart And list_i <= indexEnd Then
                List_2.Add(listitem)
            ElseIf list_i > indexEnd + 1 Then
                List_3.Add(listitem)
            ElseIf list_i = indexEnd + 1 Then
                List_1.Add(listitem)
            End If
        Next

        lv_dst.BeginUpdate()
        lv_dst.Items.Clear()
        lv_dst.Items.AddRange(List_1.ToArray())
        lv_dst.Items.AddRange(List_2.ToArray())
        lv_dst.Items.AddRange(List_3.ToArray())
        lv_dst.EndUpdate()
        lv_dst.Focus()
        If List_2.Count > 0 Then
            lv_dst.Items(List_2.Item(0).Name).Focused = True
            lv_dst.Items(List_2.Item(0).Name).EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Builds the search area: one ListView1 column and one filter TextBox per lv_dst item, in
    ''' lv_dst order, and then caches the source values through ReadData.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        On Error Resume Next
        If m_src Is Nothing Then
            MsgBox("源数据区 未选择。请先在Excel中选择单元格。", MsgBoxStyle.OkOnly, "整行录入")
            Exit Sub
        End If

        If m_dst Is Nothing Then
            MsgBox("待填写区 未选择。请先在Excel中选择单元格。", MsgBoxStyle.OkOnly, "整行录入")
            Exit Sub
        End If
        ' Resets the suppression flag so that text changes from the new boxes trigger filtering.
        m_Clearing = False

        ListView1.Items.Clear()
        ListView1.Columns.Clear()
        For i As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
            ToolTip1.SetToolTip(FlowLayoutPanel1.Controls.Item(i), Nothing)
            FlowLayoutPanel1.Controls.Item(i).Dispose()
        Next
        FlowLayoutPanel1.Controls.Clear()
        FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(0, 3, 3, 3)
        ' Saved widths apply only while the same setting is still selected and its width count
        ' equals the number of chosen columns; otherwise every box is 120 pixels wide.
        Dim listColWidths As New List(Of Integer)

        If (m_dic.ContainsKey(m_curSettingName)) Then
            Dim strColWidths As String = m_dic.Item(m_curSettingName).fillColsWidth

            ' Example: "100;3;" splits to "100", "3" and an empty string; the empty string is not
            ' numeric, so the list is [100, 3]. With two columns, the widths become 100 and 5.
            For Each itemStr As String In strColWidths.Split(";")
                If IsNumeric(itemStr) Then
                    listColWidths.Add(Convert.ToInt32(itemStr))
                End If
            Next
        End If


        Dim listitem As ListViewItem
        Dim txt As System.Windows.Forms.TextBox

        For i As Integer = 0 To lv_dst.Items.Count - 1
            Dim colWidth As Integer = 120
            ' All or nothing: one missing or extra width discards the whole saved list rather than
            ' misaligning boxes and columns.
            If listColWidths.Count = lv_dst.Items.Count Then
                colWidth = listColWidths.Item(i)
            Else
                colWidth = 120
            End If
            ' Widths are floored at 5 pixels so no filter box collapses to nothing.
            If colWidth <= 5 Then
                colWidth = 5
            End If

            listitem = lv_dst.Items.Item(i)

            ' The column key is the source column number that refreshDataList parses back. The
            ' extra 6 pixels keep the column edges lined up with the TextBoxes, and Button10
            ' subtracts the same 6.
            ListView1.Columns.Add(listitem.Name, listitem.Text, colWidth + 6)

            txt = New System.Windows.Forms.TextBox()
            ToolTip1.SetToolTip(txt, listitem.Text)
            txt.Width = colWidth
            FlowLayoutPanel1.Controls.Add(txt)
            AddHandler txt.TextChanged, AddressOf txt_TextChanged
        Next

        ' ReadData must run after the columns exist, because it compares the chosen-column count
        ' against the source width.
        RefreshControlsStat()
        ReadData()


    End Sub

    ''' <summary>
    ''' Toggles the settings groups and switches between two fixed layouts; the positions and
    ''' heights are absolute pixel values, matched to the designer layout.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        GroupBox1.Visible = Not GroupBox1.Visible
        GroupBox3.Visible = GroupBox1.Visible

        If (GroupBox1.Visible) Then

            GroupBox2.Location = New System.Drawing.Point(23, 328)
            Me.Height = 597
            Me.GroupBox2.Height = 200
            Button9.Text = "收起设置"
        Else
            GroupBox2.Location = New System.Drawing.Point(23, 5)
            Me.Height = 274
            Me.GroupBox2.Height = 200
            Button9.Text = "展开设置"
        End If
    End Sub

    ''' <summary>
    ''' Copies the user-resized ListView1 column widths back onto the filter boxes, reversing the
    ''' 6-pixel gap added in Button5 so each box sits above its column.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        On Error Resume Next

        For i As Integer = 0 To ListView1.Columns.Count - 1
            ' Column i and panel control i correspond because Button5 adds them in the same loop.
            FlowLayoutPanel1.Controls.Item(i).Width = ListView1.Columns.Item(i).Width - 6
        Next

    End Sub

    ''' <summary>
    ''' Empties every filter and then refreshes once, instead of refreshing on every box.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        On Error Resume Next
        ' Raising m_Clearing makes txt_TextChanged return early while each box is emptied.
        m_Clearing = True
        For i As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
            If FlowLayoutPanel1.Controls.Item(i).GetType.FullName <> GetType(System.Windows.Forms.TextBox).FullName Then
                Continue For
            End If

            Dim txt As System.Windows.Forms.TextBox = FlowLayoutPanel1.Controls.Item(i)
            txt.Text = ""
        Next
        m_Clearing = False
        refreshDataList()
    End Sub

    ''' <summary>
    ''' Shared TextChanged handler for all filter boxes, wired in Button5; every keystroke
    ''' re-filters the whole cached data set.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_Clearing Then
            Exit Sub
        End If

        If sender.GetType.FullName <> GetType(System.Windows.Forms.TextBox).FullName Then

            Exit Sub
        End If

        refreshDataList()
    End Sub


    ''' <summary>
    ''' Snapshots the source cell values into m_data, so filtering reads memory and does not call
    ''' Excel on each keystroke. Values edited in Excel afterwards appear only after Button5 is
    ''' pressed again.
    ''' </summary>
    Private Sub ReadData()
        On Error GoTo hErr
        ' A quick sanity check: more chosen columns than the source has cannot all be valid
        ' indexes.
        If lv_dst.Items.Count > m_src.Columns.Count Then
            lbl_stat.Text = "读取数据错误"
            Exit Sub
        End If

        ' For a multi-cell range, Value returns a 2-D array with 1-based row and column bounds,
        ' which refreshDataList indexes as (row, column).
        m_data = m_src.Value()

        Exit Sub
hErr:
        lbl_stat.Text = "读取数据错误" + Err.Description

    End Sub

    ''' <summary>
    ''' Cached cell values from ReadData; while it is Nothing, refreshDataList does nothing.
    ''' </summary>
    Private m_data As Object

    ''' <summary>
    ''' Rebuilds ListView1 with every cached row whose chosen cells each contain the matching filter
    ''' text, compared case-sensitively. Filter i pairs with column i, because Button5 creates boxes
    ''' and columns in the same order.
    ''' </summary>
    Private Sub refreshDataList()
        If m_src Is Nothing Or m_dst Is Nothing Then
            Exit Sub
        End If

        If m_data Is Nothing Then
            Exit Sub
        End If

        On Error GoTo hErr


        Dim txt As System.Windows.Forms.TextBox
        Dim listStr As New List(Of String)
        ' Filter texts are gathered in panel order, which is the same order as ListView1 columns.
        For i As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
            If FlowLayoutPanel1.Controls.Item(i).GetType.FullName <> GetType(System.Windows.Forms.TextBox).FullName Then
                Continue For
            End If

            txt = FlowLayoutPanel1.Controls.Item(i)
            listStr.Add(txt.Text)
        Next

        ' Column names must parse to numbers within 1..the array's column bound; any other value
        ' stops the refresh with an error status.
        Dim listnum As New List(Of Long)
        For i As Integer = 0 To ListView1.Columns.Count - 1
            If Not IsNumeric(ListView1.Columns.Item(i).Name) Then
                lbl_stat.Text = "读取数据错误"
                Exit Sub
            End If

            Dim colNo As Long = Convert.ToInt32(ListView1.Columns.Item(i).Name)
            ' UBound(m_data, 2) is the number of columns in the source snapshot. Example: a
            ' 4-column source rejects column key "5".
            If colNo > UBound(m_data, 2) Or colNo <= 0 Then
                lbl_stat.Text = "读取数据错误"
                Exit Sub
            End If


            listnum.Add(colNo)
        Next

        ' Zero filters, or a count mismatch between boxes and columns, is reported instead of
        ' building rows.
        If (listStr.Count <> listnum.Count) Or listStr.Count <= 0 Then
            lbl_stat.Text = "出错了，列数不一致"
            Exit Sub
        End If

        Dim listItem As ListViewItem
        Dim listLine As New List(Of String)
        Dim rowIsMatch As Boolean
        ListView1.Items.Clear()
        ' Row 1 is included, so with the title option on the header row can match as well.
        For rowIndex = 1 To UBound(m_data, 1)
            rowIsMatch = True
            listLine.Clear()
            For colIndex = 0 To listnum.Count - 1
                Dim colNum As Long = listnum.Item(colIndex)
                ' Empty cells come back as Nothing and become an empty string; numbers and other
                ' values are converted to their string form.
                Dim cellValue As String = m_data(rowIndex, colNum)

                If cellValue Is Nothing Then
                    cellValue = ""
                Else
                    cellValue = cellValue.ToString()
                End If

                listLine.Add(cellValue)

                ' IndexOf with an empty filter returns 0, so a blank box matches every row.
                ' Example: filter "ab" matches the cell "xabc" but not "Ab".
                If (cellValue.IndexOf(listStr(colIndex))) < 0 Then
                    rowIsMatch = False
                End If

            Next
            ' The first chosen column becomes the item text and the rest become subitems, so
            ' SubItems(i) lines up with output column i in DoWriteExcel.
            If rowIsMatch And listLine.Count = listnum.Count Then
                listItem = New ListViewItem()
                listItem.Text = listLine.Item(0)
                For i As Integer = 1 To listLine.Count - 1
                    listItem.SubItems.Add(listLine.Item(i))
                Next
                ListView1.Items.Add(listItem)
            End If

        Next
        Exit Sub
hErr:
        lbl_stat.Text = "读取数据错误" + Err.Description
    End Sub

    ''' <summary>
    ''' Derives enabled and visible states from current data: placeholder selected, source list
    ''' empty, chosen list empty, filter boxes present. It runs after every change to those.
    ''' </summary>
    Private Sub RefreshControlsStat()
        If cb_settings.Text = UserDefineSetting Then
            delSetting.Enabled = False
        Else
            delSetting.Enabled = True
        End If
        If (lv_src.Items.Count > 0) Then
            Button3.Enabled = True
            Button6.Enabled = True
        Else
            Button3.Enabled = False
            Button6.Enabled = False

        End If

        If (lv_dst.Items.Count > 0) Then
            Button4.Enabled = True
            Button5.Enabled = True
            Button7.Enabled = True
            Button8.Enabled = True

        Else
            Button4.Enabled = False
            Button5.Enabled = False
            Button7.Enabled = False
            Button8.Enabled = False
        End If

        If (FlowLayoutPanel1.Controls.Count > 0) Then
            Label3.Visible = True
            Button10.Visible = True
            Button11.Visible = True
        Else
            Label3.Visible = False
            Button10.Visible = False
            Button11.Visible = False
        End If

        ' This final check overrides the lv_dst-based state above, so Button5 is enabled exactly
        ' when a destination range is set.
        If m_dst Is Nothing Then
            Button5.Enabled = False

        Else
            Button5.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Down arrow pressed outside the result list moves focus into it and selects the first row, so
    ''' the user can go from a filter box to a row and press Enter. Returning True consumes the key.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = System.Windows.Forms.Keys.Down Then
            If ListView1.Focused Then
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
            If Not ListView1.Focused Then

                ListView1.Focus()
                ' With an empty result list, focus still moves, but nothing is selected.
                If Me.ListView1.Items.Count > 0 Then
                    ListView1.Focus()
                    ListView1.Items.Item(0).Selected = True
                End If
                Return True
            End If

        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Writes the single selected result row into the first blank row found from the destination's
    ''' first cell, one cell per column going right. Early exits return False without a status
    ''' message; write errors are detected through Err because errors are resumed.
    ''' </summary>
    Public Function DoWriteExcel() As Boolean
        On Error Resume Next
        Const DoWriteErr As String = "无法写入，发生错误"
        If ListView1.SelectedItems.Count <> 1 Then
            Exit Function
        End If
        If ListView1.Columns.Count <= 0 Then

            Exit Function
        End If

        If m_dst Is Nothing Then
            Exit Function
        End If

        ' GetLastBlankRow gets the anchor cell and the column count, and returns the target
        ' through its ByRef argument; a True result with no target still stops the write.
        Dim target As Microsoft.Office.Interop.Excel.Range = Nothing
        If OpExcel.Instance.GetLastBlankRow(m_dst.Cells(1, 1), ListView1.Columns.Count, target) Then
            If target Is Nothing Then
                Exit Function
            End If
            Dim listitem As ListViewItem = ListView1.SelectedItems.Item(0)
            ' Clearing Err here means the check after the loop reflects only failures from the
            ' cell writes.
            Err.Clear()
            For i As Integer = 0 To listitem.SubItems.Count - 1
                ' Offset(0, i) steps right from the target's first cell; for example, three
                ' subitems fill columns B, C and D when the target starts at B.
                target.Cells(1, 1).Offset(0, i).Value() = listitem.SubItems(i).Text
            Next
            If Err.Number <> 0 Then
                lbl_stat.Text = DoWriteErr
                Return False
            End If

            ' The $ signs are stripped from the absolute address for display, so "$B$12" is shown
            ' as B12.
            lbl_stat.Text = "已成功写入一条记录到 " + target.Address.Replace("$", "") + " 所在行"
            Return True
        Else
            lbl_stat.Text = DoWriteErr
        End If

    End Function


    ''' <summary>
    ''' Lets the user select a range in Excel through OpExcel and returns it in tar. The form is
    ''' minimised during the pick so Excel is reachable, and restored afterwards whatever the
    ''' outcome.
    ''' </summary>
    Public Function UserGetRange(ByRef tar As Microsoft.Office.Interop.Excel.Range) As Boolean
        On Error Resume Next
        Dim errmsg As String = ""

        ' The minimise and restore wrap the blocking GetExcelRange call, so the restore follows it
        ' even when the pick fails.
        Me.WindowState = Windows.Forms.FormWindowState.Minimized
        Dim isOk As Boolean = OpExcel.Instance.GetExcelRange(tar, errmsg)
        Me.WindowState = Windows.Forms.FormWindowState.Normal

        If Not isOk Then

            If errmsg <> "" Then
                MsgBox(errmsg, MsgBoxStyle.OkOnly, "提示")
            End If

            Return False

        End If

        Return True
    End Function

    ''' <summary>
    ''' Double-clicking a result row writes it to the destination.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        DoWriteExcel()
    End Sub

    Private Sub ListView1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            DoWriteExcel()
        End If
    End Sub


    ''' <summary>
    ''' One saved setting as stored in the task element, with every field held as text.
    ''' </summary>
    Public Class SettingItem
        Public name As String
        Public filePath As String
        Public dSheetName As String
        Public dRange As String
        ''' <summary>
        ''' "1" means the first source row holds column titles; any other value is treated as no
        ''' titles.
        ''' </summary>
        Public isContainTitle As String
        ''' <summary>
        ''' Semicolon-terminated list of 1-based source column numbers, in output order.
        ''' </summary>
        Public fillCols As String
        ''' <summary>
        ''' Semicolon-terminated filter box pixel widths; Button5 uses them only when their count
        ''' equals the number of chosen columns.
        ''' </summary>
        Public fillColsWidth As String
    End Class

    ''' <summary>
    ''' Name of the unsaved working state; it is never written to the file, and it cannot be
    ''' deleted.
    ''' </summary>
    Private Const UserDefineSetting As String = "新建配置"

    ''' <summary>
    ''' Resolved against the application base directory, so every read and write uses the same file
    ''' regardless of the current directory.
    ''' </summary>
    Private Const UserSettingFileName As String = "config.xml"

    ''' <summary>
    ''' Untyped, so it holds an Object; comparisons with the String constants and CStr calls convert
    ''' it as needed.
    ''' </summary>
    Private m_curSettingName = UserDefineSetting

    ''' <summary>
    ''' In-memory copy of the settings file keyed by name; ReadAllSetting rebuilds it after each
    ''' save, and deletion removes its entry directly.
    ''' </summary>
    Private m_dic As New Dictionary(Of String, SettingItem)

    ''' <summary>
    ''' Raised only while Button11 empties the filter boxes, to suppress one refresh per box.
    ''' </summary>
    Private m_Clearing As Boolean = False

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://www.velnomex.com")
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
