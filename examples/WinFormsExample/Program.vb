Imports Sysavia.Common.Logging
Imports Sysavia.Common.UI
Imports Sysavia.Common.UI.WinForms

' 001's WinForms controls in a real window (run under Xvfb): an action run to completion and one
' that faults in UC_AsyncVisualizer, UC_TextProgressBar showing its text. The window closes itself.
Module Program

    ''' <summary>
    ''' The subclass lets Main drive the inner ProgressBar and TextLabel of UC_TextProgressBar and
    ''' read back the text they show.
    ''' </summary>
    Class TextBar
        Inherits UC_TextProgressBar
        Public Sub ShowProgress(value As Integer, text As String)
            ProgressBar.Value = value
            TextLabel.Text = text
        End Sub
        Public ReadOnly Property Shown As String
            Get
                Return TextLabel.Text
            End Get
        End Property
    End Class

    Function Main() As Integer
        Dim logger As New AdvancedLogger("WinFormsExample")
        Dim ok = False
        Dim form As New Form With {.Text = "001 WinForms example", .Width = 320, .Height = 260}
        Dim bar As New TextBar With {.Dock = DockStyle.Bottom, .Height = 70, .SILogger = logger}
        Dim combo As New ComboBox With {.Dock = DockStyle.Top}
        Dim panel As New Panel With {.Dock = DockStyle.Fill}
        ' Docking is laid out from the end of the collection. The bar and the combo take the
        ' bottom and top first, and the panel at index 0 fills what is left.
        form.Controls.AddRange({panel, combo, bar})
        combo.Items.AddRange({ComboItem.Create(1, "one"), ComboItem.Create(2, "two")})
        combo.SelectedIndex = 1

        Dim av = panel.AsAsyncVisualizer(Of Integer)(logger, Nothing, "Working...")
        AddHandler av.ActionCompleted, Sub(r) Console.WriteLine("completed: " & r)
        AddHandler av.ActionFaulted, Sub(s, ex) Console.WriteLine("faulted: " & ex.Message)
        ' The work starts in Shown, once the window is on screen and the message loop from
        ' Application.Run is running.
        AddHandler form.Shown,
            Async Sub(s, e)
                Console.WriteLine("selected: " & ComboItem.ExtractObject(Of Integer)(combo.SelectedItem))
                Dim sum = Await av.DoAsync(Function()
                                               ' From the worker thread, the bar is updated on the UI thread.
                                               bar.InvokeAction(Sub() bar.ShowProgress(50, "half way"))
                                               Return Enumerable.Range(1, 100).Sum()
                                           End Function)
                Console.WriteLine("bar text: " & bar.Shown)
                ' This action always throws. The lines after it run only if the Await returns
                ' instead of rethrowing.
                Await av.DoAsync(Function() As Integer
                                     Throw New InvalidOperationException("the device did not answer")
                                 End Function)
                bar.ShowProgress(100, "done")
                Console.WriteLine("bar text: " & bar.Shown)
                ' ok becomes True only when both awaits have come back and the sum is 5050;
                ' otherwise Main returns 1.
                ok = (sum = 5050)
                form.Close()
            End Sub
        ' Closes the window anyway if the actions never end.
        Dim guard As New Timer With {.Interval = 30000, .Enabled = True}
        ' After 30 000 ms (30 s) the tick closes the form on the UI thread. If the handler has not
        ' finished by then, ok is still False.
        AddHandler guard.Tick, Sub() form.Close()
        Application.Run(form)
        Return If(ok, 0, 1)
    End Function
End Module
