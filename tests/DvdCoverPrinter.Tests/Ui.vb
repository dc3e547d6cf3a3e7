Imports System.Reflection

''' <summary>
''' Drives the program as its user does: starts the main form as My.Application does, and answers
''' the modal dialogs that its handlers open.
''' </summary>
Friend Module Ui

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>Creates the main form through My.Application's own start-up call and shows it.</summary>
    Function StartMain() As Form1
        Dim app As New DvdCoverPrinter.My.MyApplication()
        GetType(DvdCoverPrinter.My.MyApplication).GetMethod("OnCreateMainForm", Flags).Invoke(app, Nothing)
        Dim main = CType(GetType(DvdCoverPrinter.My.MyApplication).GetProperty("MainForm", Flags).GetValue(app), Form1)
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>A path for name in a new empty folder.</summary>
    Function TempFile(name As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, name)
    End Function

    Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, Flags).GetValue(target)
    End Function

    ''' <summary>
    ''' Answers the modal forms that open next, each with the next handler, from a timer that the
    ''' dialog's own message loop runs.
    ''' </summary>
    Sub Answer(ParamArray handlers As Action(Of Form)())
        Dim handled = Application.OpenForms.Cast(Of Form)().ToList()
        Dim pending As New Queue(Of Action(Of Form))(handlers)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim dlg = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not handled.Contains(f))
                               If dlg Is Nothing Then Return
                               handled.Add(dlg)
                               Dim handler = pending.Dequeue()
                               If pending.Count = 0 Then t.Stop()
                               handler(dlg)
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Clicks the button that shows this text.</summary>
    Sub Press(dlg As Form, text As String)
        Controls(dlg).OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Sub

    ''' <summary>Types a path into Mono's file dialog and confirms it.</summary>
    Function ChooseFile(path As String) As Action(Of Form)
        Return Sub(dlg)
                   ' The dialog holds two plain combo boxes: the file types, then the file name.
                   Controls(dlg).Where(Function(c) c.GetType() Is GetType(ComboBox)).ElementAt(1).Text = path
                   CType(dlg.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    Sub Ok(dlg As Form)
        Press(dlg, "OK")
    End Sub

    Function Controls(root As Control) As IEnumerable(Of Control)
        Return root.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function
End Module
