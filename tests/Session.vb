Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One run of the program for a test: config.xml laid anew beside the assembly, the main form
''' made by My.Application and shown, CSV workbooks in a folder of its own, and the program's
''' MsgBox / InputBox dialogs answered from a queue by a timer that ticks inside their loops.
''' </summary>
Friend Class Session
    Implements IDisposable

    Public ReadOnly Form As Global.InLine.InLine
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    ''' <summary>The text of each message box shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    Private ReadOnly m_answers As New Queue(Of String())
    Private WithEvents m_timer As New Timer With {.Interval = 20}

    Public Shared ReadOnly Property ConfigPath() As String
        Get
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.xml")
        End Get
    End Property

    ''' <param name="tasks">task elements for /InLine/UserSettings; {dir} stands for Folder.</param>
    Public Sub New(Optional ByVal tasks As String = "")
        IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllText(ConfigPath, "<InLine><UserSettings>" & tasks.Replace("{dir}", Folder) & "</UserSettings></InLine>")
        Dim app As New Global.InLine.My.MyApplication()
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Form = app.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app)
        Form.Show()
        m_timer.Start()
    End Sub

    ''' <summary>Writes name.csv (one sheet, also called name) and returns its full path.</summary>
    Public Function Book(ByVal name As String, ByVal ParamArray rows() As String) As String
        Dim path As String = IO.Path.Combine(Folder, name & ".csv")
        IO.File.WriteAllLines(path, rows)
        Return path
    End Function

    ''' <summary>The next dialog gets text typed in its box (if any) and the button clicked.</summary>
    Public Sub Answer(ByVal button As String, Optional ByVal text As String = Nothing)
        m_answers.Enqueue(New String() {button, text})
    End Sub

    ''' <summary>Clicks the button and answers Excel's InputBox with the reference.</summary>
    Public Sub Pick(ByVal button As Button, ByVal reference As String)
        Answer("OK", reference)
        button.PerformClick()
    End Sub

    ''' <summary>Picks A1:C9 of the book as source with all its columns, E2 as target, and applies.</summary>
    Public Sub Apply(ByVal path As String)
        Pick(Form.Button1, Ref(path, "A1:C9"))
        Form.Button6.PerformClick()
        Pick(Form.Button2, Ref(path, "E2"))
        Form.Button5.PerformClick()
    End Sub

    Public Shared Function Ref(ByVal path As String, ByVal address As String) As String
        Return "[" & path & "]" & IO.Path.GetFileNameWithoutExtension(path) & "!" & address
    End Function

    Public Shared Function Texts(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem).Select(Function(item) item.Text).ToArray()
    End Function

    Public Function Boxes() As TextBox()
        Return Form.FlowLayoutPanel1.Controls.Cast(Of TextBox).ToArray()
    End Function

    ''' <summary>A dialog with nothing queued is cancelled, so a test fails instead of hanging.</summary>
    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
        For Each dialog As Form In Application.OpenForms
            If Not dialog.Modal Then
                Continue For
            End If
            Dim answer As String() = If(m_answers.Count > 0, m_answers.Peek(), New String() {"Cancel", Nothing})
            Dim buttons = dialog.Controls.OfType(Of Button)()
            Dim target As Button = buttons.FirstOrDefault(Function(b) b.Text = answer(0))
            If target Is Nothing Then
                target = buttons.FirstOrDefault(Function(b) b.Text = "Cancel" Or b.Text = "No" Or b.Text = "OK")
            End If
            If target Is Nothing Then
                Exit Sub
            End If
            If m_answers.Count > 0 Then
                m_answers.Dequeue()
            End If
            Dim message As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If message IsNot Nothing Then
                Messages.Add(message.GetValue(dialog))
            End If
            For Each box As TextBox In dialog.Controls.OfType(Of TextBox)()
                box.Text = If(answer(1), box.Text)
            Next
            target.PerformClick()
            Exit Sub
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Dispose()
        Form.Close()
        Form.Dispose()
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
