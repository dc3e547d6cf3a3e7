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

    Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, Flags).GetValue(target)
    End Function

    ''' <summary>Runs handler on the next form that opens beside those open now.</summary>
    Sub Answer(handler As Action(Of Form))
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim dlg = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not before.Contains(f) AndAlso f.Visible)
                               If dlg Is Nothing Then Return
                               t.Stop()
                               handler(dlg)
                           End Sub
        t.Start()
    End Sub

    Function Controls(root As Control) As IEnumerable(Of Control)
        Return root.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function
End Module
