''' <summary>
''' The one link to Excel that the form uses: it asks for ranges, opens workbooks and reads and
''' finds cells.
''' </summary>
Public Class OpExcel
    Private Shared m_instance As OpExcel = Nothing

    Private m_app As Microsoft.Office.Interop.Excel.Application = Nothing

    Public Shared ReadOnly Property Instance() As OpExcel
        Get
            If m_instance Is Nothing Then
                m_instance = New OpExcel()
            End If
            Return m_instance
        End Get
    End Property

    Private Sub New()
        m_app = CreateObject("Excel.Application")
    End Sub

    ''' <summary>
    ''' The open workbook whose FullName is filePath, else the file opened.
    ''' </summary>
    Public Function AskForWorkbook(ByVal filePath As String) As Microsoft.Office.Interop.Excel.Workbook
        For Each book As Microsoft.Office.Interop.Excel.Workbook In m_app.Workbooks
            If book.FullName = filePath Then
                Return book
            End If
        Next
        Return m_app.Workbooks.Open(filePath)
    End Function

    ''' <summary>
    ''' Asks Excel for a range. A cancel returns False with errmsg ""; an error from Excel returns
    ''' False with its description in errmsg.
    ''' </summary>
    Public Function GetExcelRange(ByRef tar As Microsoft.Office.Interop.Excel.Range, ByRef errmsg As String) As Boolean
        On Error GoTo hErr
        errmsg = ""
        Dim ret As Object = m_app.InputBox("请选择单元格区域", "整行录入", Type:=8)
        If TypeOf ret Is Microsoft.Office.Interop.Excel.Range Then
            tar = ret
            Return True
        End If
        Return False
hErr:
        errmsg = Err.Description
        Return False
    End Function

    ''' <summary>
    ''' The cell's value as text, "" when empty; trimmed when isTrim is True.
    ''' </summary>
    Public Function ReadRangeV(ByVal cell As Microsoft.Office.Interop.Excel.Range, ByVal isTrim As Boolean) As String
        Dim v As Object = cell.Value()
        If v Is Nothing Then
            Return ""
        End If
        If isTrim Then
            Return v.ToString().Trim()
        End If
        Return v.ToString()
    End Function

    ''' <summary>
    ''' The column letters of the cell: 1 is A, 26 is Z, 27 is AA.
    ''' </summary>
    Public Function GetRangeColStr(ByVal cell As Microsoft.Office.Interop.Excel.Range) As String
        Dim colNo As Integer = cell.Column
        Dim str As String = ""
        While colNo > 0
            str = ChrW(AscW("A"c) + (colNo - 1) Mod 26) & str
            colNo = (colNo - 1) \ 26
        End While
        Return str
    End Function

    ''' <summary>
    ''' From start's row downward, the first row whose colCount cells from start's column are all
    ''' empty; target is that row's first cell.
    ''' </summary>
    Public Function GetLastBlankRow(ByVal start As Microsoft.Office.Interop.Excel.Range, ByVal colCount As Integer, ByRef target As Microsoft.Office.Interop.Excel.Range) As Boolean
        On Error GoTo hErr
        Dim rowOffset As Integer = 0
        Do
            Dim isBlank As Boolean = True
            For i As Integer = 0 To colCount - 1
                If ReadRangeV(start.Offset(rowOffset, i), False) <> "" Then
                    isBlank = False
                    Exit For
                End If
            Next
            If isBlank Then
                target = start.Offset(rowOffset, 0)
                Return True
            End If
            rowOffset += 1
        Loop
hErr:
        Return False
    End Function
End Class
