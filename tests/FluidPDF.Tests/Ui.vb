Imports System.Reflection
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test as the program runs: on a thread of its own with a message loop, its own config
''' folder, and the dialogs that open answered in turn.
''' </summary>
Friend Module Ui
    Friend ReadOnly Fixtures As String = IO.Path.Combine(IO.Path.GetTempPath(), "fluidpdf-tests")

    ''' <summary>
    ''' runs the body on a fresh STA thread; the config folder (and so FluidPDF.conf) starts empty
    ''' </summary>
    Sub Run(ByVal body As Action)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", IO.Path.Combine(TempDir(), "config"))
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              body()
                                          Catch ex As Exception
                                              failure = ExceptionDispatchInfo.Capture(ex)
                                          Finally
                                              For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                  f.Dispose()
                                              Next
                                          End Try
                                      End Sub)
        t.IsBackground = True
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("the test's window thread did not finish")
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>
    ''' a temporary folder of this test
    ''' </summary>
    Function TempDir() As String
        Dim dir As String = IO.Path.Combine(Fixtures, Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' a picture file of the given size, filled with one colour
    ''' </summary>
    Function Picture(ByVal width As Integer, ByVal height As Integer, ByVal fill As Color) As String
        Dim file As String = IO.Path.Combine(TempDir(), "picture.png")
        Using bmp As New Bitmap(width, height), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(fill)
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    Function ConfPath() As String
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SelvaTro", "FluidPDF.conf")
    End Function

    ''' <summary>
    ''' a private field of the object, as the program holds it
    ''' </summary>
    Function Field(ByVal obj As Object, ByVal name As String) As Object
        Return obj.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function

    ''' <summary>
    ''' the pointer pressed, moved or released on the control: "MouseDown", "MouseMove", "MouseUp"
    ''' </summary>
    Sub Mouse(ByVal c As Control, ByVal what As String, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod("On" & what, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    Sub Key(ByVal f As Form, ByVal k As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {New KeyEventArgs(k)})
    End Sub

    ''' <summary>
    ''' clicks the soft key (menu item) or button of the form whose text is given
    ''' </summary>
    Sub Press(ByVal f As Form, ByVal text As String)
        If f.Menu IsNot Nothing Then
            Dim item As MenuItem = FindItem(f.Menu.MenuItems, text)
            If item IsNot Nothing Then
                item.PerformClick()
                Return
            End If
        End If
        Dim button As Button = All(f).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = text)
        If button Is Nothing Then Throw New InvalidOperationException("no " & text & " on " & f.Text)
        button.PerformClick()
    End Sub

    Private Function FindItem(ByVal items As Menu.MenuItemCollection, ByVal text As String) As MenuItem
        For Each item As MenuItem In items
            If item.Text = text Then Return item
            Dim inner As MenuItem = FindItem(item.MenuItems, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Function All(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(All(k)))
    End Function

    ''' <summary>
    ''' answers a file dialog with the file
    ''' </summary>
    Function ChooseFile(ByVal file As String) As Action(Of Form)
        Return Sub(f)
                   All(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   Press(f, "Open")
               End Sub
    End Function

    Function Pressing(ByVal text As String) As Action(Of Form)
        Return Sub(f) Press(f, text)
    End Function

    ''' <summary>
    ''' Main started as the program starts it; the first document's dialogs are answered with
    ''' OK, OK and the Add Page dialog's Done unless other answers are given.
    ''' </summary>
    Function StartMain(ByVal answers As Answers, ByVal ParamArray startAnswers() As Action(Of Form)) As Main
        If startAnswers.Length = 0 Then startAnswers = {Pressing("OK"), Pressing("OK"), Pressing("Done")}
        answers.Add(startAnswers)
        Dim m As New Main
        m.Show()
        answers.Wait()
        Return m
    End Function

    Function Builder(ByVal m As Main) As REFluidPDFBuilder.PDFBuilder
        Return Field(m, "m_PDFBuilder")
    End Function

    Function Page(ByVal m As Main) As REFluidPDFBuilder.PDFPage
        Return Field(m, "m_currentPage")
    End Function

    Function Layer(ByVal m As Main) As REFluidPDFBuilder.PDFLayer
        Return Field(m, "m_currentLayer")
    End Function

    Function Colours(ByVal image As Bitmap) As HashSet(Of Integer)
        Dim found As New HashSet(Of Integer)
        For x As Integer = 0 To image.Width - 1 Step 2
            For y As Integer = 0 To image.Height - 1 Step 2
                found.Add(image.GetPixel(x, y).ToArgb())
            Next
        Next
        Return found
    End Function

    Function Text(ByVal words As String, ByVal colour As String) As Action(Of Form)
        Return Sub(f)
                   Dim d As TextDlg = f
                   d.TextTextBox.Text = words
                   d.SizeTextBox.Value = 30
                   d.ColorComboBox.SelectedItem = colour
                   Press(d, "Done")
               End Sub
    End Function

    ''' <summary>
    ''' text of the saved PDF, read by poppler
    ''' </summary>
    Function Poppler(ByVal tool As String, ByVal args As String) As String
        Dim info As New ProcessStartInfo(tool, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function
End Module

''' <summary>
''' Answers the modal forms as they open, one answer each, in order. A form that opens with no
''' answer left is cancelled and noted in Seen, so a test never hangs on it.
''' </summary>
Friend Class Answers
    Implements IDisposable
    Private ReadOnly m_timer As New Timer With {.Interval = 50}
    Private ReadOnly m_steps As New Queue(Of Action(Of Form))
    Private m_answered As Form
    ''' <summary>
    ''' each answered form: its title, and a message box's text after a bar
    ''' </summary>
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ByVal ParamArray steps() As Action(Of Form))
        Add(steps)
        AddHandler m_timer.Tick, AddressOf Tick
        m_timer.Start()
    End Sub

    Public Sub Add(ByVal ParamArray steps() As Action(Of Form))
        For Each s As Action(Of Form) In steps
            m_steps.Enqueue(s)
        Next
    End Sub

    ''' <summary>
    ''' lets the window loop run until every answer is given and no dialog is open
    ''' </summary>
    Public Sub Wait()
        Dim until As DateTime = DateTime.Now.AddSeconds(30)
        Do While (m_steps.Count > 0 Or TopModal() IsNot Nothing) And DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(m_steps.Count = 0, "answers left over: " & m_steps.Count & " after " & String.Join(", ", Seen))
    End Sub

    Private Shared Function TopModal() As Form
        Dim top As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible Then top = f
        Next
        Return top
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim top As Form = TopModal()
        If top Is Nothing OrElse top Is m_answered Then Return
        m_answered = top
        AddHandler top.VisibleChanged, AddressOf Hidden
        Dim message As Object = If(top.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(top), "")
        Seen.Add(top.Text & "|" & message.ToString())
        If m_steps.Count = 0 Then
            top.DialogResult = DialogResult.Cancel
            top.Close()
        Else
            ' Answered from the window loop, not from the tick, so that a dialog the answer opens
            ' is answered in turn.
            top.BeginInvoke(m_steps.Dequeue(), top)
        End If
    End Sub

    ''' <summary>
    ''' a form shown again, as the Add Page dialog is, is answered again
    ''' </summary>
    Private Sub Hidden(ByVal sender As Object, ByVal e As EventArgs)
        If CType(sender, Form).Visible Then Return
        RemoveHandler CType(sender, Form).VisibleChanged, AddressOf Hidden
        If m_answered Is sender Then m_answered = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Dispose()
    End Sub
End Class
