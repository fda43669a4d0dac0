' Stand-in for Microsoft Excel, which is a host program that can't run here. It holds only the
' members that InLine calls. A workbook is a UTF-8 CSV file with one sheet named after the file;
' a cell written through Range.Value is saved back to that file.

''' <summary>
''' Made by CreateObject("Excel.Application").
''' </summary>
<System.Runtime.InteropServices.ProgId("Excel.Application")>
Public Class Application
    ''' <summary>
    ''' The workbooks opened through this stub stay open for the life of the Application; nothing
    ''' here ever closes them.
    ''' </summary>
    Private ReadOnly m_workbooks As New Workbooks(Me)

    Public ReadOnly Property Workbooks() As Workbooks
        Get
            Return m_workbooks
        End Get
    End Property

    ''' <summary>
    ''' Type 8 only: asks for a reference such as "[C:\data\book.csv]book!A1:C5", "book!A1:C5" or
    ''' "A1:C5" (the last two on the workbook opened last). An empty answer gives False.
    ''' </summary>
    Public Function InputBox(ByVal Prompt As String, Optional ByVal Title As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
        Dim answer As String = Interaction.InputBox(Prompt, CStr(Title)).Trim()
        If answer = "" Then
            Return False
        End If

        Try
            Dim book As Workbook
            Dim address As String = answer
            If answer.StartsWith("[") Then
                book = m_workbooks.Open(answer.Substring(1, answer.IndexOf("]") - 1))
                address = answer.Substring(answer.IndexOf("]") + 1)
            Else
                ' With no bracketed path, the workbook opened last is used, where Excel uses the
                ' active sheet. When no workbook is open, Last fails and the Catch below turns
                ' that into an ArgumentException.
                book = m_workbooks.Last
            End If

            Dim sheet As Worksheet = book.Worksheets(1)
            If address.Contains("!") Then
                sheet = book.Worksheets(address.Substring(0, address.LastIndexOf("!")))
                address = address.Substring(address.LastIndexOf("!") + 1)
            End If
            Return sheet.Range(address)
        Catch ex As Exception
            ' A reference that can't be read throws here. Excel's own box instead shows an alert
            ' and asks again, so the caller only ever gets a Range or False.
            Throw New ArgumentException("输入的引用无效: " & answer, ex)
        End Try
    End Function

    ''' <summary>
    ''' The cells both ranges hold, or Nothing when they don't overlap.
    ''' </summary>
    Public Function Intersect(ByVal Arg1 As Range, ByVal Arg2 As Range) As Range
        Dim firstRow As Integer = Math.Max(Arg1.Row, Arg2.Row)
        Dim firstCol As Integer = Math.Max(Arg1.Column, Arg2.Column)
        Dim lastRow As Integer = Math.Min(Arg1.Row + Arg1.RowCount, Arg2.Row + Arg2.RowCount) - 1
        Dim lastCol As Integer = Math.Min(Arg1.Column + Arg1.ColumnCount, Arg2.Column + Arg2.ColumnCount) - 1
        If Arg1.Worksheet IsNot Arg2.Worksheet Or lastRow < firstRow Or lastCol < firstCol Then
            Return Nothing
        End If
        Return New Range(Arg1.Worksheet, firstRow, firstCol, lastRow - firstRow + 1, lastCol - firstCol + 1)
    End Function
End Class

Public Class Workbooks
    Implements IEnumerable

    Private ReadOnly m_app As Application
    Private ReadOnly m_list As New List(Of Workbook)

    Friend Sub New(ByVal app As Application)
        m_app = app
    End Sub

    ''' <summary>
    ''' Opens the CSV file, or returns it when it is open already.
    ''' </summary>
    Public Function Open(ByVal Filename As String) As Workbook
        Dim fullName As String = IO.Path.GetFullPath(Filename)
        For Each book As Workbook In m_list
            If book.FullName = fullName Then
                Return book
            End If
        Next
        Dim opened As New Workbook(m_app, fullName)
        m_list.Add(opened)
        Return opened
    End Function

    Friend ReadOnly Property Last() As Workbook
        Get
            Return m_list(m_list.Count - 1)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_list.GetEnumerator()
    End Function
End Class

Public Class Workbook
    Friend ReadOnly App As Application
    Private ReadOnly m_fullName As String
    Private ReadOnly m_sheet As Worksheet

    Friend Sub New(ByVal app As Application, ByVal fullName As String)
        Me.App = app
        m_fullName = fullName
        m_sheet = New Worksheet(Me, IO.Path.GetFileNameWithoutExtension(fullName))
        Using parser As New FileIO.TextFieldParser(fullName, Text.Encoding.UTF8)
            parser.SetDelimiters(",")
            While Not parser.EndOfData
                m_sheet.Rows.Add(New List(Of String)(parser.ReadFields()))
            End While
        End Using
    End Sub

    Public ReadOnly Property FullName() As String
        Get
            Return m_fullName
        End Get
    End Property

    ''' <summary>
    ''' The one sheet, by its name or by the index 1.
    ''' </summary>
    Public ReadOnly Property Worksheets(ByVal Index As Object) As Worksheet
        Get
            If TypeOf Index Is Integer AndAlso Index = 1 OrElse String.Equals(CStr(Index), m_sheet.Name, StringComparison.OrdinalIgnoreCase) Then
                Return m_sheet
            End If
            Throw New ArgumentException("没有工作表 " & CStr(Index))
        End Get
    End Property

    ''' <summary>
    ''' Writes the sheet back as CSV, every row as wide as the widest, quoting where needed.
    ''' </summary>
    Friend Sub Save()
        Dim width As Integer = 0
        For Each row As List(Of String) In m_sheet.Rows
            width = Math.Max(width, row.Count)
        Next
        Dim text As New Text.StringBuilder()
        For Each row As List(Of String) In m_sheet.Rows
            For col As Integer = 0 To width - 1
                Dim field As String = If(col < row.Count, row(col), "")
                If field.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                    field = """" & field.Replace("""", """""") & """"
                End If
                text.Append(If(col > 0, ",", "")).Append(field)
            Next
            text.Append(ControlChars.CrLf)
        Next
        IO.File.WriteAllText(m_fullName, text.ToString(), New Text.UTF8Encoding(False))
    End Sub
End Class

Public Class Worksheet
    Private ReadOnly m_book As Workbook
    Private ReadOnly m_name As String
    Friend ReadOnly Rows As New List(Of List(Of String))

    Friend Sub New(ByVal book As Workbook, ByVal name As String)
        m_book = book
        m_name = name
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property Parent() As Workbook
        Get
            Return m_book
        End Get
    End Property

    ''' <summary>
    ''' From the first to the last non-empty cell; A1 on an empty sheet.
    ''' </summary>
    Public ReadOnly Property UsedRange() As Range
        Get
            Dim firstRow As Integer = Integer.MaxValue, firstCol As Integer = Integer.MaxValue
            Dim lastRow As Integer = 0, lastCol As Integer = 0
            For r As Integer = 1 To Rows.Count
                For c As Integer = 1 To Rows(r - 1).Count
                    If Rows(r - 1)(c - 1) <> "" Then
                        firstRow = Math.Min(firstRow, r)
                        firstCol = Math.Min(firstCol, c)
                        lastRow = Math.Max(lastRow, r)
                        lastCol = Math.Max(lastCol, c)
                    End If
                Next
            Next
            If lastRow = 0 Then
                Return New Range(Me, 1, 1, 1, 1)
            End If
            Return New Range(Me, firstRow, firstCol, lastRow - firstRow + 1, lastCol - firstCol + 1)
        End Get
    End Property

    ''' <summary>
    ''' "A1" or "$A$1:$D$20".
    ''' </summary>
    Public Function Range(ByVal Cell1 As String) As Range
        Dim found As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Cell1.ToUpperInvariant(), "^\$?([A-Z]+)\$?([0-9]+)(?::\$?([A-Z]+)\$?([0-9]+))?$")
        If Not found.Success Then
            Throw New ArgumentException("无法识别的地址 " & Cell1)
        End If
        Dim firstRow As Integer = CInt(found.Groups(2).Value), firstCol As Integer = ColumnNumber(found.Groups(1).Value)
        Dim lastRow As Integer = firstRow, lastCol As Integer = firstCol
        If found.Groups(3).Success Then
            lastRow = CInt(found.Groups(4).Value)
            lastCol = ColumnNumber(found.Groups(3).Value)
        End If
        If firstRow < 1 Or lastRow < firstRow Or lastCol < firstCol Then
            Throw New ArgumentException("无法识别的地址 " & Cell1)
        End If
        Return New Range(Me, firstRow, firstCol, lastRow - firstRow + 1, lastCol - firstCol + 1)
    End Function

    Private Shared Function ColumnNumber(ByVal letters As String) As Integer
        Dim number As Integer = 0
        For Each letter As Char In letters
            number = number * 26 + (AscW(letter) - AscW("A"c) + 1)
        Next
        Return number
    End Function

    ''' <summary>
    ''' The cell's text, or Nothing when it is empty.
    ''' </summary>
    Friend Function GetCell(ByVal row As Integer, ByVal col As Integer) As String
        If row > Rows.Count OrElse col > Rows(row - 1).Count OrElse Rows(row - 1)(col - 1) = "" Then
            Return Nothing
        End If
        Return Rows(row - 1)(col - 1)
    End Function

    Friend Sub SetCell(ByVal row As Integer, ByVal col As Integer, ByVal text As String)
        While Rows.Count < row
            Rows.Add(New List(Of String))
        End While
        While Rows(row - 1).Count < col
            Rows(row - 1).Add("")
        End While
        Rows(row - 1)(col - 1) = text
    End Sub
End Class

Public Class Range
    Private ReadOnly m_sheet As Worksheet
    Public ReadOnly Column As Integer
    Friend ReadOnly Row, RowCount, ColumnCount As Integer

    Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
        m_sheet = sheet
        Me.Row = row
        Me.Column = column
        Me.RowCount = rowCount
        Me.ColumnCount = columnCount
    End Sub

    Public ReadOnly Property Application() As Application
        Get
            Return m_sheet.Parent.App
        End Get
    End Property

    Public ReadOnly Property Worksheet() As Worksheet
        Get
            Return m_sheet
        End Get
    End Property

    ''' <summary>
    ''' One range a column.
    ''' </summary>
    Public ReadOnly Property Columns() As List(Of Range)
        Get
            ' Here the columns are a 0-based List, while Excel's Columns is a Range whose items
            ' count from 1.
            Dim list As New List(Of Range)
            For c As Integer = 0 To ColumnCount - 1
                list.Add(New Range(m_sheet, Row, Column + c, RowCount, 1))
            Next
            Return list
        End Get
    End Property

    ''' <summary>
    ''' "$A$1:$D$20", or "$B$7" for one cell.
    ''' </summary>
    Public Function Address() As String
        Dim first As String = "$" & ColumnLetters(Column) & "$" & Row
        If RowCount = 1 And ColumnCount = 1 Then
            Return first
        End If
        Return first & ":$" & ColumnLetters(Column + ColumnCount - 1) & "$" & (Row + RowCount - 1)
    End Function

    Private Shared Function ColumnLetters(ByVal number As Integer) As String
        Dim letters As String = ""
        While number > 0
            letters = ChrW(AscW("A"c) + (number - 1) Mod 26) & letters
            number = (number - 1) \ 26
        End While
        Return letters
    End Function

    ''' <summary>
    ''' The cell counted from this range's first cell, (1, 1) being that cell.
    ''' </summary>
    Public Function Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
        Return New Range(m_sheet, Row + RowIndex - 1, Column + ColumnIndex - 1, 1, 1)
    End Function

    Public Function Offset(ByVal RowOffset As Integer, ByVal ColumnOffset As Integer) As Range
        ' There is no bounds check in this stub: moving before row 1 or column 1 still gives a
        ' Range, where Excel raises an error.
        Return New Range(m_sheet, Row + RowOffset, Column + ColumnOffset, RowCount, ColumnCount)
    End Function

    ''' <summary>
    ''' One cell: its text, or Nothing when empty. Several: a 1-based (row, column) array.
    ''' Setting it stores the text in the first cell and saves the workbook.
    ''' </summary>
    Public Property Value(Optional ByVal RangeValueDataType As Object = Nothing) As Object
        Get
            If RowCount = 1 And ColumnCount = 1 Then
                ' A cell's content is always a String here, while Excel gives numbers as Double
                ' and dates as Date.
                Return m_sheet.GetCell(Row, Column)
            End If
            Dim values As Array = Array.CreateInstance(GetType(Object), New Integer() {RowCount, ColumnCount}, New Integer() {1, 1})
            For r As Integer = 1 To RowCount
                For c As Integer = 1 To ColumnCount
                    values.SetValue(m_sheet.GetCell(Row + r - 1, Column + c - 1), r, c)
                Next
            Next
            Return values
        End Get
        Set(ByVal value As Object)
            ' Only the first cell takes the text, and the file is written at once. Excel fills
            ' every cell of the range and saves nothing until the workbook itself is saved.
            m_sheet.SetCell(Row, Column, CStr(value))
            m_sheet.Parent.Save()
        End Set
    End Property
End Class
